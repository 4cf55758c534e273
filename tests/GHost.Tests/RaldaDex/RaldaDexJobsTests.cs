/*
 * Drives the log tool's forms in process through their own event handlers and checks what they
 * show, save and open. The first test runs the program's entry point and steps through its menu
 * from a timer; the others create Fo_GetLog, Fo_Report and fo_TextTransfer directly, each inside a
 * Modals scope whose Texts the asserts read for dialog messages. Records move between forms as
 * SARTCData arrays written and read by FileTool.SaveBin and FileTool.OpenBin. Each test puts its
 * files in a temporary folder or beside the program and, in finally blocks, removes them and
 * disposes its forms.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using GHost.Tests.Device;
using RaldaDex;
using Xunit;

namespace GHost.Tests.RaldaDex
{
    // The jobs of RaldaDex's menu, each through its form's own handlers (forms need Xvfb).
    public class RaldaDexJobsTests
    {
        /// <summary>
        /// Returns every sub-item's text, the item's own text included, so index 0 is the row's
        /// first column.
        /// </summary>
        static string[] Cells(ListViewItem item)
        {
            return item.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).ToArray();
        }

        static string TempDir()
        {
            // A GUID in N format is 32 hex digits without hyphens, giving each call its own
            // folder.
            string dir = Path.Combine(Path.GetTempPath(), "raldadex" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        // Program.Main opens Main with its menus in Chinese and the report names of
        // RaldaDex.INI; 關於 shows the version; 讀取文字檔 opens again after its window was closed;
        // 離開 ends the program after 讀取行車記錄 and 報表 were shown.
        [Fact]
        public void StartsShowsAboutAndExits()
        {
            // The program reads RaldaDex.INI beside itself, here beside the test host.
            string ini = Path.Combine(Application.StartupPath, "RaldaDex.INI");
            // The INI is copied in only when none is there, and the finally below deletes it only
            // in that case, so an existing file is left alone.
            bool hadIni = File.Exists(ini);
            if (!hadIni)
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RaldaDex.INI"), ini);
            // ReportIDTable is static, so it is cleared first to make the later asserts show what
            // this run of the program loaded.
            TInitSetting.ReportIDTable.Clear();
            Main main = null;
            string[] menu = null;
            string title = null, about = null;
            bool reopened = false;
            Exception error = null;
            int ticks = 0;
            // A Windows Forms timer ticks on this thread's message loop, so its steps run inside
            // the program's own loop once the entry point starts it.
            using (Modals modals = new Modals())
            using (Timer drive = new Timer { Interval = 200 })
            {
                drive.Tick += delegate
                {
                    // The timer is stopped while a step runs and restarted after it, so a step
                    // that shows a dialog or pumps messages cannot start the next step inside
                    // itself.
                    drive.Stop();
                    try
                    {
                        // Each tick is one step, about 200 ms apart: 1 reads the title and menu
                        // and opens About, 2 opens the other windows, 3 chooses exit; ticks 4 to
                        // 29 do nothing, and reaching 30, roughly six seconds on, means the
                        // program never ended.
                        switch (++ticks)
                        {
                            case 1:
                                main = Application.OpenForms.OfType<Main>().Single();
                                title = main.Text;
                                MenuStrip strip = Ui.Get<MenuStrip>(main, "menuStrip1");
                                // The top-level items are followed by the first menu's drop-down
                                // items, with separators left out, giving the six texts asserted
                                // below.
                                menu = strip.Items.Cast<ToolStripItem>()
                                    .Concat(((ToolStripMenuItem)strip.Items[0]).DropDownItems.Cast<ToolStripItem>())
                                    .Where(i => !(i is ToolStripSeparator)).Select(i => i.Text).ToArray();
                                Ui.Click(main, "MenuItem_About_Click");
                                about = modals.Texts.LastOrDefault();
                                break;
                            case 2:
                                Ui.Click(main, "StripMenuItem_DeviceLog_Click");
                                Ui.Click(main, "MenuItem_Report_Click");
                                Ui.Click(main, "MenuItem_TextFile_Click");
                                // The text-file window is closed and its menu item clicked again;
                                // the window must come back visible.
                                Ui.Get<Form>(main, "FTextTransfer").Close();
                                Ui.Click(main, "MenuItem_TextFile_Click");
                                reopened = Ui.Get<Form>(main, "FTextTransfer").Visible;
                                break;
                            case 3:
                                Ui.Click(main, "MenuItem_Close_Click");
                                break;
                            case 30:
                                throw new Exception("離開 did not end the program");
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any failure is kept for the assert after the run, and ExitThread ends
                        // the message loop so the entry point returns instead of hanging.
                        error = ex;
                        Application.ExitThread();
                    }
                    drive.Start();
                };
                drive.Start();
                try
                {
                    // Invoke with no arguments calls the parameterless entry point and blocks
                    // until it returns.
                    typeof(Main).Assembly.EntryPoint.Invoke(null, null);
                }
                finally
                {
                    if (!hadIni)
                        File.Delete(ini);
                }
            }
            Assert.Null(error);
            // Version is a static field read by reflection, so the asserts follow whatever the
            // program defines.
            string version = (string)typeof(Main).Assembly.GetType("RaldaDex.Program").GetField("Version").GetValue(null);
            Assert.Equal("MITATO GetLog " + version, title);
            Assert.Equal(new[] { "操作", "關於", "讀取行車記錄", "報表", "讀取文字檔", "離開" }, menu);
            // Report ID 1 comes from the INI, and 3 must not be present.
            Assert.Equal("記錄位置", TInitSetting.ReportIDTable[1]);
            Assert.False(TInitSetting.ReportIDTable.ContainsKey(3));
            Assert.Contains("Version " + version, about);
            Assert.True(reopened);
            // The exit choice must have closed and disposed the main form.
            Assert.True(main.IsDisposed);
        }

        // 讀取行車記錄 against the tracker stand-in: open its port, read a day of records with
        // an event report id (a row a second and the count), 存檔 the encrypted .Bin into the Export folder, a day without records, 關閉.
        [Fact]
        public void GetLogReadsSavesAndCloses()
        {
            Ui.SetLanguage();
            TInitSetting.ReportIDTable.Clear();
            // The INI supplies the report names, so report 164 appears with its name in the list.
            TInitSetting.GetINI(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RaldaDex.INI"));
            // The link path carries the process ID so separate runs don't share it.
            string link = Path.Combine(Path.GetTempPath(), "ttyRaldaDex" + Process.GetCurrentProcess().Id);
            // The tracker process serves one day with three records, each with report ID 164.
            Process tracker = U1EPAConsoleTests.StartTracker(link, "--day 2023-05-07 --records 3 --report 164");
            Fo_GetLog form = new Fo_GetLog();
            try
            {
                using (Modals modals = new Modals())
                {
                    form.Show();
                    // With no port listed, 開啟 says the port can't be opened.
                    Ui.Get<ComboBox>(form, "comb_device").DataSource = new string[0];
                    Ui.Click(form, "bu_open_Click");
                    Assert.Equal("無法開啟連接埠", Ui.Get<Label>(form, "le_FirstLogTime").Text);
                    Ui.Get<ComboBox>(form, "comb_device").DataSource = new[] { link };
                    Ui.Click(form, "bu_open_Click");
                    // Once the port opens, the button's text switches to its close label.
                    Assert.Equal("關閉", Ui.Get<Button>(form, "bu_open").Text);

                    MonthCalendar calendar = Ui.Get<MonthCalendar>(form, "monthCalendar1");
                    ListView list = Ui.Get<ListView>(form, "li_PosList");
                    Label count = Ui.Get<Label>(form, "la_Count"), state = Ui.Get<Label>(form, "la_state");
                    calendar.SetDate(new DateTime(2023, 5, 7));
                    Ui.Click(form, "bu_getLog_Click");
                    // WaitFor polls for up to 10 seconds; on timeout the message lists every
                    // dialog text seen.
                    Assert.True(Ui.WaitFor(() => modals.Texts.Contains("讀取完成"), 10000), string.Join("|", modals.Texts));
                    Assert.Equal(new[] { "序號", "車機編號", "時間", "車速", "累計里程", "報告類型", "經度", "緯度", "衛星數", "電壓" },
                        list.Columns.Cast<ColumnHeader>().Select(c => c.Text));
                    // Each record becomes 30 rows, one per second of its speed history, so three
                    // records give 90.
                    Assert.Equal(90, list.Items.Count);
                    Assert.Equal("筆數: 90", count.Text);
                    // Empty cells are turned into null for the comparison; the first row of a
                    // record carries only serial, modem ID, time, speed and mileage.
                    Assert.Equal(new[] { "1", "357000000000001", "2023/05/07 08:00:00", "70", "100.0", null, null, null, null, null },
                        Cells(list.Items[0]).Select(s => s == "" ? null : s).ToArray());
                    // The thirtieth row falls on the record's own time and alone carries the
                    // report ID with its name, the position, satellites and voltage.
                    Assert.Equal(new[] { "30", "357000000000001", "2023/05/07 08:00:29", "55", "100.5", "164:進入電子圍籬", "121.5654", "25.033", "8", "12600" },
                        Cells(list.Items[29]));

                    // The default name is in the Export folder beside the program (here the test
                    // host), which the first 存檔 makes; the test removes what it made.
                    string export = Path.Combine(Application.StartupPath, "Export");
                    // The default file name is the modem ID, an underscore, the day as yyyyMMdd
                    // and .Bin.
                    string saved = Path.Combine(export, "357000000000001_20230507.Bin");
                    // Whether Export existed is noted so only a folder this test created gets
                    // removed.
                    bool had = Directory.Exists(export);
                    SARTCData[] back;
                    try
                    {
                        Ui.Click(form, "bu_Export_Click");
                        Assert.StartsWith("存檔成功", modals.Texts.Last());
                        // The saved bytes must not contain the struct's name as ASCII text, and
                        // OpenBin must still read all 90 rows back.
                        Assert.DoesNotContain("SARTCData", Encoding.ASCII.GetString(File.ReadAllBytes(saved)));
                        back = FileTool.OpenBin(saved);
                    }
                    finally
                    {
                        File.Delete(saved);
                        if (!had && Directory.Exists(export))
                            Directory.Delete(export);
                    }
                    Assert.Equal(90, back.Length);
                    // The last row read back is the final second of the third record.
                    Assert.Equal(new DateTime(2023, 5, 7, 8, 1, 29), back[89].RTCTime);

                    // A day with no records sets the state label and empties the list and count.
                    calendar.SetDate(new DateTime(2023, 5, 8));
                    Ui.Click(form, "bu_getLog_Click");
                    Assert.True(Ui.WaitFor(() => state.Text == "查無資料", 10000), state.Text);
                    Assert.Empty(list.Items);
                    Assert.Equal("筆數: 0", count.Text);

                    // A second click closes the port, restores the open label and disables
                    // groupBox1.
                    Ui.Click(form, "bu_open_Click");
                    Assert.Equal("開啟", Ui.Get<Button>(form, "bu_open").Text);
                    Assert.False(Ui.Get<GroupBox>(form, "groupBox1").Enabled);
                }
            }
            finally
            {
                // Disposed, killed and deleted even when an assert fails, so no form, process or
                // link outlives the test.
                form.Dispose();
                tracker.Kill();
                File.Delete(link);
            }
        }

        // 報表 opens a .Bin, lists it and charts the speed over the chosen hours (the first
        // record too); 重繪 over other hours, and a bad range is refused; a row click and the wheel
        // zoom around the row; pressing on the chart shows time, speed and mileage there; 另存圖檔
        // saves JPEG or BMP.
        [Fact]
        public void ReportListsChartsZoomsAndSaves()
        {
            Ui.SetLanguage();
            string dir = TempDir();
            DateTime start = new DateTime(2023, 5, 7, 8, 55, 0);
            // 600 records, one per second from 08:55:00, with speed i mod 100 and Mileage 100000 +
            // 10 i.
            SARTCData[] day = Enumerable.Range(0, 600).Select(i => new SARTCData {
                ModemID = 357000000000001, RTCTime = start.AddSeconds(i), Speed = (ushort)(i % 100), Mileage = 100000 + i * 10 }).ToArray();
            string bin = Path.Combine(dir, "day.Bin");
            Assert.True(FileTool.SaveBin(day, bin));
            Fo_Report form = new Fo_Report();
            try
            {
                using (Modals modals = new Modals())
                {
                    form.Show();
                    Ui.Get<OpenFileDialog>(form, "openFileDialog1").FileName = bin;
                    Ui.Click(form, "bu_OpenFile_Click");
                    ListView list = Ui.Get<ListView>(form, "li_PosList");
                    Chart chart = Ui.Get<Chart>(form, "chart1");
                    Assert.Equal(600, list.Items.Count);
                    // The series named ChartArea1 holds one point per record, its X an OLE
                    // Automation date compared to nine decimal places.
                    Assert.Equal(600, chart.Series["ChartArea1"].Points.Count);
                    Assert.Equal(start.ToOADate(), chart.Series["ChartArea1"].Points[0].XValue, 9);
                    Assert.Contains("357000000000001", chart.Titles["Title2"].Text);
                    // The first and last Mileage differ by 5990, which the title shows as 6.0.
                    Assert.Contains("當日里程：6.0", chart.Titles["Title2"].Text);

                    TextBox from = Ui.Get<TextBox>(form, "te_From"), to = Ui.Get<TextBox>(form, "te_To");
                    from.Text = "9";
                    to.Text = "10";
                    Ui.Click(form, "bu_paint_Click");
                    // Hours 9 to 10 keep records from 09:00:00 on, indexes 300 to 599, and the
                    // axis starts at 09:00.
                    Assert.Equal(300, chart.Series["ChartArea1"].Points.Count);
                    Assert.Equal(new DateTime(2023, 5, 7, 9, 0, 0).ToOADate(), chart.ChartAreas[0].AxisX.Minimum, 9);
                    from.Text = "10";
                    Ui.Click(form, "bu_paint_Click");
                    // Equal from and to hours are refused with a single dialog text.
                    Assert.Equal(new[] { "無效的繪圖範圍" }, modals.Texts);

                    DateTime row = new DateTime(2023, 5, 7, 9, 0, 0);
                    // Row 300 is 09:00:00; selecting it puts the cursor on that time and the axis
                    // start 3 minutes before it.
                    list.Items[300].Selected = true;
                    Assert.Equal(row.AddMinutes(-3).ToOADate(), chart.ChartAreas[0].AxisX.Minimum, 9);
                    Assert.Equal(row.ToOADate(), chart.ChartAreas[0].CursorX.Position, 9);
                    // One wheel notch of delta 120 sets the range box to 10 and moves the axis
                    // start to 5 minutes before the row.
                    Ui.Call(form, "OnMouseWheel", new MouseEventArgs(MouseButtons.None, 0, 0, 0, 120));
                    Assert.Equal("10", Ui.Get<TextBox>(form, "te_Range").Text);
                    Assert.Equal(row.AddMinutes(-5).ToOADate(), chart.ChartAreas[0].AxisX.Minimum, 9);

                    // The press is at the chart's centre; the time read back is only bounded
                    // loosely, since it depends on where the plot area's pixels fall.
                    Ui.Call(chart, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, chart.Width / 2, chart.Height / 2, 0));
                    DateTime at = DateTime.ParseExact(Ui.Get<TextBox>(form, "te_CurTime").Text, "yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture);
                    Assert.InRange(at, row.AddMinutes(-5), row.AddMinutes(7));
                    // Seconds since the first record index the record under the cursor, whose
                    // speed is k mod 100 and whose mileage is Mileage_Mile in F1 format.
                    int k = (int)(at - start).TotalSeconds;
                    Assert.Equal((k % 100).ToString(), Ui.Get<TextBox>(form, "te_CurSpeed").Text);
                    Assert.Equal(day[k].Mileage_Mile.ToString("F1"), Ui.Get<TextBox>(form, "te_CurMileage").Text);

                    // With the range box emptied, the wheel and a row click leave the chart as it is.
                    Ui.Get<TextBox>(form, "te_Range").Text = "";
                    Ui.Call(form, "OnMouseWheel", new MouseEventArgs(MouseButtons.None, 0, 0, 0, 120));
                    list.Items[301].Selected = true;
                    Assert.Equal(row.AddMinutes(-5).ToOADate(), chart.ChartAreas[0].AxisX.Minimum, 9);

                    SaveFileDialog save = Ui.Get<SaveFileDialog>(form, "saveFileDialog1");
                    // Filter index 1 saves JPEG and 2 saves BMP; the first two bytes are checked
                    // against FF D8 and 42 4D, the two formats' signatures.
                    foreach (Tuple<int, string, string> kind in new[] { Tuple.Create(1, "chart.jpeg", "FF-D8"), Tuple.Create(2, "chart.bmp", "42-4D") })
                    {
                        save.FileName = Path.Combine(dir, kind.Item2);
                        save.FilterIndex = kind.Item1;
                        Ui.Click(form, "Bu_SaveChart_Click");
                        Assert.Equal(kind.Item3, BitConverter.ToString(File.ReadAllBytes(save.FileName), 0, 2));
                    }
                }
            }
            finally
            {
                form.Dispose();
                Directory.Delete(dir, true);
            }
        }

        // 讀取文字檔 turns a .txt of U1EPA position lines into <name>.Bin beside it, which
        // 報表 then opens.
        [Fact]
        public void TextFileBecomesABinTheReportOpens()
        {
            Ui.SetLanguage();
            string dir = TempDir();
            string txt = Path.Combine(dir, "log.txt");
            // Three lines 30 s apart; the speed of second j of each line is 40 + j.
            string speeds = string.Concat(Enumerable.Range(0, 30).Select(j => (40 + j).ToString("X2")));
            // Line r is 30 s after line r - 1 and both its mileage fields are 100500 + 500 r; a
            // blank final line is added after them.
            File.WriteAllLines(txt, Enumerable.Range(0, 3).Select(r => {
                string t = new DateTime(2023, 5, 7, 8, 0, 29).AddSeconds(30 * r).ToString("yyyyMMddHHmmss");
                return "357000000000001," + t + ",121.565400,25.033000,69,90,30,8,1,0,0,0,0," + t + "," + (100500 + r * 500) + ",69," + (100500 + r * 500) + ",1500,12600," + speeds;
            }).Concat(new[] { "" }));
            fo_TextTransfer form = new fo_TextTransfer();
            Fo_Report report = new Fo_Report();
            try
            {
                using (Modals modals = new Modals())
                {
                    form.Show();
                    Ui.Get<OpenFileDialog>(form, "openFileDialog1").FileName = txt;
                    Ui.Click(form, "bu_GetFile_Click");
                    // The path box lists each chosen file followed by a semicolon and a space.
                    Assert.Equal(txt + "; ", Ui.Get<TextBox>(form, "te_FilePath").Text);
                    Ui.Click(form, "bu_Export_Click");
                    string bin = Path.Combine(dir, "log.Bin");
                    // The .Bin takes the text file's name and folder, and the only dialog text is
                    // the success message with its path.
                    Assert.Equal(new[] { "存檔成功 " + bin }, modals.Texts);

                    report.Show();
                    Ui.Get<OpenFileDialog>(report, "openFileDialog1").FileName = bin;
                    Ui.Click(report, "bu_OpenFile_Click");
                    ListView list = Ui.Get<ListView>(report, "li_PosList");
                    // Three lines of 30 seconds each give 90 rows.
                    Assert.Equal(90, list.Items.Count);
                    // The first row is 29 s before the first line's time and has the first speed,
                    // 40.
                    Assert.Equal("2023/05/07 08:00:00", list.Items[0].SubItems[2].Text);
                    Assert.Equal("40", list.Items[0].SubItems[3].Text);
                    Assert.Equal("2023/05/07 08:01:29", list.Items[89].SubItems[2].Text);
                    // The last row carries the third line's mileage, 101500, shown as 101.5.
                    Assert.Equal("101.5", list.Items[89].SubItems[4].Text);
                }
            }
            finally
            {
                form.Dispose();
                report.Dispose();
                Directory.Delete(dir, true);
            }
        }
    }
}
