namespace RaldaDex
{
    partial class Fo_GetLog
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.la_Count = new System.Windows.Forms.Label();
            this.la_state = new System.Windows.Forms.Label();
            this.bu_getLog = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.monthCalendar1 = new System.Windows.Forms.MonthCalendar();
            this.bu_Export = new System.Windows.Forms.Button();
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
            this.le_FirstLogTime = new System.Windows.Forms.Label();
            this.comb_device = new System.Windows.Forms.ComboBox();
            this.bu_open = new System.Windows.Forms.Button();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.groupBox1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.panel1);
            this.groupBox1.Controls.Add(this.bu_Export);
            this.groupBox1.Controls.Add(this.li_PosList);
            this.groupBox1.Enabled = false;
            this.groupBox1.Location = new System.Drawing.Point(10, 38);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(821, 501);
            this.groupBox1.TabIndex = 23;
            this.groupBox1.TabStop = false;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(3, 18);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(815, 188);
            this.panel1.TabIndex = 36;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.la_Count);
            this.panel3.Controls.Add(this.la_state);
            this.panel3.Controls.Add(this.bu_getLog);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel3.Location = new System.Drawing.Point(287, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(200, 188);
            this.panel3.TabIndex = 1;
            // 
            // la_Count
            // 
            this.la_Count.AutoSize = true;
            this.la_Count.Font = new System.Drawing.Font("新細明體", 12F);
            this.la_Count.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.la_Count.Location = new System.Drawing.Point(8, 29);
            this.la_Count.Name = "la_Count";
            this.la_Count.Size = new System.Drawing.Size(56, 16);
            this.la_Count.TabIndex = 23;
            this.la_Count.Text = "筆數: 0";
            // 
            // la_state
            // 
            this.la_state.AutoSize = true;
            this.la_state.ForeColor = System.Drawing.Color.Red;
            this.la_state.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.la_state.Location = new System.Drawing.Point(9, 63);
            this.la_state.Name = "la_state";
            this.la_state.Size = new System.Drawing.Size(0, 12);
            this.la_state.TabIndex = 24;
            // 
            // bu_getLog
            // 
            this.bu_getLog.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.bu_getLog.Location = new System.Drawing.Point(11, 125);
            this.bu_getLog.Name = "bu_getLog";
            this.bu_getLog.Size = new System.Drawing.Size(75, 21);
            this.bu_getLog.TabIndex = 22;
            this.bu_getLog.Text = "讀取";
            this.bu_getLog.UseVisualStyleBackColor = true;
            this.bu_getLog.Click += new System.EventHandler(this.bu_getLog_Click);
            // 
            // panel2
            // 
            this.panel2.AutoSize = true;
            this.panel2.Controls.Add(this.monthCalendar1);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(287, 188);
            this.panel2.TabIndex = 0;
            // 
            // monthCalendar1
            // 
            this.monthCalendar1.Location = new System.Drawing.Point(9, 11);
            this.monthCalendar1.Name = "monthCalendar1";
            this.monthCalendar1.TabIndex = 35;
            // 
            // bu_Export
            // 
            this.bu_Export.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.bu_Export.Location = new System.Drawing.Point(740, 472);
            this.bu_Export.Name = "bu_Export";
            this.bu_Export.Size = new System.Drawing.Size(75, 23);
            this.bu_Export.TabIndex = 19;
            this.bu_Export.Text = "存檔";
            this.bu_Export.UseVisualStyleBackColor = true;
            this.bu_Export.Click += new System.EventHandler(this.bu_Export_Click);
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
            this.li_PosList.FullRowSelect = true;
            this.li_PosList.Location = new System.Drawing.Point(3, 212);
            this.li_PosList.MultiSelect = false;
            this.li_PosList.Name = "li_PosList";
            this.li_PosList.Size = new System.Drawing.Size(812, 254);
            this.li_PosList.TabIndex = 18;
            this.li_PosList.UseCompatibleStateImageBehavior = false;
            this.li_PosList.View = System.Windows.Forms.View.Details;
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
            this.Coh_Speed.Width = 80;
            // 
            // Coh_Odometer
            // 
            this.Coh_Odometer.Text = "Odometer";
            this.Coh_Odometer.Width = 80;
            // 
            // Coh_ReportID
            // 
            this.Coh_ReportID.Text = "ReportID";
            this.Coh_ReportID.Width = 100;
            // 
            // Coh_Longitude
            // 
            this.Coh_Longitude.Text = "Longitude";
            // 
            // Coh_Latitude
            // 
            this.Coh_Latitude.Text = "Latitude";
            // 
            // Coh_Satellites
            // 
            this.Coh_Satellites.Text = "Satellites";
            // 
            // Coh_Voltage
            // 
            this.Coh_Voltage.Text = "Voltage";
            // 
            // le_FirstLogTime
            // 
            this.le_FirstLogTime.Font = new System.Drawing.Font("新細明體", 12F);
            this.le_FirstLogTime.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.le_FirstLogTime.Location = new System.Drawing.Point(576, 12);
            this.le_FirstLogTime.Name = "le_FirstLogTime";
            this.le_FirstLogTime.Size = new System.Drawing.Size(249, 26);
            this.le_FirstLogTime.TabIndex = 22;
            this.le_FirstLogTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // comb_device
            // 
            this.comb_device.FormattingEnabled = true;
            this.comb_device.Location = new System.Drawing.Point(12, 12);
            this.comb_device.Name = "comb_device";
            this.comb_device.Size = new System.Drawing.Size(78, 20);
            this.comb_device.TabIndex = 21;
            // 
            // bu_open
            // 
            this.bu_open.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.bu_open.Location = new System.Drawing.Point(105, 9);
            this.bu_open.Name = "bu_open";
            this.bu_open.Size = new System.Drawing.Size(75, 23);
            this.bu_open.TabIndex = 20;
            this.bu_open.Text = "開啟";
            this.bu_open.UseVisualStyleBackColor = true;
            this.bu_open.Click += new System.EventHandler(this.bu_open_Click);
            // 
            // saveFileDialog1
            // 
            this.saveFileDialog1.Filter = "Bin檔案|*.bin";
            // 
            // Fo_GetLog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(843, 551);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.le_FirstLogTime);
            this.Controls.Add(this.comb_device);
            this.Controls.Add(this.bu_open);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Fo_GetLog";
            this.Text = "GetLog";
            this.Load += new System.EventHandler(this.Fo_GetLog_Load);
            this.groupBox1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label la_state;
        private System.Windows.Forms.Label la_Count;
        private System.Windows.Forms.Button bu_getLog;
        private System.Windows.Forms.Button bu_Export;
        internal System.Windows.Forms.ListView li_PosList;
        private System.Windows.Forms.ColumnHeader Coh_NO;
        private System.Windows.Forms.ColumnHeader Coh_ModemID;
        private System.Windows.Forms.ColumnHeader Coh_Speed;
        private System.Windows.Forms.ColumnHeader Coh_Odometer;
        private System.Windows.Forms.ColumnHeader Coh_RTCTime;
        private System.Windows.Forms.Label le_FirstLogTime;
        private System.Windows.Forms.ComboBox comb_device;
        private System.Windows.Forms.Button bu_open;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
        private System.Windows.Forms.MonthCalendar monthCalendar1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ColumnHeader Coh_ReportID;
        private System.Windows.Forms.ColumnHeader Coh_Longitude;
        private System.Windows.Forms.ColumnHeader Coh_Latitude;
        private System.Windows.Forms.ColumnHeader Coh_Satellites;
        private System.Windows.Forms.ColumnHeader Coh_Voltage;
    }
}
