namespace Alnedex4Cobra.Wnd
{
    partial class AlnedexBrowser
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ETReport = new System.Windows.Forms.TextBox();
            this.BClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // ETReport
            // 
            this.ETReport.Font = new System.Drawing.Font("Courier New", 8.25F);
            this.ETReport.Location = new System.Drawing.Point(12, 12);
            this.ETReport.Multiline = true;
            this.ETReport.Name = "ETReport";
            this.ETReport.ReadOnly = true;
            this.ETReport.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.ETReport.TabStop = false;
            this.ETReport.Size = new System.Drawing.Size(760, 300);
            this.ETReport.TabIndex = 0;
            this.ETReport.WordWrap = false;
            // 
            // BClose
            // 
            this.BClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.BClose.Location = new System.Drawing.Point(665, 320);
            this.BClose.Name = "BClose";
            this.BClose.Size = new System.Drawing.Size(107, 30);
            this.BClose.TabIndex = 1;
            this.BClose.Text = "Schließen";
            this.BClose.UseVisualStyleBackColor = true;
            // 
            // AlnedexBrowser
            // 
            this.AcceptButton = this.BClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.BClose;
            this.ClientSize = new System.Drawing.Size(784, 360);
            this.Controls.Add(this.BClose);
            this.Controls.Add(this.ETReport);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AlnedexBrowser";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Versandbericht";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox ETReport;
        private System.Windows.Forms.Button BClose;
    }
}
