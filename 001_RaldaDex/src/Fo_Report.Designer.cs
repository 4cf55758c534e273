namespace RaldaDex
{
    partial class Fo_Report
    {
        /// <summary>
        /// 設計工具所需的變數。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清除任何使用中的資源。
        /// </summary>
        /// <param name="disposing">如果應該處置 Managed 資源則為 true，否則為 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form 設計工具產生的程式碼

        /// <summary>
        /// 此為設計工具支援所需的方法 - 請勿使用程式碼編輯器修改此方法的內容。
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series();
            this.panel1 = new System.Windows.Forms.Panel();
            this.te_Range = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.te_To = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.te_From = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.bu_paint = new System.Windows.Forms.Button();
            this.bu_OpenFile = new System.Windows.Forms.Button();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.panel2 = new System.Windows.Forms.Panel();
            this.li_PosList = new System.Windows.Forms.ListView();
            this.Coh_NO = new System.Windows.Forms.ColumnHeader();
            this.Coh_ModemID = new System.Windows.Forms.ColumnHeader();
            this.Coh_RTCTime = new System.Windows.Forms.ColumnHeader();
            this.Coh_Speed = new System.Windows.Forms.ColumnHeader();
            this.Coh_Odometer = new System.Windows.Forms.ColumnHeader();
            this.Coh_ReportID = new System.Windows.Forms.ColumnHeader();
            this.Coh_Longitude = new System.Windows.Forms.ColumnHeader();
            this.Coh_Latitude = new System.Windows.Forms.ColumnHeader();
            this.Coh_Satellites = new System.Windows.Forms.ColumnHeader();
            this.Coh_Voltage = new System.Windows.Forms.ColumnHeader();
            this.splitter2 = new System.Windows.Forms.Splitter();
            this.panel3 = new System.Windows.Forms.Panel();
            this.chart1 = new System.Windows.Forms.DataVisualization.Charting.Chart();
            this.panel4 = new System.Windows.Forms.Panel();
            this.Bu_SaveChart = new System.Windows.Forms.Button();
            this.te_CurMileage = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.te_CurSpeed = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.te_CurTime = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).BeginInit();
            this.panel4.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.Bu_SaveChart);
            this.panel1.Controls.Add(this.te_Range);
            this.panel1.Controls.Add(this.label6);
            this.panel1.Controls.Add(this.te_To);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.te_From);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.bu_paint);
            this.panel1.Controls.Add(this.bu_OpenFile);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(870, 48);
            this.panel1.TabIndex = 0;
            // 
            // te_Range
            // 
            this.te_Range.Location = new System.Drawing.Point(544, 12);
            this.te_Range.Name = "te_Range";
            this.te_Range.Size = new System.Drawing.Size(43, 22);
            this.te_Range.TabIndex = 11;
            this.te_Range.Text = "5";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(453, 17);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(85, 12);
            this.label6.TabIndex = 10;
            this.label6.Text = "繪圖範圍(分鐘)";
            // 
            // te_To
            // 
            this.te_To.Location = new System.Drawing.Point(288, 7);
            this.te_To.Name = "te_To";
            this.te_To.Size = new System.Drawing.Size(43, 22);
            this.te_To.TabIndex = 9;
            this.te_To.Text = "24";
            this.te_To.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPress);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(265, 12);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(17, 12);
            this.label2.TabIndex = 8;
            this.label2.Text = "至";
            // 
            // te_From
            // 
            this.te_From.Location = new System.Drawing.Point(198, 7);
            this.te_From.Name = "te_From";
            this.te_From.Size = new System.Drawing.Size(43, 22);
            this.te_From.TabIndex = 7;
            this.te_From.Text = "0";
            this.te_From.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPress);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(117, 12);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(74, 12);
            this.label1.TabIndex = 6;
            this.label1.Text = "繪圖間距   從";
            // 
            // bu_paint
            // 
            this.bu_paint.Location = new System.Drawing.Point(355, 8);
            this.bu_paint.Name = "bu_paint";
            this.bu_paint.Size = new System.Drawing.Size(75, 23);
            this.bu_paint.TabIndex = 5;
            this.bu_paint.Text = "重繪";
            this.bu_paint.UseVisualStyleBackColor = true;
            this.bu_paint.Click += new System.EventHandler(this.bu_paint_Click);
            // 
            // bu_OpenFile
            // 
            this.bu_OpenFile.Location = new System.Drawing.Point(12, 8);
            this.bu_OpenFile.Name = "bu_OpenFile";
            this.bu_OpenFile.Size = new System.Drawing.Size(89, 23);
            this.bu_OpenFile.TabIndex = 0;
            this.bu_OpenFile.Text = "讀取資料檔";
            this.bu_OpenFile.UseVisualStyleBackColor = true;
            this.bu_OpenFile.Click += new System.EventHandler(this.bu_OpenFile_Click);
            // 
            // splitter1
            // 
            this.splitter1.Dock = System.Windows.Forms.DockStyle.Top;
            this.splitter1.Location = new System.Drawing.Point(0, 48);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(870, 3);
            this.splitter1.TabIndex = 1;
            this.splitter1.TabStop = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.li_PosList);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Location = new System.Drawing.Point(0, 51);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(870, 199);
            this.panel2.TabIndex = 2;
            // 
            // li_PosList
            // 
            this.li_PosList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.Coh_NO,
            this.Coh_ModemID,
            this.Coh_RTCTime,
            this.Coh_Speed,
            this.Coh_Odometer,
            this.Coh_ReportID,
            this.Coh_Longitude,
            this.Coh_Latitude,
            this.Coh_Satellites,
            this.Coh_Voltage});
            this.li_PosList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.li_PosList.FullRowSelect = true;
            this.li_PosList.Location = new System.Drawing.Point(0, 0);
            this.li_PosList.MultiSelect = false;
            this.li_PosList.Name = "li_PosList";
            this.li_PosList.Size = new System.Drawing.Size(870, 199);
            this.li_PosList.TabIndex = 19;
            this.li_PosList.UseCompatibleStateImageBehavior = false;
            this.li_PosList.View = System.Windows.Forms.View.Details;
            this.li_PosList.SelectedIndexChanged += new System.EventHandler(this.li_PosList_SelectedIndexChanged);
            // 
            // Coh_NO
            // 
            this.Coh_NO.Text = "NO";
            // 
            // Coh_ModemID
            // 
            this.Coh_ModemID.Text = "Modem ID";
            this.Coh_ModemID.Width = 80;
            // 
            // Coh_RTCTime
            // 
            this.Coh_RTCTime.Text = "RTC Time";
            this.Coh_RTCTime.Width = 120;
            // 
            // Coh_Speed
            // 
            this.Coh_Speed.Text = "Speed";
            this.Coh_Speed.Width = 110;
            // 
            // Coh_Odometer
            // 
            this.Coh_Odometer.Text = "Odometer";
            this.Coh_Odometer.Width = 80;
            // 
            // Coh_ReportID
            // 
            this.Coh_ReportID.Text = "ReportID";
            this.Coh_ReportID.Width = 101;
            // 
            // Coh_Longitude
            // 
            this.Coh_Longitude.Text = "Longitude";
            this.Coh_Longitude.Width = 77;
            // 
            // Coh_Latitude
            // 
            this.Coh_Latitude.Text = "Latitude";
            this.Coh_Latitude.Width = 68;
            // 
            // Coh_Satellites
            // 
            this.Coh_Satellites.Text = "Satellites";
            // 
            // Coh_Voltage
            // 
            this.Coh_Voltage.Text = "Voltage";
            // 
            // splitter2
            // 
            this.splitter2.Dock = System.Windows.Forms.DockStyle.Top;
            this.splitter2.Location = new System.Drawing.Point(0, 250);
            this.splitter2.Name = "splitter2";
            this.splitter2.Size = new System.Drawing.Size(870, 3);
            this.splitter2.TabIndex = 3;
            this.splitter2.TabStop = false;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.chart1);
            this.panel3.Controls.Add(this.panel4);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Location = new System.Drawing.Point(0, 253);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(870, 247);
            this.panel3.TabIndex = 4;
            // 
            // chart1
            // 
            chartArea1.Name = "ChartArea1";
            this.chart1.ChartAreas.Add(chartArea1);
            this.chart1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chart1.Location = new System.Drawing.Point(0, 0);
            this.chart1.Name = "chart1";
            series1.ChartArea = "ChartArea1";
            series1.Name = "Series1";
            this.chart1.Series.Add(series1);
            this.chart1.Size = new System.Drawing.Size(870, 206);
            this.chart1.TabIndex = 0;
            this.chart1.Text = "chart1";
            this.chart1.CursorPositionChanging += new System.EventHandler<System.Windows.Forms.DataVisualization.Charting.CursorEventArgs>(this.chart1_CursorPositionChanging);
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.te_CurMileage);
            this.panel4.Controls.Add(this.label5);
            this.panel4.Controls.Add(this.te_CurSpeed);
            this.panel4.Controls.Add(this.label3);
            this.panel4.Controls.Add(this.te_CurTime);
            this.panel4.Controls.Add(this.label4);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel4.Location = new System.Drawing.Point(0, 206);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(870, 41);
            this.panel4.TabIndex = 1;
            // 
            // Bu_SaveChart
            // 
            this.Bu_SaveChart.Location = new System.Drawing.Point(607, 9);
            this.Bu_SaveChart.Name = "Bu_SaveChart";
            this.Bu_SaveChart.Size = new System.Drawing.Size(75, 22);
            this.Bu_SaveChart.TabIndex = 16;
            this.Bu_SaveChart.Text = "另存圖檔";
            this.Bu_SaveChart.UseVisualStyleBackColor = true;
            this.Bu_SaveChart.Click += new System.EventHandler(this.Bu_SaveChart_Click);
            // 
            // te_CurMileage
            // 
            this.te_CurMileage.Location = new System.Drawing.Point(472, 7);
            this.te_CurMileage.Name = "te_CurMileage";
            this.te_CurMileage.ReadOnly = true;
            this.te_CurMileage.Size = new System.Drawing.Size(124, 22);
            this.te_CurMileage.TabIndex = 15;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(413, 16);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(53, 12);
            this.label5.TabIndex = 14;
            this.label5.Text = "累計里程";
            // 
            // te_CurSpeed
            // 
            this.te_CurSpeed.Location = new System.Drawing.Point(259, 8);
            this.te_CurSpeed.Name = "te_CurSpeed";
            this.te_CurSpeed.ReadOnly = true;
            this.te_CurSpeed.Size = new System.Drawing.Size(124, 22);
            this.te_CurSpeed.TabIndex = 13;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(224, 16);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(29, 12);
            this.label3.TabIndex = 12;
            this.label3.Text = "車速";
            // 
            // te_CurTime
            // 
            this.te_CurTime.Location = new System.Drawing.Point(77, 8);
            this.te_CurTime.Name = "te_CurTime";
            this.te_CurTime.ReadOnly = true;
            this.te_CurTime.Size = new System.Drawing.Size(124, 22);
            this.te_CurTime.TabIndex = 11;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(42, 16);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(29, 12);
            this.label4.TabIndex = 10;
            this.label4.Text = "時間";
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.Filter = "Bin檔案|*.bin";
            // 
            // saveFileDialog1
            // 
            this.saveFileDialog1.DefaultExt = "JPEG";
            this.saveFileDialog1.Filter = "JPEG檔案|*.jpeg|BMP檔案|*.bmp";
            // 
            // Fo_Report
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(870, 500);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.splitter2);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.splitter1);
            this.Controls.Add(this.panel1);
            this.Name = "Fo_Report";
            this.Text = "Report";
            this.Load += new System.EventHandler(this.Report_Load);
            this.Resize += new System.EventHandler(this.Report_Resize);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).EndInit();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Splitter splitter2;
        private System.Windows.Forms.Panel panel3;
        internal System.Windows.Forms.ListView li_PosList;
        private System.Windows.Forms.ColumnHeader Coh_NO;
        private System.Windows.Forms.ColumnHeader Coh_ModemID;
        private System.Windows.Forms.ColumnHeader Coh_RTCTime;
        private System.Windows.Forms.ColumnHeader Coh_Speed;
        private System.Windows.Forms.ColumnHeader Coh_Odometer;
        private System.Windows.Forms.Button bu_OpenFile;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.Button bu_paint;
        private System.Windows.Forms.ColumnHeader Coh_ReportID;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox te_From;
        private System.Windows.Forms.TextBox te_To;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ColumnHeader Coh_Longitude;
        private System.Windows.Forms.ColumnHeader Coh_Latitude;
        private System.Windows.Forms.ColumnHeader Coh_Satellites;
        private System.Windows.Forms.ColumnHeader Coh_Voltage;
        private System.Windows.Forms.DataVisualization.Charting.Chart chart1;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.TextBox te_CurMileage;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox te_CurSpeed;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox te_CurTime;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox te_Range;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button Bu_SaveChart;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
    }
}
