namespace RaldaDex
{
    partial class fo_TextTransfer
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
            this.la_File = new System.Windows.Forms.Label();
            this.te_FilePath = new System.Windows.Forms.TextBox();
            this.bu_GetFile = new System.Windows.Forms.Button();
            this.bu_Export = new System.Windows.Forms.Button();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.SuspendLayout();
            // 
            // la_File
            // 
            this.la_File.AutoSize = true;
            this.la_File.Location = new System.Drawing.Point(10, 31);
            this.la_File.Name = "la_File";
            this.la_File.Size = new System.Drawing.Size(53, 12);
            this.la_File.TabIndex = 0;
            this.la_File.Text = "來源檔案";
            // 
            // te_FilePath
            // 
            this.te_FilePath.Location = new System.Drawing.Point(69, 28);
            this.te_FilePath.Name = "te_FilePath";
            this.te_FilePath.Size = new System.Drawing.Size(334, 22);
            this.te_FilePath.TabIndex = 1;
            // 
            // bu_GetFile
            // 
            this.bu_GetFile.Location = new System.Drawing.Point(409, 27);
            this.bu_GetFile.Name = "bu_GetFile";
            this.bu_GetFile.Size = new System.Drawing.Size(30, 23);
            this.bu_GetFile.TabIndex = 2;
            this.bu_GetFile.Text = "...";
            this.bu_GetFile.UseVisualStyleBackColor = true;
            this.bu_GetFile.Click += new System.EventHandler(this.bu_GetFile_Click);
            // 
            // bu_Export
            // 
            this.bu_Export.Location = new System.Drawing.Point(364, 67);
            this.bu_Export.Name = "bu_Export";
            this.bu_Export.Size = new System.Drawing.Size(75, 23);
            this.bu_Export.TabIndex = 3;
            this.bu_Export.Text = "匯出";
            this.bu_Export.UseVisualStyleBackColor = true;
            this.bu_Export.Click += new System.EventHandler(this.bu_Export_Click);
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.Filter = "文字檔|*.txt";
            this.openFileDialog1.Multiselect = true;
            // 
            // fo_TextTransfer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(446, 102);
            this.Controls.Add(this.bu_Export);
            this.Controls.Add(this.bu_GetFile);
            this.Controls.Add(this.te_FilePath);
            this.Controls.Add(this.la_File);
            this.Name = "fo_TextTransfer";
            this.Text = "文字轉檔";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label la_File;
        private System.Windows.Forms.TextBox te_FilePath;
        private System.Windows.Forms.Button bu_GetFile;
        private System.Windows.Forms.Button bu_Export;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
    }
}
