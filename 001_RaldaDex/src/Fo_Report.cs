/*
 * Loads a binary log of timestamped vehicle records and shows them as a table and as a
 * speed-over-time line chart. Opening a file fills FARTCDatas, builds a lookup keyed by each
 * record's time formatted to the second, draws the day chart and then fills the list. Picking a
 * list row, or turning the mouse wheel while a row is selected, redraws the chart as a narrow
 * window centred on that row's time and puts the X cursor on it. Moving the cursor looks the same
 * time key up again to show speed and mileage below the chart.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using System.Windows.Forms.DataVisualization.Charting;
using System.Drawing.Imaging;


namespace RaldaDex
{
    public partial class Fo_Report : Form
    {
        /// <summary>
        /// Start hour of the day chart. Parses te_From with no checking, so callers run CheckRance
        /// first.
        /// </summary>
        public int ValueFrom
        {
            get { return int.Parse(te_From.Text); }
        }

        /// <summary>
        /// End hour. SettingChart treats it as exclusive and draws up to one second before it.
        /// </summary>
        public int ValueTo
        {
            get { return int.Parse(te_To.Text); }
        }

        /// <summary>
        /// Half of te_Range in minutes, rounded up, used as the distance on each side of the
        /// selected time. For example, 5 gives 3, so the window runs 3 minutes before to 3 minutes
        /// after, and 10 gives 5.
        /// </summary>
        public int ValueRange
        {
            get { int tmp = int.Parse(te_Range.Text); if (tmp % 2 == 0) return tmp / 2; else return tmp / 2 + 1; }
        }

        public Fo_Report()
        {
            InitializeComponent();
            // The wheel handler is attached here rather than in InitializeComponent.
            this.MouseWheel += new MouseEventHandler(Fo_Report_MouseWheel);
        }

        /// <summary>
        /// Steps te_Range by 5 minutes per wheel notch, kept between 5 and 1440. If a row is
        /// selected, it redraws the zoomed chart around that row.
        /// </summary>
        private void Fo_Report_MouseWheel(object sender, MouseEventArgs e)
        {
            int Value=0;
            int Current;
            // Text that does not parse leaves the range and the chart unchanged.
            if (!int.TryParse(te_Range.Text, out Current))
                return;
            if (e.Delta >0)
            {
                Value = Current + 5;
                    if (Value > 1440)
                        Value = 1440;
            }
            
            else if (e.Delta < 0)
            {
                Value = Current - 5;
                if (Value < 5) Value = 5;
            }
            te_Range.Text = Value.ToString();

            if (li_PosList.SelectedItems.Count > 0)
            {
                DateTimeIntervalType Type = DateTimeIntervalType.Minutes;
                // Windows of 60 minutes or more get an hourly interval type.
                if (Value >= 60) Type = DateTimeIntervalType.Hours; else Type = DateTimeIntervalType.Minutes;
                // Column 2 holds the time in the same "yyyy/MM/dd HH:mm:ss" form used as the table
                // key, so the lookup below finds the record it was made from.
                DateTime tmp = DateTime.Parse(li_PosList.SelectedItems[0].SubItems[2].Text);
                SetSpeed(tmp.AddMinutes(-1 * ValueRange), tmp.AddMinutes(ValueRange), Type);
                // The cursor goes to the time of the record kept for that second in
                // FARTCDataTable.
                double Pos = ((SARTCData)FARTCDataTable[tmp.ToString("yyyy/MM/dd HH:mm:ss")]).RTCTime.ToOADate();
                chart1.ChartAreas[0].CursorX.SetCursorPosition(Pos);
            }
        }

        /// <summary>
        /// Records from the last opened file, in file order. Starts empty so the length checks in
        /// the handlers pass before any load.
        /// </summary>
        private SARTCData[] FARTCDatas = new SARTCData[0];

        /// <summary>
        /// Maps each record's time text, to the second, to the first record with that time. Later
        /// records in the same second are not added.
        /// </summary>
        private Hashtable FARTCDataTable = new Hashtable();

        /// <summary>
        /// Maps the same time text to the first list row made for it.
        /// </summary>
        private Hashtable FPosListTable = new Hashtable();

        private bool FChartClick = false;

        /// <summary>
        /// initChart creates the "Title2" subtitle that SettingChart later looks up by name, so it
        /// must run before any chart is drawn.
        /// </summary>
        private void Report_Load(object sender, EventArgs e)
        {
            initUI();
            initChart();
            // Maximizing raises Resize, which redraws only once data has been loaded.
            this.WindowState = FormWindowState.Maximized;

        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Closing by the user only hides the form, so loaded data and the chart survive
            // reopening it. It closes for real when the main window closes.
            e.Cancel = e.CloseReason == CloseReason.UserClosing;
            this.Hide();
        }

        /// <summary>
        /// Replaces the fixed column header texts with localized strings from
        /// LanguageMgr.ResourceMgr.
        /// </summary>
        private void initUI()
        {
            Coh_NO.Text = LanguageMgr.ResourceMgr.GetString("RecordNumber");
            Coh_ModemID.Text = LanguageMgr.ResourceMgr.GetString("ModemID");
            Coh_Speed.Text = LanguageMgr.ResourceMgr.GetString("Speed");
            Coh_Odometer.Text = LanguageMgr.ResourceMgr.GetString("Odometer");
            Coh_RTCTime.Text = LanguageMgr.ResourceMgr.GetString("RTC_Time");
            Coh_ReportID.Text = LanguageMgr.ResourceMgr.GetString("ReportID");
            Coh_Latitude.Text = LanguageMgr.ResourceMgr.GetString("Latitude");
            Coh_Longitude.Text = LanguageMgr.ResourceMgr.GetString("Longitude");
            Coh_Satellites.Text = LanguageMgr.ResourceMgr.GetString("Satellites");
            Coh_Voltage.Text = LanguageMgr.ResourceMgr.GetString("Voltage");


        }

        /// <summary>
        /// Sets the chart background, a main title and an empty subtitle named "Title2". It clears
        /// the series so that nothing is plotted until data is loaded.
        /// </summary>
        private void initChart()
        {
            chart1.BackColor = Color.Wheat;
            chart1.Location = new Point(0, 0);
            System.Windows.Forms.DataVisualization.Charting.Title ti = chart1.Titles.Add("Title") as System.Windows.Forms.DataVisualization.Charting.Title;
            ti.Alignment = ContentAlignment.TopCenter;
            ti.Font = new System.Drawing.Font("Arial", 18F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ti.Text = "行車記錄統計圖";
            System.Windows.Forms.DataVisualization.Charting.Title SubTitle = chart1.Titles.Add("Title2") as System.Windows.Forms.DataVisualization.Charting.Title;
            SubTitle.Text = "";
            chart1.Series.Clear();

        }

        /// <summary>
        /// Loads the chosen file, rebuilds the time lookup, draws the day chart if there is any
        /// data, and then refills the list.
        /// </summary>
        private void bu_OpenFile_Click(object sender, EventArgs e)
        {
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                FARTCDatas = FileTool.OpenBin(openFileDialog1.FileName);
                FARTCDataTable.Clear();
                foreach (SARTCData FARTCData in FARTCDatas)
                {
                    try
                    {
                        // With more than one record in the same second, only the first is kept
                        // under that key.
                        if (!FARTCDataTable.ContainsKey(FARTCData.RTCTime.ToString("yyyy/MM/dd HH:mm:ss")))
                            FARTCDataTable.Add(FARTCData.RTCTime.ToString("yyyy/MM/dd HH:mm:ss"), FARTCData);
                    }
                    catch { }
                }
                if ((FARTCDatas != null) && (FARTCDatas.Length > 0))
                    SettingChart();

                // Runs even for an empty file, so the list is cleared.
                UIAddNewPosData();
            }
        }

        /// <summary>
        /// Rebuilds the list from FARTCDatas, one row per record in file order, numbered from 1.
        /// </summary>
        private void UIAddNewPosData()
        {
            li_PosList.Items.Clear();
            FPosListTable.Clear();
            foreach (SARTCData FARTCData in FARTCDatas)
            {
                string[] t = new string[li_PosList.Columns.Count];
                t[0] = (li_PosList.Items.Count + 1).ToString();
                t[1] = (FARTCData.ModemID).ToString();
                t[2] = FARTCData.RTCTime.ToString("yyyy/MM/dd HH:mm:ss");
                t[3] = (FARTCData.Speed).ToString();
                // Mileage is shown with one decimal, for example 12.345 becomes "12.3".
                t[4] = FARTCData.Mileage_Mile.ToString("F1");
                if (FARTCData.ReportID > 0)
                {
                    t[5] = ReportName(FARTCData.ReportID);
                }
                // Zero coordinates, satellite counts or voltage flags leave their cells blank.
                if (FARTCData.Longitude != 0)
                    t[6] = FARTCData.Longitude.ToString();
                if (FARTCData.Latitude != 0)
                    t[7] = FARTCData.Latitude.ToString();
                if (FARTCData.Satellites != 0)
                    t[8] = FARTCData.Satellites.ToString();
                // The voltage cell depends on EPA_Voltage being nonzero, but the text comes from
                // Voltage.
                if (FARTCData.EPA_Voltage != 0)
                    t[9] = FARTCData.Voltage.ToString();
                ListViewItem Item = new ListViewItem(t);
                li_PosList.Items.Add(Item);
                if (!FPosListTable.ContainsKey(FARTCData.RTCTime.ToString("yyyy/MM/dd HH:mm:ss")))
                    FPosListTable.Add(FARTCData.RTCTime.ToString("yyyy/MM/dd HH:mm:ss"), Item);
            }
        }

        /// <summary>
        /// Redraws the full-range chart whenever the form size changes, as long as data is loaded.
        /// </summary>
        private void Report_Resize(object sender, EventArgs e)
        {
            if ((FARTCDatas != null) && (FARTCDatas.Length > 0))
                SettingChart();
        }

        /// <summary>
        /// Redraws the day chart in the same way as Report_Resize.
        /// </summary>
        private void Pi_Chart_SizeChanged(object sender, EventArgs e)
        {
            if ((FARTCDatas != null) && (FARTCDatas.Length > 0))
            {
                SettingChart();
            }
        }

        private void check_Mileage_CheckedChanged(object sender, EventArgs e)
        {
            if ((FARTCDatas != null) && (FARTCDatas.Length > 0))
                SettingChart();
        }

        private void check_Speed_CheckedChanged(object sender, EventArgs e)
        {
            if ((FARTCDatas != null) && (FARTCDatas.Length > 0))
                SettingChart();
        }

        /// <summary>
        /// The range is valid only when both boxes parse, From is less than To, and To is at most
        /// 24. Otherwise it shows a message box and returns false.
        /// </summary>
        private bool CheckRance()
        {
            int from = 0, To = 0;
            if (int.TryParse(te_From.Text, out from) && int.TryParse(te_To.Text, out To) && from < To && To <= 24)
                return true;
            else
            {
                MessageBox.Show("無效的繪圖範圍");
                return false;
            }
        }

        /// <summary>
        /// Draws the speed chart for the chosen hours of the first record's date and writes the
        /// subtitle.
        /// </summary>
        private void SettingChart()
        {
            if (!CheckRance())
                return;
            DateTime From, To;

            // The date comes from the first record only. With From 0 and To 24 the window runs
            // from 00:00:00 to 23:59:59 of that day, about 1440 minutes, so SetSpeed picks an
            // hourly grid.
            From = new DateTime(FARTCDatas[0].RTCTime.Year, FARTCDatas[0].RTCTime.Month, FARTCDatas[0].RTCTime.Day, ValueFrom, 0, 0);
            To = new DateTime(FARTCDatas[0].RTCTime.Year, FARTCDatas[0].RTCTime.Month, FARTCDatas[0].RTCTime.Day, ValueTo - 1, 59, 59);
            SetSpeed(From, To, DateTimeIntervalType.Hours);

            System.Windows.Forms.DataVisualization.Charting.Title SubTitle = chart1.Titles["Title2"];
            SubTitle.Alignment = ContentAlignment.TopCenter;
            SubTitle.Font = new System.Drawing.Font("Arial", 12F, FontStyle.Regular, GraphicsUnit.Point, 0);
            // Day mileage is the last record's mileage minus the first record's, whatever hour
            // range is plotted.
            double DayMileage = FARTCDatas[FARTCDatas.Length - 1].Mileage_Mile - FARTCDatas[0].Mileage_Mile;
            SubTitle.Text = "車牌：                    車機編號："
                          + string.Format("{0,-20}", FARTCDatas[0].ModemID.ToString())
                          + "              當日里程："
                          + DayMileage.ToString("F1")
                          + "            日期："
                          + From.ToString("yyyy/MM/dd");
        }

        /// <summary>
        /// Builds a mileage line for the same hour window. The loop starts at the second record. A
        /// 10-minute minor grid is added when the range spans 4 hours or less.
        /// </summary>
        private void SetMileage()
        {
            chart1.ChartAreas.Clear();
            System.Windows.Forms.DataVisualization.Charting.ChartArea ChtArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea("ChartArea1");
            chart1.ChartAreas.Add(ChtArea1);
            ChtArea1.AxisX.MajorGrid.IntervalType = DateTimeIntervalType.Hours;
            ChtArea1.AxisX.MajorGrid.Interval = 1;
            ChtArea1.AxisX.MajorTickMark.Interval = 1;
            if ((ValueTo - ValueFrom) <= 4)
            {
                ChtArea1.AxisX.MinorGrid.Enabled = true;
                ChtArea1.AxisX.MinorGrid.LineColor = Color.Blue;
                ChtArea1.AxisX.MinorGrid.Interval = 10;
                ChtArea1.AxisX.MinorGrid.IntervalType = DateTimeIntervalType.Minutes;
            }
            ChtArea1.AxisX.LineColor = Color.Black;
            ChtArea1.AxisY.LineColor = Color.Green;
            ChtArea1.AxisX.LabelStyle.Format = "HH:mm";
            ChtArea1.AxisY.Title = "里程";
            ChtArea1.AxisY.TextOrientation = TextOrientation.Stacked;
            ChtArea1.AxisY.TitleFont = new System.Drawing.Font("Arial", 12F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ChtArea1.AxisY.TitleAlignment = System.Drawing.StringAlignment.Center;
            chart1.Series.Clear();
            System.Windows.Forms.DataVisualization.Charting.Series Ser1 = chart1.Series.Add("ChartArea1");
            Ser1.XValueType = ChartValueType.DateTime;
            Ser1.YValueType = ChartValueType.Int32;
            Ser1.ChartType = SeriesChartType.Line;
            Ser1.IsValueShownAsLabel = false;





            DateTime From = new DateTime(FARTCDatas[0].RTCTime.Year, FARTCDatas[0].RTCTime.Month, FARTCDatas[0].RTCTime.Day, ValueFrom, 0, 0);
            DateTime To = new DateTime(FARTCDatas[0].RTCTime.Year, FARTCDatas[0].RTCTime.Month, FARTCDatas[0].RTCTime.Day, ValueTo - 1, 59, 59);

            for (int i = 1; i < FARTCDatas.Length; i++)
            {
                if ((FARTCDatas[i].RTCTime >= From) && (FARTCDatas[i].RTCTime <= To))
                {
                    string description = "里程";
                    double value;
                    value = FARTCDatas[i].Mileage_Mile;
                    DateTime PointDate = FARTCDatas[i].RTCTime;
                    int pointIndex = chart1.Series["ChartArea1"].Points.AddXY(PointDate.ToOADate(), value);
                    chart1.Series["ChartArea1"].LegendText = description;
                }
            }

        }

        /// <summary>
        /// Rebuilds the chart area and its series from scratch, plotting the speed of each record
        /// whose time falls between FromDate and ToDate inclusive.
        /// </summary>
        private void SetSpeed(DateTime FromDate, DateTime ToDate, DateTimeIntervalType IntervalType)
        {
            chart1.ChartAreas.Clear();
            System.Windows.Forms.DataVisualization.Charting.ChartArea ChtArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea("ChartArea1");
            chart1.ChartAreas.Add(ChtArea1);
            System.Windows.Forms.DataVisualization.Charting.Cursor cursor = null;
            cursor = chart1.ChartAreas[0].CursorY;
            // Only the X cursor is styled and made user-movable, red and two pixels wide, stepping
            // in seconds.
            cursor = chart1.ChartAreas[0].CursorX;
            cursor.LineWidth = 2;
            cursor.LineDashStyle = ChartDashStyle.Solid;
            cursor.LineColor = Color.Red;
            cursor.SelectionColor = Color.Brown;
            cursor.IntervalType = DateTimeIntervalType.Seconds;
            cursor.IsUserEnabled = true;
            TimeSpan time = new TimeSpan(ToDate.Ticks - FromDate.Ticks);
            // Grid spacing follows the window length. Under 30 minutes it is a 1-minute grid, and
            // the default 5-minute wheel window (6 minutes) lands here. Under 60 minutes it is a
            // 5-minute grid. Under 120 and under 240 minutes the grid type is minutes and a minor
            // interval of 10 or 30 is set. From 240 minutes up the grid type is hours.
            if (time.TotalMinutes < 30)
            {
                ChtArea1.AxisX.MajorGrid.IntervalType = DateTimeIntervalType.Minutes;
                ChtArea1.AxisX.MajorGrid.Interval = 1;
                ChtArea1.AxisX.MajorTickMark.Interval = 1;
            }
            else if (time.TotalMinutes < 60)
            {
                ChtArea1.AxisX.MajorGrid.IntervalType = DateTimeIntervalType.Minutes;
                ChtArea1.AxisX.MajorGrid.Interval = 5;
                ChtArea1.AxisX.MajorTickMark.Interval = 5;
            }
            else if (time.TotalMinutes < 120)
            {
                ChtArea1.AxisX.MajorGrid.IntervalType = DateTimeIntervalType.Minutes;
                ChtArea1.AxisX.MinorGrid.Interval = 10;
            }
            else if (time.TotalMinutes < 240)
            {
                ChtArea1.AxisX.MajorGrid.IntervalType = DateTimeIntervalType.Minutes;
                ChtArea1.AxisX.MinorGrid.Interval = 30;

            }
            else
            {
                ChtArea1.AxisX.MajorGrid.IntervalType = DateTimeIntervalType.Hours;
            }
            ChtArea1.AxisX.LineColor = Color.Black;
            ChtArea1.AxisY.LineColor = Color.Green;
            ChtArea1.AxisX.LabelStyle.Format = "HH:mm";
            ChtArea1.AxisY.Title = "速度";
            ChtArea1.AxisY.TextOrientation = TextOrientation.Stacked;
            ChtArea1.AxisY.TitleFont = new System.Drawing.Font("Arial", 12F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ChtArea1.AxisY.TitleAlignment = System.Drawing.StringAlignment.Center;
            ChtArea1.AxisX.Minimum = FromDate.ToOADate();
            // The axis extends 2 minutes past the last plotted time.
            ChtArea1.AxisX.Maximum = ToDate.AddMinutes(2).ToOADate();
            

            chart1.Series.Clear();
            System.Windows.Forms.DataVisualization.Charting.Series Ser1 = chart1.Series.Add("ChartArea1");
            Ser1.XValueType = ChartValueType.DateTime;
            Ser1.YValueType = ChartValueType.Int32;
            Ser1.ChartType = SeriesChartType.Line;
            Ser1.IsValueShownAsLabel = false;
            for (int i = 0; i < FARTCDatas.Length; i++)
            {
                if ((FARTCDatas[i].RTCTime >= FromDate) && (FARTCDatas[i].RTCTime <= ToDate))
                {
                    string description = "速度";
                    double value;
                    value = FARTCDatas[i].Speed;
                    DateTime PointDate = FARTCDatas[i].RTCTime;
                    int pointIndex = chart1.Series["ChartArea1"].Points.AddXY(PointDate.ToOADate(), value);
                    chart1.Series["ChartArea1"].LegendText = description;
                    // The series is kept out of the legend.
                    chart1.Series["ChartArea1"].IsVisibleInLegend = false;
                }
            }
        }

        /// <summary>
        /// Redraws the day chart with the hours currently in te_From and te_To.
        /// </summary>
        private void bu_paint_Click(object sender, EventArgs e)
        {
            if ((FARTCDatas != null) && (FARTCDatas.Length > 0))
                SettingChart();
        }

        /// <summary>
        /// Lets through only the digits 0–9 (codes 48–57), Enter (13) and Backspace (8). Setting
        /// Handled to true drops any other typed character.
        /// </summary>
        private void KeyPress(object sender, KeyPressEventArgs e)
        {
            if ((e.KeyChar == 48) ||
                (e.KeyChar == 49) ||
                (e.KeyChar == 50) ||
                (e.KeyChar == 51) ||
                (e.KeyChar == 52) ||
                (e.KeyChar == 53) ||
                (e.KeyChar == 54) ||
                (e.KeyChar == 55) ||
                (e.KeyChar == 56) ||
                (e.KeyChar == 57) ||
                (e.KeyChar == 13)  ||
                (e.KeyChar == 8 )
                )
            {
                e.Handled =false;
            }
            else
                e.Handled = true;
        }

        /// <summary>
        /// Returns "id:name" when TInitSetting.ReportIDTable has the id, and just the id text
        /// otherwise.
        /// </summary>
        private string ReportName(int ReportID)
        {
            if (TInitSetting.ReportIDTable.ContainsKey(ReportID))
            {
                string t = ReportID.ToString() + ":" + (string)TInitSetting.ReportIDTable[ReportID];
                return t;
            }
            else
                return ReportID.ToString();
        }

        /// <summary>
        /// Shows the time under the cursor to the second. Speed and mileage are filled only when a
        /// record has exactly that second as its key; otherwise both boxes are cleared.
        /// </summary>
        private void chart1_CursorPositionChanging(object sender, CursorEventArgs e)
        {
            DateTime t = DateTime.FromOADate(e.NewPosition);
            te_CurTime.Text = t.ToString("yyyy/MM/dd HH:mm:ss");
            if (FARTCDataTable.ContainsKey(t.ToString("yyyy/MM/dd HH:mm:ss")))
            {
                te_CurSpeed.Text = ((SARTCData)FARTCDataTable[t.ToString("yyyy/MM/dd HH:mm:ss")]).Speed.ToString();
                te_CurMileage.Text = ((SARTCData)FARTCDataTable[t.ToString("yyyy/MM/dd HH:mm:ss")]).Mileage_Mile.ToString("F1");
            }
            else
            {
                te_CurSpeed.Text = "";
                te_CurMileage.Text = "";
            }
            chart1.Focus();
        }

        /// <summary>
        /// Redraws a window of ValueRange minutes on each side of the selected row's time and puts
        /// the cursor on that row.
        /// </summary>
        private void li_PosList_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (li_PosList.SelectedItems.Count > 0)
            {
                int Range;
                // The parsed value is only a validity check, because the window width comes from
                // ValueRange.
                if (!int.TryParse(te_Range.Text, out Range))
                    return;
                DateTime tmp = DateTime.Parse(li_PosList.SelectedItems[0].SubItems[2].Text);
                SetSpeed(tmp.AddMinutes(-1 * ValueRange), tmp.AddMinutes(ValueRange), DateTimeIntervalType.Minutes);
                double Pos;
                Pos = ((SARTCData)FARTCDataTable[tmp.ToString("yyyy/MM/dd HH:mm:ss")]).RTCTime.ToOADate();
                chart1.ChartAreas[0].CursorX.SetCursorPosition(Pos);


            }

        }

        /// <summary>
        /// Renders the chart at its current on-screen size into a bitmap and saves it in the format
        /// picked in the dialog.
        /// </summary>
        private void Bu_SaveChart_Click(object sender, EventArgs e)
        {
            if (saveFileDialog1.ShowDialog() == DialogResult.OK)
            {
                string FilePath = saveFileDialog1.FileName;
                //创建位图
                Bitmap bit = new Bitmap(this.chart1.Width, this.chart1.Height);
                //将Chart绘制在位图上
                this.chart1.DrawToBitmap(bit, new Rectangle(new Point(0, 0), new Size(this.chart1.Width, this.chart1.Height)));
                //保存位图
                switch (saveFileDialog1.FilterIndex)
                {
                    // FilterIndex counts from 1 in the order of the dialog's filter: 1 is JPEG and
                    // 2 is BMP.
                    case 1: bit.Save(FilePath, ImageFormat.Jpeg); break;
                    case 2: bit.Save(FilePath, ImageFormat.Bmp); break;
                }
            }

        }
    }
}
