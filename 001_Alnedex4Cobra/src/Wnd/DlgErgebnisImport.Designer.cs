namespace Alnedex4Cobra.Wnd
{
    partial class DlgErgebnisImport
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
            this.label1 = new System.Windows.Forms.Label();
            this.EStichwort = new System.Windows.Forms.TextBox();
            this.BStichwort = new System.Windows.Forms.Button();
            this.CBKeyword = new System.Windows.Forms.CheckBox();
            this.CBContact = new System.Windows.Forms.CheckBox();
            this.CBUnsubscribe = new System.Windows.Forms.CheckBox();
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.BImport = new System.Windows.Forms.Button();
            this.BCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.label1.Location = new System.Drawing.Point(12, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(102, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Stichworteintrag";
            // 
            // EStichwort
            // 
            this.EStichwort.Location = new System.Drawing.Point(12, 35);
            this.EStichwort.Name = "EStichwort";
            this.EStichwort.ReadOnly = true;
            this.EStichwort.Size = new System.Drawing.Size(300, 20);
            this.EStichwort.TabIndex = 1;
            this.EStichwort.Text = "Newsletter <JobID>: <Versandstatus beschreibung>";
            // 
            // BStichwort
            // 
            this.BStichwort.Location = new System.Drawing.Point(318, 33);
            this.BStichwort.Name = "BStichwort";
            this.BStichwort.Size = new System.Drawing.Size(90, 24);
            this.BStichwort.TabIndex = 2;
            this.BStichwort.Text = "Bearbeiten...";
            this.BStichwort.UseVisualStyleBackColor = true;
            this.BStichwort.Click += new System.EventHandler(this.BStichwort_Click);
            // 
            // CBKeyword
            // 
            this.CBKeyword.AutoSize = true;
            this.CBKeyword.Checked = true;
            this.CBKeyword.Location = new System.Drawing.Point(12, 70);
            this.CBKeyword.Name = "CBKeyword";
            this.CBKeyword.Size = new System.Drawing.Size(150, 17);
            this.CBKeyword.TabIndex = 3;
            this.CBKeyword.Text = "Als Stichwort setzen";
            this.CBKeyword.UseVisualStyleBackColor = true;
            // 
            // CBContact
            // 
            this.CBContact.AutoSize = true;
            this.CBContact.Checked = true;
            this.CBContact.Location = new System.Drawing.Point(12, 93);
            this.CBContact.Name = "CBContact";
            this.CBContact.Size = new System.Drawing.Size(150, 17);
            this.CBContact.TabIndex = 4;
            this.CBContact.Text = "Als Kontakt eintragen";
            this.CBContact.UseVisualStyleBackColor = true;
            // 
            // CBUnsubscribe
            // 
            this.CBUnsubscribe.AutoSize = true;
            this.CBUnsubscribe.Checked = true;
            this.CBUnsubscribe.Location = new System.Drawing.Point(12, 116);
            this.CBUnsubscribe.Name = "CBUnsubscribe";
            this.CBUnsubscribe.Size = new System.Drawing.Size(250, 17);
            this.CBUnsubscribe.TabIndex = 5;
            this.CBUnsubscribe.Text = "Abmeldungen vom Newsletter übernehmen";
            this.CBUnsubscribe.UseVisualStyleBackColor = true;
            // 
            // progressBar
            // 
            this.progressBar.Location = new System.Drawing.Point(12, 145);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(396, 18);
            this.progressBar.Step = 1;
            this.progressBar.TabIndex = 6;
            // 
            // BImport
            // 
            this.BImport.Location = new System.Drawing.Point(206, 175);
            this.BImport.Name = "BImport";
            this.BImport.Size = new System.Drawing.Size(98, 30);
            this.BImport.TabIndex = 7;
            this.BImport.Text = "Importieren";
            this.BImport.UseVisualStyleBackColor = true;
            this.BImport.Click += new System.EventHandler(this.BImport_Click);
            // 
            // BCancel
            // 
            this.BCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.BCancel.Location = new System.Drawing.Point(310, 175);
            this.BCancel.Name = "BCancel";
            this.BCancel.Size = new System.Drawing.Size(98, 30);
            this.BCancel.TabIndex = 8;
            this.BCancel.Text = "Abbrechen";
            this.BCancel.UseVisualStyleBackColor = true;
            // 
            // DlgErgebnisImport
            // 
            this.AcceptButton = this.BImport;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.BCancel;
            this.ClientSize = new System.Drawing.Size(420, 217);
            this.Controls.Add(this.BCancel);
            this.Controls.Add(this.BImport);
            this.Controls.Add(this.progressBar);
            this.Controls.Add(this.CBUnsubscribe);
            this.Controls.Add(this.CBContact);
            this.Controls.Add(this.CBKeyword);
            this.Controls.Add(this.BStichwort);
            this.Controls.Add(this.EStichwort);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DlgErgebnisImport";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Ergebnisimport";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox EStichwort;
        private System.Windows.Forms.Button BStichwort;
        private System.Windows.Forms.CheckBox CBKeyword;
        private System.Windows.Forms.CheckBox CBContact;
        private System.Windows.Forms.CheckBox CBUnsubscribe;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Button BImport;
        private System.Windows.Forms.Button BCancel;
    }
}
