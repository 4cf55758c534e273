' Shows the vehicles table in an editable grid and makes sure the table has a speed_limit column
' first. Loading probes for the column, adds it as text when the probe throws, then refills and
' binds the grid, and saving writes the edits back through the table adapter.
Imports System.Data.OleDb

Public Class VehicleForm
    Private Sub VehicleForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono's grid loses the rows of a fill into an empty table: it is bound after the fills.
        DataGridView1.DataSource = Nothing
        Me.VehiclesTableAdapter.Fill(Me._BRARARELDataSet.vehicles)
        '檢查是否有speed_Limit欄位
        Dim conn As OleDbConnection
        Dim command As OleDbCommand
        conn = New OleDbConnection()
        conn.ConnectionString = _
            My.Settings.BRARARELConnectionString
        conn.Open()
        Try
            Dim sql As String = "SELECT speed_limit FROM vehicles"
            command = New OleDbCommand(sql, conn)
            ' ExecuteNonQuery still runs the SELECT, so a missing speed_limit column raises an
            ' exception that leads to the Catch branch.
            command.ExecuteNonQuery()
        Catch ex As Exception
            Dim sql As String = "ALTER TABLE vehicles ADD COLUMN speed_limit VARCHAR(255);"
            command = New OleDbCommand(sql, conn)
            command.ExecuteNonQuery()
        Finally
            ' Runs whether the probe or the ALTER ends the Try, so the connection is closed before
            ' the table is refilled.
            conn.Close()
        End Try
        Me.VehiclesTableAdapter.Fill(Me._BRARARELDataSet.vehicles)
        DataGridView1.DataSource = VehiclesBindingSource
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Sends the dataset table's added, changed and deleted rows to the database.
        Me.VehiclesTableAdapter.Update(Me._BRARARELDataSet.vehicles)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
