/*
 * Main is an MDI container that hosts the log, report and text-file child windows, which are
 * created with the form and shown from the menu. The constructor sets each child's MdiParent and
 * then passes the path of the INI file to TInitSetting.GetINI. The text-file child is rebuilt once
 * it has been disposed; the other two are reused.
 */
using System;
using System.Windows.Forms;
namespace RaldaDex
{
	public partial class Main : System.Windows.Forms.Form
	{
		#region declare	
	  private System.Windows.Forms.MenuStrip menuStrip1;
		private System.Windows.Forms.ToolStripMenuItem MenuItem_Operation;
		private System.Windows.Forms.ToolStripMenuItem StripMenuItem_DeviceLog;
		private System.Windows.Forms.ToolStripMenuItem MenuItem_Report;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem MenuItem_Close;
		private System.Windows.Forms.ToolStripMenuItem MenuItem_About;
		#endregion
		#region Form.
		private Fo_GetLog	FGetLog = new Fo_GetLog();
		private Fo_Report	FReport	= new Fo_Report();
		#endregion
		
		#region Constructor.
		public Main()
		{
			InitializeComponent();		// Inits UI
			
			// Assign menu
			FGetLog.MdiParent	= this;
			FReport.MdiParent	= this;
			// A child must have MdiParent set before Show, or it opens as a separate top-level
			// window.
			FTextTransfer.MdiParent	= this;
			
			// Read Setting.
			string Path = Application.StartupPath+"\\RaldaDex.INI";
			TInitSetting.GetINI(Path);
		}
		#endregion

		#region Events
		void StripMenuItem_DeviceLog_Click(object sender, EventArgs e)
		{
			try{
				FGetLog.Show();
			}catch{}
		}
		void MenuItem_Report_Click(object sender, EventArgs e)
		{
			try{
				FReport.Show();
			}catch{}
		}
		void MenuItem_TextFile_Click(object sender, EventArgs e)
		{
			// This child is disposed when its window is closed, so the next click makes a new one.
			if(FTextTransfer.IsDisposed)
				FTextTransfer = new fo_TextTransfer() { MdiParent = this };
			try{
				FTextTransfer.Show();
			}catch{}
		}
		void MenuItem_Close_Click(object sender, EventArgs e)
		{
			// Closing the main form afterwards ends the Application.Run loop in Program.Main.
			FGetLog.Close();
			FReport.Close();
			
			Close();
		}
		void MenuItem_About_Click(object sender, EventArgs e)
		{
			MessageBox.Show("MITATO Tool Made by Cydatro (Version "+Program.Version+")","關於");
		}
		#endregion
		
		#region Load
		void Main_Load(object sender, EventArgs e)
		{
			// This replaces the designer title once the form loads, giving for example "MITATO
			// GetLog 1.0.9".
			this.Text = "MITATO GetLog " + Program.Version;
		}
		#endregion
	}
}
