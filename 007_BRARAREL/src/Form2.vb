''' <summary>
''' A form that reports trips and their recorded events for chosen vehicles over a date range. On
''' load, the vehicles table of the typed data set is filled. On click, one OLE DB connection serves
''' two queries that share the same "?" placeholder list and date bounds. The first query gives a
''' summary of trips with event counts, grouped under vehicle header rows in DataGridView1. The
''' second query lists each event in DataGridView2. Both grids are bound to untyped tables, and
''' their headers are named after binding.
''' </summary>
Public Class Form2

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' With nothing selected, the handler returns before opening the connection or touching
        ' either grid.
        If ListBox1.SelectedItems.Count <= 0 Then
            Return
        End If
        Dim v As String = ""
        Dim vehicleNumbers As New List(Of Object)
        ' One "?" is added per selected item, so three selections give "?,?,?". OLE DB binds "?"
        ' by position, so the parameter count must match the placeholder count.
        For i = 0 To ListBox1.SelectedItems.Count - 1
            If i > 0 Then
                v += ","
            End If
            v += "?"
            vehicleNumbers.Add(ListBox1.SelectedItems(0).row.item(0))
        Next
        Dim c As New OleDb.OleDbConnection
        c.ConnectionString = My.Settings.BRARARELConnectionString
        c.Open()
        ' The connection opens before Try, so Finally closes it whenever a query or fill fails
        ' after opening.
        Try


            ' The right join starts from event counts per trip within the range. The begin bound
            ' is 00:00:00 and the end bound is 23:59:59, so the whole last day is covered. Date
            ' literals use Access # syntax.
            Dim query = "
select 
    vehicle_number, 
    driver_number , 
    name as driver_name,
    data_date , 
    begin_at,
    end_at,
    IIf(IsNull(err.c), 0, err.c) AS error_count
from 
    (trips 


right Join
    (select trip_id, count(*) as c from events where event_datetime between #" + Format(DateTimePicker1.Value, "yyyy-MM-dd 00:00:00") + "# and #" + Format(DateTimePicker2.Value, "yyyy-MM-dd 23:59:59") + "# group by trip_id ) as err 
on err.trip_id = trips.id )


left JOIN drivers ON trips.driver_number = drivers.number

where 
    trips.data_date between #" + Format(DateTimePicker1.Value, "yyyy-MM-dd") + "# and #" + Format(DateTimePicker2.Value, "yyyy-MM-dd") + "#
and
    trips.vehicle_number in (" + v + ")
order by 
    vehicle_number , begin_at
"

            Dim da As New OleDb.OleDbDataAdapter(query, c)
            For Each vehicleNumber In vehicleNumbers
                ' Only the IN list uses "?", because the dates are written into the text.
                ' Parameters are added in placeholder order.
                da.SelectCommand.Parameters.AddWithValue("?", vehicleNumber)
            Next
            Dim ds As New DataTable
            da.Fill(ds)

            Dim nd As New DataTable
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()
            ' last holds the previous source row to detect a change of vehicle_number. This
            ' depends on the ORDER BY vehicle_number.
            Dim last As DataRow = Nothing
            For Each row As DataRow In ds.Rows
                Dim nr As DataRow = nd.NewRow
                '新的車號
                If last Is Nothing OrElse last.Item(0) <> row.Item(0) Then
                    ' A header row carries only the vehicle number. With rows for A, A, B the grid
                    ' shows A, trip, trip, B, trip, which is five rows.
                    nr.Item(0) = row.Item(0)
                    nd.Rows.Add(nr)
                    nr = nd.NewRow
                End If

                ' Trip rows blank column 0, so the vehicle shows only on its header row.
                nr.Item(0) = ""
                nr.Item(1) = Format(CDate(row("begin_at")), "yyyy-MM-dd")
                ' The trip span is shown as begin and end times, such as "08:00:00 ~ 09:30:00".
                nr.Item(2) = Format(CDate(row("begin_at")), "HH:mm:ss") + " ~ " + Format(CDate(row("end_at")), "HH:mm:ss")
                nr.Item(3) = row("driver_name") + "[" + row("driver_number") + "]"
                nr.Item(4) = row("error_count")

                nd.Rows.Add(nr)
                last = row
            Next
            Dim nd_v As New DataView(nd)
            DataGridView1.DataSource = nd_v
            ' The columns are generated when the DataSource is assigned, so headers can only be
            ' named after that.
            DataGridView1.Columns(0).HeaderCell.Value = "車號"
            DataGridView1.Columns(1).HeaderCell.Value = "日期"
            DataGridView1.Columns(2).HeaderCell.Value = "時間"
            DataGridView1.Columns(3).HeaderCell.Value = "駕駛"
            DataGridView1.Columns(4).HeaderCell.Value = "異常次數"


            ' This query lists every event of matching trips, ordered by vehicle and time. It
            ' reuses the same placeholder string.
            query = "
select 
    vehicle_number, 
    driver_number , 
    name as driver_name,
    event_datetime , 
    type , 
    reference , 
    value 
from 
    (trips 
right Join
    events
on events.trip_id = trips.id )

left JOIN drivers ON trips.driver_number = drivers.number

where 
    trips.data_date between #" + Format(DateTimePicker1.Value, "yyyy-MM-dd") + "# and #" + Format(DateTimePicker2.Value, "yyyy-MM-dd") + "#
and
    trips.vehicle_number in (" + v + ")
order by 
    vehicle_number , event_datetime

"

            ' The new adapter has its own command, so the parameters have to be added again.
            da = New OleDb.OleDbDataAdapter(query, c)
            For Each vehicleNumber In vehicleNumbers
                da.SelectCommand.Parameters.AddWithValue("?", vehicleNumber)
            Next
            ds = New DataTable
            da.Fill(ds)

            nd = New DataTable
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()
            nd.Columns.Add()

            For Each row As DataRow In ds.Rows
                Dim nr As DataRow = nd.NewRow
                nr.Item(0) = row("vehicle_number")
                ' The driver is shown as name[number], as in the summary grid.
                nr.Item(1) = row("driver_name") + "[" + row("driver_number") + "]"
                nr.Item(2) = Format(row("event_datetime"), "yyyy-MM-dd HH:mm:ss")
                nr.Item(3) = row("type")
                nr.Item(4) = row("reference")
                nr.Item(5) = row("value")
                nd.Rows.Add(nr)
            Next
            nd_v = New DataView(nd)
            DataGridView2.DataSource = nd_v
            DataGridView2.Columns(0).HeaderCell.Value = "車號"
            DataGridView2.Columns(1).HeaderCell.Value = "駕駛"
            DataGridView2.Columns(2).HeaderCell.Value = "日期時間"
            DataGridView2.Columns(3).HeaderCell.Value = "類型"
            DataGridView2.Columns(4).HeaderCell.Value = "參考值"
            DataGridView2.Columns(5).HeaderCell.Value = "異常數值"

        Finally
            c.Close()
        End Try

    End Sub



    Private Sub SplitContainer1_Panel1_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The vehicles table is filled before the form first shows.
        Me.VehiclesTableAdapter.Fill(Me._BRARARELDataSet.vehicles)
        ' Mono builds a grid's columns again when its window is made, for the events tab when it is
        ' first shown, after 查詢 has named them: the window is made here.
        Dim eventsGrid = DataGridView2.Handle

    End Sub
End Class
