namespace Alnedex4Cobra.Wnd
{
    partial class DlgErgebnisRecherche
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
            this.RBDelivered = new System.Windows.Forms.RadioButton();
            this.RBNotDelivered = new System.Windows.Forms.RadioButton();
            this.RBOpened = new System.Windows.Forms.RadioButton();
            this.RBClicked = new System.Windows.Forms.RadioButton();
            this.RBUnsubscribed = new System.Windows.Forms.RadioButton();
            this.BOk = new System.Windows.Forms.Button();
            this.BCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.label1.Location = new System.Drawing.Point(12, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(220, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Adressen mit folgendem Ergebnis suchen:";
            // 
            // RBDelivered
            // 
            this.RBDelivered.AutoSize = true;
            this.RBDelivered.Checked = true;
            this.RBDelivered.Location = new System.Drawing.Point(24, 40);
            this.RBDelivered.Name = "RBDelivered";
            this.RBDelivered.Size = new System.Drawing.Size(80, 17);
            this.RBDelivered.TabIndex = 1;
            this.RBDelivered.TabStop = true;
            this.RBDelivered.Text = "Zugestellt";
            this.RBDelivered.UseVisualStyleBackColor = true;
            // 
            // RBNotDelivered
            // 
            this.RBNotDelivered.AutoSize = true;
            this.RBNotDelivered.Location = new System.Drawing.Point(24, 63);
            this.RBNotDelivered.Name = "RBNotDelivered";
            this.RBNotDelivered.Size = new System.Drawing.Size(100, 17);
            this.RBNotDelivered.TabIndex = 2;
            this.RBNotDelivered.Text = "Nicht zugestellt";
            this.RBNotDelivered.UseVisualStyleBackColor = true;
            // 
            // RBOpened
            // 
            this.RBOpened.AutoSize = true;
            this.RBOpened.Location = new System.Drawing.Point(24, 86);
            this.RBOpened.Name = "RBOpened";
            this.RBOpened.Size = new System.Drawing.Size(80, 17);
            this.RBOpened.TabIndex = 3;
            this.RBOpened.Text = "Geöffnet";
            this.RBOpened.UseVisualStyleBackColor = true;
            // 
            // RBClicked
            // 
            this.RBClicked.AutoSize = true;
            this.RBClicked.Location = new System.Drawing.Point(24, 109);
            this.RBClicked.Name = "RBClicked";
            this.RBClicked.Size = new System.Drawing.Size(80, 17);
            this.RBClicked.TabIndex = 4;
            this.RBClicked.Text = "Link geklickt";
            this.RBClicked.UseVisualStyleBackColor = true;
            // 
            // RBUnsubscribed
            // 
            this.RBUnsubscribed.AutoSize = true;
            this.RBUnsubscribed.Location = new System.Drawing.Point(24, 132);
            this.RBUnsubscribed.Name = "RBUnsubscribed";
            this.RBUnsubscribed.Size = new System.Drawing.Size(80, 17);
            this.RBUnsubscribed.TabIndex = 5;
            this.RBUnsubscribed.Text = "Abgemeldet";
            this.RBUnsubscribed.UseVisualStyleBackColor = true;
            // 
            // BOk
            // 
            this.BOk.Location = new System.Drawing.Point(111, 165);
            this.BOk.Name = "BOk";
            this.BOk.Size = new System.Drawing.Size(92, 30);
            this.BOk.TabIndex = 6;
            this.BOk.Text = "Ok";
            this.BOk.UseVisualStyleBackColor = true;
            this.BOk.Click += new System.EventHandler(this.BOk_Click);
            // 
            // BCancel
            // 
            this.BCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.BCancel.Location = new System.Drawing.Point(209, 165);
            this.BCancel.Name = "BCancel";
            this.BCancel.Size = new System.Drawing.Size(90, 30);
            this.BCancel.TabIndex = 7;
            this.BCancel.Text = "Abbrechen";
            this.BCancel.UseVisualStyleBackColor = true;
            // 
            // DlgErgebnisRecherche
            // 
            this.AcceptButton = this.BOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.BCancel;
            this.ClientSize = new System.Drawing.Size(311, 207);
            this.Controls.Add(this.BCancel);
            this.Controls.Add(this.BOk);
            this.Controls.Add(this.RBUnsubscribed);
            this.Controls.Add(this.RBClicked);
            this.Controls.Add(this.RBOpened);
            this.Controls.Add(this.RBNotDelivered);
            this.Controls.Add(this.RBDelivered);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DlgErgebnisRecherche";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Recherche der Ergebnisse";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.RadioButton RBDelivered;
        private System.Windows.Forms.RadioButton RBNotDelivered;
        private System.Windows.Forms.RadioButton RBOpened;
        private System.Windows.Forms.RadioButton RBClicked;
        private System.Windows.Forms.RadioButton RBUnsubscribed;
        private System.Windows.Forms.Button BOk;
        private System.Windows.Forms.Button BCancel;
    }
}
