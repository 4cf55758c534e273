Imports System.Data.Common
Imports System.Drawing
Imports System.Reflection
Imports System.Text

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a fresh database and storage folder for the run, .sdd files made from
''' the layout Decoder reads, and answers to the modal windows that a click opens.
''' </summary>
Friend Module Fixture
    Friend ReadOnly Folder As String = MakeFolder()

    Private Function MakeFolder() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "brararel-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Directory.Delete(path, True)
        AppDomain.CurrentDomain.SetData("DataDirectory", path)
        Dim settings = BRARAREL.My.MySettings.Default
        settings.Storage_Path = IO.Path.Combine(path, "Storage")
        settings.Speed_Limit = 90
        settings.RPM_LIMIT = "3000"
        Return path
    End Function

    ''' <summary>
    ''' One sample: speed in km/h, RPM, status bits (D0 is bit 0) and how many more seconds it
    ''' repeats.
    ''' </summary>
    Friend Function S(speed As Double, rpm As Integer, status As Integer, Optional repeat As Integer = 0) As Integer()
        Return {CInt(speed * 10), rpm, status, repeat}
    End Function

    ''' <summary>
    ''' A trip from 08:00:00: 10 s idle, up past 90 km/h and 3000 RPM for 5 s, down, 5 s idle, off
    ''' at 08:00:50.
    ''' </summary>
    Friend ReadOnly Trip As Integer()() = {S(0, 800, 1, 9), S(20, 1500, 1, 4), S(45, 2000, 1, 4), S(70, 2500, 1, 4), S(95, 3500, 1, 4),
        S(70, 2500, 1, 4), S(40, 2000, 1, 4), S(10, 1000, 1, 4), S(0, 800, 1, 4), S(0, 0, 0)}

    ''' <summary>
    ''' An .sdd file: the FA block (vehicle, date), an FB trip start (BCD time, driver), one FC per
    ''' sample, and an end header.
    ''' </summary>
    Friend Function Sdd(vehicle As String, start As Date, driver As String, samples As Integer()()) As Byte()
        Dim bytes As New List(Of Byte) From {&HFA}
        bytes.AddRange(Encoding.ASCII.GetBytes(vehicle.PadRight(10) & start.ToString("yyyyMMddHHmmss")))
        bytes.AddRange(New Byte(14) {})
        bytes.Add(&HFB)
        Dim digits = start.ToString("yyyyMMddHHmmss")
        For i = 0 To 12 Step 2
            bytes.Add(Convert.ToByte(digits.Substring(i, 2), 16))
        Next
        bytes.Add(0)
        bytes.AddRange(Encoding.ASCII.GetBytes(driver.PadRight(12)))
        bytes.AddRange(New Byte(7) {})
        For Each sample In samples
            bytes.AddRange({&HFC, CByte(sample(1) \ 50), CByte(sample(2)), CByte(sample(0) \ 16), CByte((sample(0) Mod 16) * 16 + sample(3))})
        Next
        bytes.AddRange({&HFE, 0, 0, 0, 0, 0, 0, 0})
        Return bytes.ToArray()
    End Function

    Friend Function WriteSdd(name As String, vehicle As String, start As Date, Optional samples As Integer()() = Nothing) As String
        Dim path = IO.Path.Combine(Folder, "in", name)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllBytes(path, Sdd(vehicle, start, "D001", If(samples, Trip)))
        Return path
    End Function

    ''' <summary>
    ''' The program's database through its own OleDb classes (a DbConnection).
    ''' </summary>
    Friend Function Db() As DbConnection
        Dim type = GetType(BRARAREL.Form1).Assembly.GetType("System.Data.OleDb.OleDbConnection")
        Dim connection = CType(Activator.CreateInstance(type, BRARAREL.My.MySettings.Default.BRARARELConnectionString), DbConnection)
        connection.Open()
        Return connection
    End Function

    Friend Function Query(sql As String, ParamArray values As Object()) As DataTable
        Using connection = Db(), command = connection.CreateCommand()
            command.CommandText = sql
            For Each value In values
                Dim parameter = command.CreateParameter()
                parameter.Value = value
                command.Parameters.Add(parameter)
            Next
            Dim table As New DataTable()
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function

    ''' <summary>
    ''' Clicks the button, giving a file dialog that it opens these files, and reads and closes
    ''' each message box; returns the messages.
    ''' </summary>
    Friend Function Click(button As Button, Optional dialog As FileDialog = Nothing, Optional files As String() = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim timer As New Timer() With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                    If form.GetType().Name = "MessageBoxForm" Then
                        messages.Add(CStr(Field(form, "msgbox_text")))
                        form.Close()
                    ElseIf dialog IsNot Nothing AndAlso form.GetType().Name = "DialogForm" AndAlso form.Visible Then
                        Field(dialog, "fileNameComboBox", GetType(FileDialog)).Text = String.Join(" ", files.Select(Function(f) """" & f & """"))
                        Field(dialog, "openSaveButton", GetType(FileDialog)).PerformClick()
                    End If
                Next
            End Sub
        ' Mono's dialog hangs opening typed paths from a last folder that is gone: start it in theirs.
        If dialog IsNot Nothing Then dialog.InitialDirectory = Path.GetDirectoryName(files(0))
        timer.Start()
        Try
            button.PerformClick()
            Application.DoEvents()
        Finally
            timer.Dispose()
        End Try
        Return messages
    End Function

    Friend Function Field(target As Object, name As String, Optional type As Type = Nothing) As Object
        Return If(type, target.GetType()).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' Calls a form's private event handler, as the control's event would.
    ''' </summary>
    Friend Sub Raise(target As Object, handler As String, e As EventArgs)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {Nothing, e})
    End Sub

    Friend Function CountPixels(image As Image, color As Color) As Integer
        Dim bitmap = New Bitmap(image)
        Dim count = 0
        For x = 0 To bitmap.Width - 1
            For y = 0 To bitmap.Height - 1
                If bitmap.GetPixel(x, y).ToArgb() = color.ToArgb() Then count += 1
            Next
        Next
        Return count
    End Function
End Module

Friend Module Stored
    ''' <summary>
    ''' A day as an import leaves it: the .sdd in Storage_Path\Backup\yyyy-MM and its trips in the
    ''' database, through Decoder, Analyze and save.
    ''' </summary>
    Friend Function Store(vehicle As String, day As Date) As String
        Dim path = IO.Path.Combine(BRARAREL.My.MySettings.Default.Storage_Path, "Backup", day.ToString("yyyy-MM"), day.ToString("yyyy-MM-dd") & " " & vehicle & ".SDD")
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllBytes(path, Sdd(vehicle, day.AddHours(8), "D001", Trip))
        Dim decoder As New BRARAREL.Decoder(path)
        decoder.decode()
        Dim analyzer As New BRARAREL.Analyze(decoder.records, decoder.vehicleNumber)
        Assert.True(analyzer.process())
        analyzer.save()
        Return path
    End Function
End Module
