Imports System.Data.Common

''' <summary>
''' The program starts: its main window opens each form, and the OleDb replacement runs each kind
''' of statement the program uses on the schema it makes for a new database.
''' </summary>
Public Class StartTests
    Public Sub New()
        Assert.NotNull(Folder)
    End Sub

    <Theory>
    <InlineData("Button1", "TransportForm")>
    <InlineData("Button2", "TripCurve")>
    <InlineData("Button3", "Form2")>
    <InlineData("Button4", "Form3")>
    <InlineData("Button5", "VehicleForm")>
    <InlineData("Button6", "SettingForm")>
    <InlineData("Button7", "LogReport")>
    Public Sub MainWindowOpensEachForm(button As String, form As String)
        Using main As New BRARAREL.Form1()
            main.Show()
            CType(main.Controls(button), Button).PerformClick()
            Dim opened = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = form)
            Assert.True(opened.Visible)
            opened.Close()
        End Using
    End Sub

    <Fact>
    Public Sub StorageFolderIsAFullPath()
        Assert.True(Path.IsPathRooted(New BRARAREL.My.MySettings().Storage_Path))
    End Sub

    <Fact>
    Public Sub ReplacementRunsInsertSelectDeleteAndAlter()
        Using connection = Db()
            Dim command As Object = connection.CreateCommand()
            command.CommandText = "insert into trips (driver_number,vehicle_number,begin_at,end_at,distance,data_date) values (?,?,'2015-01-02 08:00:00','2015-01-02 09:00:00','1.5','2015-01-02');"
            command.Parameters.AddWithValue("@driver_number", "D9")
            command.Parameters.AddWithValue("@vehicle_number", "SQL-1")
            Assert.Equal(1, command.ExecuteNonQuery())

            command = connection.CreateCommand()
            command.CommandText = "select count(*) from trips where vehicle_number = ? and data_date = #2015-01-02# and data_date between ? and ? and IIf(IsNull(distance), 0, distance) = 1.5 and DateDiff('s', begin_at, end_at) = 3600"
            command.Parameters.AddWithValue("?", "SQL-1")
            command.Parameters.AddWithValue("?", #1/2/2015#)
            command.Parameters.AddWithValue("?", #1/2/2015#)
            Assert.Equal(1L, command.ExecuteScalar())

            command = connection.CreateCommand()
            command.CommandText = "delete from trips where vehicle_number = ? and data_date = #2015-01-02#"
            command.Parameters.AddWithValue("@vehicle_number", "SQL-1")
            Assert.Equal(1, command.ExecuteNonQuery())

            command = connection.CreateCommand()
            command.CommandText = "ALTER TABLE drivers ADD COLUMN phone VARCHAR(255);"
            command.ExecuteNonQuery()
            command.CommandText = "SELECT phone FROM drivers"
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
