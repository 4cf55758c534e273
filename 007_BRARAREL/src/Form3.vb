''' <summary>
''' Shows a per-vehicle summary of work time, trip count and event count for the vehicles selected
''' in ListBox1 over the dates picked in the two DateTimePickers. On load the vehicles table fills
''' the list, and the button reads the selected rows, builds one query and shows the result in
''' DataGridView1.
''' </summary>
Public Class Form3

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Button1_Click later reads column 0 of each selected item's row as the vehicle number.
        Me.VehiclesTableAdapter.Fill(Me._BRARARELDataSet.vehicles)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' 1.取得選擇的車號清單, 接成 ?,?,?
        If ListBox1.SelectedItems.Count <= 0 Then Exit Sub
        Dim v_str As String = ""
        Dim v_list As New List(Of Object)
        For i = 0 To ListBox1.SelectedItems.Count - 1
            ' Builds one placeholder per selection; three vehicles give "?,?,?".
            If i > 0 Then v_str &= ","
            v_str += "?"
            v_list.Add(ListBox1.SelectedItems(i).row.item(0))
        Next
        ' 2. 連線資料庫 
        ' 3. 執行 sql 
        '取得資料
        '確定連線
        Using m_con As New OleDb.OleDbConnection
            m_con.ConnectionString = My.Settings.BRARARELConnectionString
            m_con.Open()
            'SQL語法
            Dim m_sql As String =
            "
SELECT          
    trips.vehicle_number, 
    SUM(DateDiff('s', trips.begin_at, trips.end_at)) AS work_time, 
    COUNT(*) AS trip_count, 
    IIf(IsNull(SUM(err.c)), 0, SUM(err.c)) AS error_count
FROM              
    trips 
LEFT OUTER JOIN
    (SELECT          
        trip_id, 
        COUNT(*) AS c
    FROM               
        events
    WHERE           
        event_datetime BETWEEN ? AND ?
    GROUP BY    
            trip_id) as err 
ON 
    trips.id = err.trip_id
WHERE          
    trips.data_date BETWEEN ? AND ?
and
    trips.vehicle_number in (" + v_str + ")
                
GROUP BY   trips.vehicle_number
ORDER BY   trips.vehicle_number
"

            Dim m_da As New OleDb.OleDbDataAdapter(m_sql, m_con)
            ' OleDb binds placeholders by position, so they must be added in SQL order: event
            ' bounds, trip bounds, then vehicles. The event end bound is 23:59:59 on the end day
            ' so that day's events are counted.
            m_da.SelectCommand.Parameters.Add("?", OleDb.OleDbType.Date).Value = DateTimePicker1.Value.Date
            m_da.SelectCommand.Parameters.Add("?", OleDb.OleDbType.Date).Value = DateTimePicker2.Value.Date.AddDays(1).AddSeconds(-1)
            m_da.SelectCommand.Parameters.Add("?", OleDb.OleDbType.Date).Value = DateTimePicker1.Value.Date
            m_da.SelectCommand.Parameters.Add("?", OleDb.OleDbType.Date).Value = DateTimePicker2.Value.Date
            For Each v_item As Object In v_list
                m_da.SelectCommand.Parameters.AddWithValue("?", v_item)
            Next
            Dim m_dt1 As New DataTable
            m_da.Fill(m_dt1)

            Dim m_dt2 As New DataTable
            m_dt2.Columns.Add("車號")
            m_dt2.Columns.Add("工時")
            m_dt2.Columns.Add("趟次")
            m_dt2.Columns.Add("異常次數")

            For Each dr As DataRow In m_dt1.Rows
                Dim dr2 As DataRow = m_dt2.NewRow
                Dim v_min As Integer
                ' Seconds become whole minutes by rounding. For example, 95460 s gives 1591 min,
                ' which becomes 1 day with 151 min left, shown as "1 day 02:31".
                v_min = dr(1).ToString / 60 '轉成分鐘
                Dim v_day = v_min \ 1440 '一天1440分
                v_min = v_min - v_day * 1440
                Dim v_hour = v_min \ 60 ' 一小時60分
                Dim v_minute = v_min Mod 60
                dr2(0) = dr(0).ToString
                dr2(1) = Format(v_day, "0") + " day " + Format(v_hour, "00") + ":" + Format(v_minute, "00")
                dr2(2) = dr(2).ToString
                dr2(3) = dr(3).ToString
                m_dt2.Rows.Add(dr2)
            Next

            ' The grid keeps the in-memory table after Using closes the connection.
            DataGridView1.DataSource = m_dt2
        End Using
    End Sub
End Class
