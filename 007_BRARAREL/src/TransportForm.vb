''' <summary>
''' Imports the data files the user picks, one at a time. Each file is decoded and then analyzed. A
''' valid result is saved, and the source file is moved into a monthly backup folder under the
''' storage path. A curve bitmap is then drawn beside it. Invalid or failing files stay where they
''' are and are reported together at the end. The count and progressFiles fields drive the progress
''' label and the progress bar.
''' </summary>
Public Class TransportForm
    Private count As Integer = 0, progressFiles As Integer = 0

    Private Sub TransportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SelectFiles()
    End Sub

    Private Sub SelectFiles()
        ' The Backup root is created before the dialog opens, so it exists even if the user
        ' cancels.
        If Not My.Computer.FileSystem.DirectoryExists(My.Settings.Storage_Path & "\Backup") Then
            My.Computer.FileSystem.CreateDirectory(My.Settings.Storage_Path & "\Backup")
        End If
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim hasError As Boolean = False
            progressFiles = 0
            Button1.Enabled = False
            Button2.Enabled = False
            count = OpenFileDialog1.FileNames.Length
            Label1.Text = "0 / " & count.ToString
            ProgressBar1.Value = progressFiles * 100 / count
            Button2.Enabled = False
            For Each file As String In OpenFileDialog1.FileNames
                Dim fileDecoder As Decoder = New Decoder(file)
                progressFiles += 1
                ' The Double result is rounded into the Integer bar value. For example, file 1 of
                ' 3 gives 33.33, which becomes 33, and file 3 of 3 gives 100.
                ProgressBar1.Value = progressFiles * 100 / count
                Try
                    Debug.WriteLine(Format(Now, "HH:mm:ss"))
                    fileDecoder.decode()
                    Debug.WriteLine(Format(Now, "HH:mm:ss"))
                    Dim analyzer As Analyze = New Analyze(fileDecoder.records, fileDecoder.vehicleNumber)
                    Dim isValid As Boolean = analyzer.process()
                    Debug.WriteLine(Format(Now, "HH:mm:ss"))
                    ' A false result from process skips the save, the move and the drawing, so the
                    ' file stays in place and is counted as an error.
                    If isValid Then
                        analyzer.save()
                        Dim oldFile As String = file
                        ' The month folder comes from the decoded data date, not from the import
                        ' time.
                        Dim newPath = My.Settings.Storage_Path & "\Backup\" & Format(fileDecoder.DataDate, "yyyy-MM") & "\"
                        If Not My.Computer.FileSystem.DirectoryExists(newPath) Then
                            My.Computer.FileSystem.CreateDirectory(newPath)
                        End If
                        Dim newFile As String = newPath & Format(fileDecoder.DataDate, "yyyy-MM-dd") & " " & fileDecoder.vehicleNumber & ".SDD"
                        ' The full paths are compared without regard to case. Re-importing a file
                        ' that already sits in the backup would otherwise delete that file before
                        ' moving it onto itself.
                        If Not String.Equals(System.IO.Path.GetFullPath(oldFile), System.IO.Path.GetFullPath(newFile), StringComparison.OrdinalIgnoreCase) Then
                            If My.Computer.FileSystem.FileExists(newFile) Then
                                ' Any earlier copy at the destination is removed first, so the
                                ' newest import replaces it.
                                My.Computer.FileSystem.DeleteFile(newFile)
                            End If
                            My.Computer.FileSystem.MoveFile(oldFile, newFile)
                        End If

                        Dim drawing As SaveCurve = New SaveCurve
                        ' The bitmap reuses the backup name with a BMP extension, so each image
                        ' sits beside its data file.
                        newFile = newPath & Format(fileDecoder.DataDate, "yyyy-MM-dd") & " " & fileDecoder.vehicleNumber & ".BMP"
                        drawing.OpenFile(fileDecoder, newFile)
                        Debug.WriteLine(Format(Now, "HH:mm:ss"))
                    Else
                        hasError = True
                    End If
                Catch ex As Exception
                    Debug.WriteLine(ex.ToString)
                    hasError = True
                End Try
                Label1.Text = progressFiles.ToString & " / " & count.ToString
            Next
            Label1.Text = progressFiles.ToString & " / " & count.ToString
            If hasError Then
                ' A single summary message is shown after all files, not one per failure.
                MessageBox.Show("部分檔案無法正確傳輸")
            End If
        End If
        ' The buttons are re-enabled on every path, including a cancelled dialog.
        Button1.Enabled = True
        Button2.Enabled = True
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
