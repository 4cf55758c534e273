Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Each job of the program, run from its form on .sdd files made for it.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Reading Folder forces the Fixture module to initialize first. That creates the temporary
    ''' folder, points DataDirectory at it and sets the storage path, speed limit and RPM limit
    ''' before any form or database call runs.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(Folder)
    End Sub

    <Fact>
    Public Sub TransportImportsEachFileAndReportsTheOneThatFails()
        ' The three files are for consecutive days, so each one gets its own backup name and its
        ' own trip rows.
        Dim first = WriteSdd("t/a.sdd", "TF-1", #4/1/2016 8:00:00 AM#)
        Dim second = WriteSdd("t/b.sdd", "TF-1", #4/2/2016 8:00:00 AM#)
        Dim bad = WriteSdd("t/bad.sdd", "TF-1", #4/3/2016 8:00:00 AM#)
        Dim bytes = File.ReadAllBytes(bad)
        ' Offset 15 is past the FA marker and the ten-character vehicle, so this overwrites the
        ' fifth character of the date text in the FA block and leaves the file's date unreadable.
        bytes(15) = AscW("x"c)
        File.WriteAllBytes(bad, bytes)
        Using form As New BRARAREL.TransportForm()
            form.Show()
            ' The bad file is picked between the two good ones. A single message and a label of 3
            ' / 3 show that the failure neither stops the run nor repeats per file.
            Assert.Equal({"部分檔案無法正確傳輸"}, Click(form.Button2, form.OpenFileDialog1, {first, bad, second}))
            Assert.Equal("3 / 3", form.Label1.Text)
        End Using
        Dim backup = Path.Combine(BRARAREL.My.MySettings.Default.Storage_Path, "Backup", "2016-04")
        Assert.True(File.Exists(Path.Combine(backup, "2016-04-01 TF-1.SDD")))
        ' An import also leaves a .BMP beside the day's .SDD in the month folder.
        Assert.True(File.Exists(Path.Combine(backup, "2016-04-02 TF-1.BMP")))
        ' A good source file is moved away. The failed one stays where it was picked.
        Assert.False(File.Exists(first))
        Assert.True(File.Exists(bad))
        ' Each good file holds the one trip of Trip, so two rows are expected.
        Assert.Equal(2, Query("select * from trips where vehicle_number = ?", "TF-1").Rows.Count)

        ' A backed-up file picked again, its path spelled apart from the one built, stays.
        Using form As New BRARAREL.TransportForm()
            form.Show()
            ' No message is expected here: the file is already at its backup path, and the later
            ' check shows that importing it did not delete it.
            Assert.Empty(Click(form.Button2, form.OpenFileDialog1, {Path.Combine(backup, "2016-04-01 TF-1.SDD")}))
        End Using
        Assert.True(File.Exists(Path.Combine(backup, "2016-04-01 TF-1.SDD")))
    End Sub

    <Fact>
    Public Sub TripCurveDrawsTheDayAndFollowsZoomScrollWheelAndCursor()
        Store("TC-1", #3/1/2016#)
        Using form As New BRARAREL.TripCurve()
            form.Show()
            form.ListBox1.SelectedValue = "TC-1"
            form.DateTimePicker1.Value = #3/1/2016#
            Assert.Empty(Click(form.Button1))
            ' The distance comes from the samples: five seconds each at 20, 45, 70, 95, 70, 40 and
            ' 10 km/h sum to 1750 km/h·s, and 1750 / 3600 ≈ 0.486 km. The last shown second is
            ' 08:00:49, because at 08:00:50 the RPM is 0.
            Assert.Equal({"08:00:00", "08:00:49", "00:00:50", "0.486 KM", "TC-1"}, {form.Label18.Text, form.Label19.Text, form.Label20.Text, form.Label21.Text, form.Label44.Text})
            ' The count of blue pixels for the whole-day view is the baseline for the zoom check
            ' below.
            Dim dayInk = CountPixels(form.Curve_Box.Image, Color.Blue)
            Assert.True(dayInk > 0)

            ' With zoom 8 and the scroll at 28800 s (08:00:00), the window is 1800 s wide. The
            ' trip then covers more of the chart, so more blue is drawn.
            form.TrackBar1.Value = 8
            Raise(form, "TrackBar1_Scroll", EventArgs.Empty)
            form.HScrollBar1.Value = 28800
            Raise(form, "HScrollBar1_Scroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, 28800))
            Assert.Equal(1800, form.HScrollBar1.LargeChange)
            Assert.True(CountPixels(form.Curve_Box.Image, Color.Blue) > dayInk)

            ' The x position assumes a plot with a 30-pixel margin on each side spanning the
            ' 1800-second window. Being 25 seconds in points at about second 28825, and the range
            ' allows for integer rounding.
            form.Draw_Line(New MouseEventArgs(MouseButtons.Right, 1, 30 + (form.Curve_Box.Width - 60) * 25 \ 1800, 100, 0))
            Assert.InRange(CInt(Field(form, "Current_Second")), 28824, 28826)
            Assert.True(CBool(Field(form, "Has_Show_Line")))
            ' The cursor moved onto a second with no record prints without its balloon.
            form.Draw_Line(New MouseEventArgs(MouseButtons.Right, 1, form.Curve_Box.Width - 40, 100, 0))
            ' A preview controller renders the page in memory, so no printer is needed.
            form.PrintDocument1.PrintController = New PreviewPrintController()
            form.PrintDocument1.Print()

            Raise(form, "Curve_Box_MouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
            ' One wheel notch down (delta -120) moves the window by one LargeChange: 28800 + 1800
            ' = 30600.
            Assert.Equal(30600, form.HScrollBar1.Value)
        End Using
    End Sub

    <Fact>
    Public Sub TripCurveSaysWhenTheDayHasNoFile()
        Store("TC-2", #3/1/2016#)
        Using form As New BRARAREL.TripCurve()
            form.Show()
            form.ListBox1.SelectedValue = "TC-2"
            form.DateTimePicker1.Value = #3/2/2016#
            ' Only 2016-03-01 was stored, so asking for the next day shows the message that the
            ' file does not exist.
            Assert.Equal({"檔案不存在"}, Click(form.Button1))
        End Using
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheChartPage()
        Store("PR-1", #3/1/2016#)
        Using form As New BRARAREL.TripCurve()
            form.Show()
            form.ListBox1.SelectedValue = "PR-1"
            form.DateTimePicker1.Value = #3/1/2016#
            ' Button1 draws the day and Button2 opens the preview dialog. The page is then printed
            ' again into a controller the test holds, so its pages can be read.
            Click(form.Button1)
            Click(form.Button2)
            Assert.True(form.PrintPreviewDialog1.Visible)
            Dim controller As New PreviewPrintController()
            form.PrintDocument1.PrintController = controller
            form.PrintDocument1.Print()
            Dim pages = controller.GetPreviewPageInfo()
            Assert.Single(pages)
            Assert.True(CountPixels(pages(0).Image, Color.Blue) > 0)
            form.PrintPreviewDialog1.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DetailTableListsTripsAndEventsOfTheVehicles()
        ' The two vehicles are stored on different days, and the range covers both days.
        Store("DT-1", #5/1/2016#)
        Store("DT-2", #5/2/2016#)
        Using form As New BRARAREL.Form2()
            form.Show()
            form.ListBox1.SelectedValue = "DT-1"
            form.DateTimePicker1.Value = #5/1/2016#
            form.DateTimePicker2.Value = #5/2/2016#
            Click(form.Button1)
            Dim trips = form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).ToList()
            ' The first row is a header row for the vehicle. The row under it is its trip, with
            ' the date, the time span, the driver and three events.
            Assert.Equal({"DT-1||||", "|2016-05-01|08:00:00 ~ 08:00:50|[D001]|3"}, trips.Take(2))
            Assert.Equal(3, form.DataGridView2.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
            ' The 95 km/h samples begin after 10 idle seconds and three five-second steps, at
            ' second 25.
            Assert.Equal("超速", form.DataGridView2.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(2).Value) = "2016-05-01 08:00:25").Cells(3).Value)
            form.TabControl1.SelectedIndex = 1
            ' DoEvents lets the tab switch be processed before the headers are read.
            Application.DoEvents()
            Assert.Equal({"車號", "駕駛", "日期時間", "類型", "參考值", "異常數值"}, form.DataGridView2.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))
        End Using
    End Sub

    <Fact>
    Public Sub StatisticsTableSumsWorkTimeTripsAndEvents()
        Store("ST-1", #6/1/2016#)
        Store("ST-1", #6/2/2016#)
        Using form As New BRARAREL.Form3()
            form.Show()
            form.ListBox1.SelectedValue = "ST-1"
            form.DateTimePicker1.Value = #6/1/2016#
            form.DateTimePicker2.Value = #6/2/2016#
            Click(form.Button1)
            Dim row = form.DataGridView1.Rows(0)
            ' Two 50-second trips make 100 s, which shows as 00:02. Each day adds one trip and
            ' three events.
            Assert.Equal({"ST-1", "0 day 00:02", "2", "6"}, row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))
        End Using
    End Sub

    <Fact>
    Public Sub VehicleFormListsAddsEditsAndDeletesVehicles()
        Query("insert into vehicles (number, speed_limit) values (?, ?)", "VF-1", "60")
        Query("insert into vehicles (number, speed_limit) values (?, ?)", "VF-2", "50")
        Using form As New BRARAREL.VehicleForm()
            form.Show()
            Dim grid = form.DataGridView1
            Dim shown = grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value).ToList()
            Assert.Contains("VF-1|60", shown)
            Assert.Contains("VF-2|50", shown)
            ' NewRowIndex is the grid's blank row for adding entries. Typing into it creates a
            ' row.
            Dim added = grid.NewRowIndex
            TypeIn(grid, added, 0, "NEW-001")
            TypeIn(grid, added, 1, "70")
            ' The indices in shown match the grid rows, because only the new row, which comes
            ' last, was left out.
            Dim edited = shown.IndexOf("VF-1|60")
            TypeIn(grid, edited, 1, "65")
            grid.CurrentCell = grid.Rows(shown.IndexOf("VF-2|50")).Cells(0)
            grid.Rows(grid.CurrentCell.RowIndex).Selected = True
            ' The private key handler is invoked as if Delete were pressed on the selected VF-2
            ' row. Button2 then saves all three changes.
            GetType(DataGridView).GetMethod("ProcessDataGridViewKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.Delete)})
            form.Button2.PerformClick()
        End Using
        Dim saved = Query("select number, speed_limit from vehicles where number in ('VF-1', 'VF-2', 'NEW-001') order by number").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & "|" & r(1)).ToList()
        Assert.Equal({"NEW-001|70", "VF-1|65"}, saved)
    End Sub

    ''' <summary>
    ''' Types text into a cell of the grid and leaves it, as a user does.
    ''' </summary>
    Private Sub TypeIn(grid As DataGridView, row As Integer, column As Integer, text As String)
        grid.CurrentCell = grid.Rows(row).Cells(column)
        ' BeginEdit(True) selects the cell's text, so the text set next replaces it. EndEdit
        ' commits the value to the row.
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.EndEdit()
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadBackOnTheNextStart()
        Dim entered = {Path.Combine(Folder, "Elsewhere"), "80", "3500", "50", "70"}
        ' The first start saves the texts and shows them back. The second start reads them without
        ' typing, which proves they persisted.
        Assert.Equal(entered, Start(entered))
        Assert.Equal(entered, Start(Nothing))
    End Sub

    ''' <summary>
    ''' Starts the program in an application domain of its own, where SettingsRun saves the texts
    ''' in 參數設定 (or, given none, reads and resets them) and closes it; returns what it showed.
    ''' </summary>
    Private Function Start(texts As String()) As String()
        Dim here = AppDomain.CurrentDomain.BaseDirectory
        ' A separate domain using the program's own config file loads settings as the real program
        ' would. Unloading it discards everything the run left in memory.
        Dim domain = AppDomain.CreateDomain("BRARAREL", Nothing, New AppDomainSetup With {.ApplicationBase = here, .ConfigurationFile = Path.Combine(here, "BRARAREL.exe.config")})
        Try
            domain.SetData("in", texts)
            ' Drive runs inside the new domain, so its timer belongs to that domain.
            ' ExecuteAssembly then blocks in the program's message loop until the main window
            ' closes.
            domain.DoCallBack(AddressOf SettingsRun.Drive)
            domain.ExecuteAssembly(Path.Combine(here, "BRARAREL.exe"))
            ' An exception in the timer handler comes back only as text in domain data. It is
            ' checked here before the output is trusted.
            Assert.Null(domain.GetData("error"))
            Return CType(domain.GetData("out"), String())
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    <Fact>
    Public Sub LogReportShowsThirtyMinutesOfSamplesWithTheTitle()
        Dim file = WriteSdd("lr.sdd", "LR-1", #7/1/2016 8:00:00 AM#)
        Using form As New BRARAREL.LogReport()
            form.Show()
            Click(form.Button1, form.OpenFileDialog1, {file})
            form.DateTimePicker1.Value = #7/1/2016 7:59:00 AM#
            Click(form.Button2)
            Assert.Equal("[LR-1] 2016-07-01", form.ReportViewer1.Controls.OfType(Of Label)().Single().Text)
            Dim table = form.ReportViewer1.Controls.OfType(Of DataGridView)().Single()
            Assert.Equal(51, table.Rows.Count)
            Assert.Equal({"08:00:25", "95", "3500", "v", ""}, table.Rows(25).Cells.Cast(Of DataGridViewCell)().Take(5).Select(Function(c) CStr(c.Value)))
        End Using
    End Sub
End Class

Friend Module SettingsRun
    ''' <summary>
    ''' The first tick, 200 ms after the timer starts, comes from the program's message loop once
    ''' the main window is running.
    ''' </summary>
    Private ReadOnly Ticks As New Timer() With {.Interval = 200}

    ''' <summary>
    ''' Once the main window is up: opens 參數設定 from it, types the texts "in" and saves them
    ''' with 儲存, or without texts resets the settings after reading; leaves what the form showed
    ''' as "out" and closes the program.
    ''' </summary>
    Friend Sub Drive()
        AddHandler Ticks.Tick,
            Sub()
                ' The timer is stopped first, so the handler runs once and cannot re-enter while
                ' the forms are busy.
                Ticks.Stop()
                Try
                    Dim main = CType(Application.OpenForms("Form1"), BRARAREL.Form1)
                    main.Button6.PerformClick()
                    Dim form = CType(Application.OpenForms("SettingForm"), BRARAREL.SettingForm)
                    Dim boxes = {form.TextBox1, form.TextBox2, form.TextBox3, form.TextBox4, form.TextBox5}
                    ' What the form showed is recorded before anything is typed. When texts are
                    ' saved, it is replaced by them.
                    AppDomain.CurrentDomain.SetData("out", boxes.Select(Function(b) b.Text).ToArray())
                    Dim texts = CType(AppDomain.CurrentDomain.GetData("in"), String())
                    If texts Is Nothing Then
                        BRARAREL.My.MySettings.Default.Reset()
                    Else
                        For i = 0 To 4
                            boxes(i).Text = texts(i)
                        Next
                        form.Button2.PerformClick()
                        AppDomain.CurrentDomain.SetData("out", texts)
                    End If
                    ' Closing the main window ends the message loop, so ExecuteAssembly returns.
                    main.Close()
                Catch ex As Exception
                    AppDomain.CurrentDomain.SetData("error", ex.ToString())
                    ' Exiting on failure keeps ExecuteAssembly from waiting forever on a window
                    ' that is never closed.
                    Application.Exit()
                End Try
            End Sub
        Ticks.Start()
    End Sub
End Module
