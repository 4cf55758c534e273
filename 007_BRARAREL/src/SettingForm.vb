''' <summary>
''' Edits the stored application settings: on load it copies saved values into the text boxes, the
''' save button writes them back and persists them, and clicking the path box opens a folder picker.
''' </summary>
Public Class SettingForm

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub SettingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Text = My.Settings.Storage_Path
        TextBox2.Text = My.Settings.Speed_Limit
        TextBox3.Text = My.Settings.RPM_LIMIT
        ' Val turns the stored reference into a number before display, so only its leading numeric
        ' part is shown.
        TextBox4.Text = Val(My.Settings.Speed_Reference_1)
        TextBox5.Text = Val(My.Settings.Speed_Reference_2)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        My.Settings.Storage_Path = TextBox1.Text
        ' Val gives 0 for blank or non-numeric text, so such entries, and zero or negative ones,
        ' keep the previous limit.
        If Val(TextBox2.Text) > 0 Then
            My.Settings.Speed_Limit = Val(TextBox2.Text)
        End If
        If Val(TextBox3.Text) > 0 Then
            My.Settings.RPM_LIMIT = TextBox3.Text
        End If
        ' The reference speeds have no such guard, so blank text is saved as 0.
        My.Settings.Speed_Reference_1 = Val(TextBox4.Text)
        My.Settings.Speed_Reference_2 = Val(TextBox5.Text)
        My.Settings.Save()
    End Sub

    Private Sub TextBox1_MouseClick(sender As Object, e As EventArgs) Handles TextBox1.MouseClick
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

End Class
