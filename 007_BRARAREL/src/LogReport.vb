' Lets the user pick a log file, decodes it, and fills the report's data table with a
' thirty-minute window of records indexed by seconds since midnight, starting at the chosen time.
' It then sets the report title and refreshes the viewer. Button1 stores the chosen path in its
' Tag and enables Button2, and Button2 reads that Tag, so the two clicks must come in that order.
Imports System.IO.Compression
Imports Microsoft.Reporting.WinForms

Public Class LogReport
    Private Sub LogReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For i As Integer = 0 To 50
        Next
    End Sub
#Region "Local Methods"

#End Region

    Private Sub RecordDataTableBindingSource_CurrentChanged(sender As Object, e As EventArgs) Handles RecordDataTableBindingSource.CurrentChanged

    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Dim FILE_NAME As String = OpenFileDialog1.FileName
            Button1.Text = My.Computer.FileSystem.GetFileInfo(FILE_NAME).Name
            ' The full path is kept in Tag because the button text shows only the file name.
            Button1.Tag = FILE_NAME
            Button2.Enabled = True
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim fileName As String = Button1.Tag

        Dim decoder As New Decoder(fileName)
        decoder.decode()

        Dim startIndex As Integer = 0
        Dim endIndex As Integer = 0

        ' The index is seconds since midnight, and only the picker's time of day is used; for
        ' example, 08:15:30 gives 8*3600 + 15*60 + 30 = 29730.
        startIndex = DateTimePicker1.Value.Hour * 3600
        startIndex = startIndex + DateTimePicker1.Value.Minute * 60
        startIndex = startIndex + DateTimePicker1.Value.Second

        ' The loop bounds are inclusive, so the window holds 1801 entries, for example 29730 to
        ' 31530.
        endIndex = startIndex + 30 * 60

        ' This clamps the end to the last record; if the start is already beyond it, the loop runs
        ' zero times and the table stays empty.
        If endIndex >= decoder.records.Count Then endIndex = decoder.records.Count - 1

        ' Clearing first makes each click replace the rows rather than append to them.
        Me._BRARARELDataSet.RecordDataTable.Clear()

        For i As Integer = startIndex To endIndex
            Dim Record As Record = decoder.records(i)
            ' Seconds with no record are skipped, so the table can hold fewer than 1801 rows.
            If Record Is Nothing Then Continue For
            Dim row As DataRow
            row = Me._BRARARELDataSet.RecordDataTable.NewRow
            row(0) = Format(Record.DateTime, "HH:mm:ss")
            row(1) = Record.Speed
            row(2) = Record.RPM
            ' Each flag column shows a "v" mark when the flag is "1" and is blank otherwise.
            row(3) = If(Record.D0 = "1", "v", "")
            row(4) = If(Record.D1 = "1", "v", "")
            row(5) = If(Record.D2 = "1", "v", "")
            row(6) = If(Record.D3 = "1", "v", "")
            row(7) = If(Record.D4 = "1", "v", "")
            row(8) = If(Record.D5 = "1", "v", "")
            row(9) = If(Record.D6 = "1", "v", "")
            row(10) = If(Record.D7 = "1", "v", "")
            Me._BRARARELDataSet.RecordDataTable.Rows.Add(row)

        Next


        Dim titleReportParameter As New ReportParameter()
        titleReportParameter.Name = "ReportParameter_Title"
        ' The title takes the form "[vehicle] yyyy-MM-dd", using the decoded vehicle number and
        ' data date.
        titleReportParameter.Values.Add("[" + decoder.vehicleNumber + "] " + Format(decoder.DataDate, "yyyy-MM-dd"))
        Me.ReportViewer1.LocalReport.SetParameters(New ReportParameter() {titleReportParameter})

        Me.ReportViewer1.SetDisplayMode(DisplayMode.PrintLayout)
        Me.ReportViewer1.RefreshReport()
    End Sub
End Class
