namespace Alnedex4Cobra.Wnd
{
    partial class DlgMailings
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
            this.lvJobs = new System.Windows.Forms.ListView();
            this.JobID = new System.Windows.Forms.ColumnHeader();
            this.Subject = new System.Windows.Forms.ColumnHeader();
            this.RecipientCount = new System.Windows.Forms.ColumnHeader();
            this.Status = new System.Windows.Forms.ColumnHeader();
            this.SubmitDate = new System.Windows.Forms.ColumnHeader();
            this.bViewDeliveryReport = new System.Windows.Forms.Button();
            this.BLog = new System.Windows.Forms.Button();
            this.BStopMailing = new System.Windows.Forms.Button();
            this.BSync = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.BResumeMailing = new System.Windows.Forms.Button();
            this.BRecherche = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lvJobs
            // 
            this.lvJobs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.JobID,
            this.Subject,
            this.RecipientCount,
            this.Status,
            this.SubmitDate});
            this.lvJobs.FullRowSelect = true;
            this.lvJobs.GridLines = true;
            this.lvJobs.Location = new System.Drawing.Point(12, 36);
            this.lvJobs.Name = "lvJobs";
            this.lvJobs.Size = new System.Drawing.Size(609, 269);
            this.lvJobs.TabIndex = 0;
            this.lvJobs.UseCompatibleStateImageBehavior = false;
            this.lvJobs.View = System.Windows.Forms.View.Details;
            this.lvJobs.SelectedIndexChanged += new System.EventHandler(this.lvJobs_SelectedIndexChanged);
            // 
            // JobID
            // 
            this.JobID.Text = "Job ID";
            this.JobID.Width = 120;
            // 
            // Subject
            // 
            this.Subject.Text = "Betreff";
            this.Subject.Width = 168;
            // 
            // RecipientCount
            // 
            this.RecipientCount.Text = "Empfänger";
            this.RecipientCount.Width = 100;
            // 
            // Status
            // 
            this.Status.Text = "Status";
            this.Status.Width = 100;
            // 
            // SubmitDate
            // 
            this.SubmitDate.Text = "Datum";
            this.SubmitDate.Width = 100;
            // 
            // bViewDeliveryReport
            // 
            this.bViewDeliveryReport.Enabled = false;
            this.bViewDeliveryReport.Location = new System.Drawing.Point(12, 311);
            this.bViewDeliveryReport.Name = "bViewDeliveryReport";
            this.bViewDeliveryReport.Size = new System.Drawing.Size(107, 33);
            this.bViewDeliveryReport.TabIndex = 1;
            this.bViewDeliveryReport.Text = "Bericht...";
            this.bViewDeliveryReport.UseVisualStyleBackColor = true;
            this.bViewDeliveryReport.Click += new System.EventHandler(this.bViewDeliveryReport_Click);
            // 
            // BLog
            // 
            this.BLog.Enabled = false;
            this.BLog.Location = new System.Drawing.Point(127, 311);
            this.BLog.Name = "BLog";
            this.BLog.Size = new System.Drawing.Size(107, 33);
            this.BLog.TabIndex = 2;
            this.BLog.Text = "Versandprotokoll...";
            this.BLog.UseVisualStyleBackColor = true;
            this.BLog.Click += new System.EventHandler(this.BLog_Click);
            // 
            // BStopMailing
            // 
            this.BStopMailing.Enabled = false;
            this.BStopMailing.Location = new System.Drawing.Point(240, 311);
            this.BStopMailing.Name = "BStopMailing";
            this.BStopMailing.Size = new System.Drawing.Size(107, 33);
            this.BStopMailing.TabIndex = 3;
            this.BStopMailing.Text = "Stornieren";
            this.BStopMailing.UseVisualStyleBackColor = true;
            this.BStopMailing.Visible = false;
            this.BStopMailing.Click += new System.EventHandler(this.BStopMailing_Click);
            // 
            // BSync
            // 
            this.BSync.Enabled = false;
            this.BSync.Location = new System.Drawing.Point(399, 311);
            this.BSync.Name = "BSync";
            this.BSync.Size = new System.Drawing.Size(107, 33);
            this.BSync.TabIndex = 4;
            this.BSync.Text = "Ergebnisimport...";
            this.BSync.UseVisualStyleBackColor = true;
            this.BSync.Click += new System.EventHandler(this.BSync_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 17);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(239, 13);
            this.label1.TabIndex = 5;
            this.label1.Text = "Folgende Newsletter wurden kürzlich versendet:";
            // 
            // BResumeMailing
            // 
            this.BResumeMailing.Enabled = false;
            this.BResumeMailing.Location = new System.Drawing.Point(240, 311);
            this.BResumeMailing.Name = "BResumeMailing";
            this.BResumeMailing.Size = new System.Drawing.Size(107, 33);
            this.BResumeMailing.TabIndex = 6;
            this.BResumeMailing.Text = "Fortsetzen";
            this.BResumeMailing.UseVisualStyleBackColor = true;
            this.BResumeMailing.Visible = false;
            this.BResumeMailing.Click += new System.EventHandler(this.BResumeMailing_Click);
            // 
            // BRecherche
            // 
            this.BRecherche.Enabled = false;
            this.BRecherche.Location = new System.Drawing.Point(512, 311);
            this.BRecherche.Name = "BRecherche";
            this.BRecherche.Size = new System.Drawing.Size(107, 33);
            this.BRecherche.TabIndex = 7;
            this.BRecherche.Text = "Recherche...";
            this.BRecherche.UseVisualStyleBackColor = true;
            this.BRecherche.Click += new System.EventHandler(this.BRecherche_Click);
            // 
            // DlgMailings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(633, 354);
            this.Controls.Add(this.BRecherche);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.BSync);
            this.Controls.Add(this.BLog);
            this.Controls.Add(this.bViewDeliveryReport);
            this.Controls.Add(this.lvJobs);
            this.Controls.Add(this.BResumeMailing);
            this.Controls.Add(this.BStopMailing);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DlgMailings";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Versendete Newsletter";
            this.Load += new System.EventHandler(this.DlgMailings_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ListView lvJobs;
        private System.Windows.Forms.Button bViewDeliveryReport;
        private System.Windows.Forms.Button BLog;
        private System.Windows.Forms.Button BStopMailing;
        private System.Windows.Forms.Button BSync;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ColumnHeader JobID;
        private System.Windows.Forms.ColumnHeader RecipientCount;
        private System.Windows.Forms.ColumnHeader Status;
        private System.Windows.Forms.ColumnHeader SubmitDate;
        private System.Windows.Forms.Button BResumeMailing;
        private System.Windows.Forms.Button BRecherche;
        private System.Windows.Forms.ColumnHeader Subject;
    }
}
