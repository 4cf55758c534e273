namespace RaldaDex
{
	partial class Main
	{
		/// <summary>
		/// Designer variable used to keep track of non-visual components.
		/// </summary>
		System.ComponentModel.IContainer components = null;
		
		/// <summary>
		/// Disposes resources used by the form.
		/// </summary>
		/// <param name="disposing">true if managed resources should be
		/// disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
		/// </summary>
		void InitializeComponent()
		{
			this.menuStrip1 = new System.Windows.Forms.MenuStrip();
			this.MenuItem_Operation = new System.Windows.Forms.ToolStripMenuItem();
			this.StripMenuItem_DeviceLog = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuItem_Report = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
			this.MenuItem_Close = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuItem_About = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuItem_TextFile = new System.Windows.Forms.ToolStripMenuItem();
			this.menuStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// menuStrip1
			// 
			this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.MenuItem_Operation,
			this.MenuItem_About});
			this.menuStrip1.Location = new System.Drawing.Point(0, 0);
			this.menuStrip1.Name = "menuStrip1";
			this.menuStrip1.Size = new System.Drawing.Size(927, 24);
			this.menuStrip1.TabIndex = 0;
			this.menuStrip1.Text = "操作";
			// 
			// MenuItem_Operation
			// 
			this.MenuItem_Operation.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.StripMenuItem_DeviceLog,
			this.MenuItem_Report,
			this.MenuItem_TextFile,
			this.toolStripMenuItem1,
			this.MenuItem_Close});
			this.MenuItem_Operation.Name = "MenuItem_Operation";
			this.MenuItem_Operation.Size = new System.Drawing.Size(41, 20);
			this.MenuItem_Operation.Text = "操作";
			// 
			// StripMenuItem_DeviceLog
			// 
			this.StripMenuItem_DeviceLog.Name = "StripMenuItem_DeviceLog";
			this.StripMenuItem_DeviceLog.Size = new System.Drawing.Size(152, 22);
			this.StripMenuItem_DeviceLog.Text = "讀取行車記錄";
			this.StripMenuItem_DeviceLog.Click += new System.EventHandler(this.StripMenuItem_DeviceLog_Click);
			// 
			// MenuItem_Report
			// 
			this.MenuItem_Report.Name = "MenuItem_Report";
			this.MenuItem_Report.Size = new System.Drawing.Size(152, 22);
			this.MenuItem_Report.Text = "報表";
			this.MenuItem_Report.Click += new System.EventHandler(this.MenuItem_Report_Click);
			// 
			// toolStripMenuItem1
			// 
			this.toolStripMenuItem1.Name = "toolStripMenuItem1";
			this.toolStripMenuItem1.Size = new System.Drawing.Size(149, 6);
			// 
			// MenuItem_Close
			// 
			this.MenuItem_Close.Name = "MenuItem_Close";
			this.MenuItem_Close.Size = new System.Drawing.Size(152, 22);
			this.MenuItem_Close.Text = "離開";
			this.MenuItem_Close.Click += new System.EventHandler(this.MenuItem_Close_Click);
			// 
			// MenuItem_About
			// 
			this.MenuItem_About.Name = "MenuItem_About";
			this.MenuItem_About.Size = new System.Drawing.Size(41, 20);
			this.MenuItem_About.Text = "關於";
			this.MenuItem_About.Click += new System.EventHandler(this.MenuItem_About_Click);
			// 
			// MenuItem_TextFile
			// 
			this.MenuItem_TextFile.Name = "MenuItem_TextFile";
			this.MenuItem_TextFile.Size = new System.Drawing.Size(152, 22);
			this.MenuItem_TextFile.Text = "讀取文字檔";
			this.MenuItem_TextFile.Click += new System.EventHandler(this.MenuItem_TextFile_Click);
			// 
			// Main
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(927, 617);
			this.Controls.Add(this.menuStrip1);
			this.IsMdiContainer = true;
			this.MainMenuStrip = this.menuStrip1;
			this.Name = "Main";
			this.Text = "MITATO Tool";
			this.Load += new System.EventHandler(this.Main_Load);
			this.menuStrip1.ResumeLayout(false);
			this.menuStrip1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		private System.Windows.Forms.ToolStripMenuItem MenuItem_TextFile;
		private fo_TextTransfer	FTextTransfer	=new fo_TextTransfer();
	}
}
