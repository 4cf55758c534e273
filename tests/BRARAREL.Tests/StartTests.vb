''' <summary>
''' The program starts: its main window opens a form from its button (each form's job has its own
''' test in JobTests).
''' </summary>
Public Class StartTests
    Public Sub New()
        Assert.NotNull(Folder)
    End Sub

    <Fact>
    Public Sub MainWindowOpensAForm()
        Using main As New BRARAREL.Form1()
            main.Show()
            main.Button5.PerformClick()
            Dim opened = Application.OpenForms.OfType(Of BRARAREL.VehicleForm)().Single()
            Assert.True(opened.Visible)
            opened.Close()
        End Using
    End Sub
End Class
