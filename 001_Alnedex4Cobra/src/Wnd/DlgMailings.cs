/*
 * Lists recent newsletter mailing jobs fetched from the 'News & Mail Service' server and offers
 * actions for a selected job. On load, LoadMailingsList connects through AlnedexHelper, fetches
 * the jobs, and fills lvJobs with the job ID as item text and German status labels in column 3.
 * The selection handler reads that German label back to show or enable the action buttons. Each
 * action handler takes the job ID from the selected row and either opens a report or log through
 * AlnedexBrowser, resumes or cancels the job on a freshly created client, or opens the import or
 * research dialog. No connection is kept between calls.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;

using LorlaTra;

using DevExpress.XtraEditors;

using Cobra.Common;

using Alnedex4Cobra.Classes;

namespace Alnedex4Cobra.Wnd
{
    /// <summary>
    /// Zeigt die kürzlich versendeten Newsletter an
    /// </summary>
    public partial class DlgMailings : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Only builds the controls; no jobs are fetched until the Load event fires.
        /// </summary>
        public DlgMailings()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Runs when the form is first shown; LoadMailingsList may close the form from here if the
        /// connection or the job request fails.
        /// </summary>
        private void DlgMailings_Load(object sender, EventArgs e)
        {
            //
            // Versandaufträge laden
            //            
            LoadMailingsList();
        }

        /// <summary>
        /// Versandaufträge laden
        /// </summary>
        private void LoadMailingsList()
        {
            //
            // Liste löschen
            //
            lvJobs.Items.Clear();

            //
            // Verbindung zum Alnedex-Server aufbauen
            //                        
            AlnedexHelper E = new AlnedexHelper();
            AlnedexClient Alnedex = E.GetAlnedexClient();
            // AlnedexHelper signals failure as a null client. An empty LastError means no reason was
            // given, so a generic message is shown instead; "cancel" shows nothing.
            if (Alnedex == null)
            {
                //
                // Verbindungsfehler anzeigen
                //
                if (E.LastError == "")
                    XtraMessageBox.Show("Keine Verbindung zum 'News & Mail Service' Server möglich. Bitte probieren Sie es später noch einmal oder kontaktieren Sie den Support.");
                else if (E.LastError != "cancel" )
                    XtraMessageBox.Show(E.LastError);
                //
                // fertig hier
                //
                Close();
                // Close does not end this method, so without the return the code below would call
                // RetrieveJobs on a null client.
                return;
            }

            try
            {
                // Passes 50 to the service; the rows appear in the order the returned list has.
                List<JobInformation> Jobs = Alnedex.RetrieveJobs(50);
                // A null list means the request failed: the service's error details are shown and
                // the form is closed instead of being left with an empty list.
                if (Jobs == null)
                {
                    XtraMessageBox.Show(Alnedex.GetErrorDetails());
                    DialogResult = DialogResult.None;
                    Close();
                    return;
                }
         
                foreach( JobInformation J in Jobs )
                {
                    // The job ID becomes the item's Text. Every action handler reads the ID back
                    // from LVItem.Text, so it must stay in the first column.
                    ListViewItem LVItem = new ListViewItem(J.JobID);

                    //
                    // Status auflösen
                    //
                    string scStatus = J.Status;
                    // Known English statuses are replaced by German labels, and any other value is
                    // shown unchanged. For example, "Waiting" becomes "Wartestatus".
                    // lvJobs_SelectedIndexChanged switches on these German texts, so a label
                    // changed here must also be changed there.
                    switch (scStatus)
                    { 
                        case "Finished": scStatus = "Versendet"; break;
                        case "Delivering": scStatus = "Im Versand"; break;
                        case "Waiting": scStatus = "Wartestatus"; break;
                        case "Paused": scStatus = "Pausiert"; break;      
                        case "Scheduled": scStatus = "Eingetragen"; break;
                        case "Canceled": scStatus = "Abgebrochen";break;
                        case "Ready to go": scStatus = "Terminiert"; break;
                    }

                    // A null Subject would throw here and jump to the catch, leaving only the rows
                    // added so far.
                    LVItem.SubItems.Add(J.Subject.Trim());
                    // The recipient count becomes SubItems[2]; BSync_Click converts that text with
                    // Convert.ToInt32, so it must hold a whole number.
                    LVItem.SubItems.Add(J.RecipientCount);
                    // The translated status is SubItems[3], the index the selection handler reads.
                    LVItem.SubItems.Add(scStatus);

                    LVItem.SubItems.Add(J.SubmitDate);
                    
                    lvJobs.Items.Add(LVItem);
                }

            }
            catch (Exception E2)
            {
                // Any exception during retrieval or filling is reported, but the form stays open
                // with whatever rows were already added.
                XtraMessageBox.Show("Fehler in Modul LoadMailingsList: " + E2.ToString());
            }
        }

        private void bViewDeliveryReport_Click(object sender, EventArgs e)
        {
            try
            {
                // Acts only when exactly one row is selected; with none or several selected, the
                // click does nothing.
                if (lvJobs.SelectedItems.Count == 1)
                {
                    ListViewItem LVItem = lvJobs.SelectedItems[0];
                    string sShortGuid = LVItem.Text;
                    AlnedexBrowser B = new AlnedexBrowser();
                    // Opens the delivery report for the job ID taken from the selected row's text.
                    B.ShowReportForJob(sShortGuid);
               }
            }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler beim Anzeigen des Versandberichts: " + E.ToString());
            }
        }

        private void BLog_Click(object sender, EventArgs e)
        {
            // Follows the same single-selection rule as the report button; this handler has no
            // try/catch, so an exception from AlnedexBrowser is not caught here.
            if (lvJobs.SelectedItems.Count == 1)
            {
                ListViewItem LVItem = lvJobs.SelectedItems[0];
                string sShortGuid = LVItem.Text;

                AlnedexBrowser B = new AlnedexBrowser();
                B.ShowLogForJob(sShortGuid);
            }
        }

        /// <summary>
        /// Buttons are only updated when exactly one row is selected; clearing the selection leaves
        /// them in their last state.
        /// </summary>
        private void lvJobs_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (lvJobs.SelectedItems.Count == 1)
                {
                    ListViewItem LVItem = lvJobs.SelectedItems[0];

                    string ID = LVItem.Text;
                    // Reads the German label written by LoadMailingsList, not the server's
                    // original status text.
                    string status = LVItem.SubItems[3].Text;

                    // Disabled first so that only the "Versendet" case turns the import button
                    // back on.
                    BSync.Enabled = false;
                    
                    //
                    // Buttons setzen
                    //
                    switch (status)
                    {
                        // Finished jobs can have results imported and researched but can no longer
                        // be stopped or resumed.
                        case "Versendet":
                            BStopMailing.Visible = false;
                            BResumeMailing.Visible = false;
                            BSync.Enabled = true;
                            BRecherche.Enabled = true;
                            break;

                        // A running job can be cancelled and researched.
                        case "Im Versand":
                            BStopMailing.Visible = true;
                            BStopMailing.Enabled = true;
                            BResumeMailing.Visible = false;
                            BRecherche.Enabled = true;
                            break;

                        // BStopMailing and BResumeMailing share the same position on the form, so
                        // each case shows at most one of them. A paused job gets the resume
                        // button.
                        case "Pausiert":
                            BStopMailing.Visible = false;
                            BResumeMailing.Visible = true;
                            BResumeMailing.Enabled = true;
                            BRecherche.Enabled = true;
                            break;

                        // "Terminiert" is the label for "Ready to go": the job can be cancelled
                        // but not yet researched.
                        case "Terminiert":
                            BStopMailing.Visible = true;
                            BStopMailing.Enabled = true;
                            BResumeMailing.Visible = false;
                            BRecherche.Enabled = false;
                            break;

                        // Covers "Wartestatus", "Eingetragen", "Abgebrochen" and any untranslated
                        // status, which get neither stop, resume nor research.
                        default:
                            BStopMailing.Visible = false;
                            BResumeMailing.Visible = false;
                            BRecherche.Enabled = false;
                            break;
                    }

                    // The report and log buttons are enabled for any single selected job, whatever
                    // its status.
                    bViewDeliveryReport.Enabled = true;
                    BLog.Enabled = true;
                }
            }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler in Modul lvJobs_SelectedIndexChanged: " + E.ToString());
            }
        }

        //
        // Versandauftrag fortsetzen
        //
        private void BResumeMailing_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvJobs.SelectedItems.Count == 1)
                {
                    ListViewItem LVItem = lvJobs.SelectedItems[0];

                    string ID = LVItem.Text;
                    //
                    // Verbindung aufbauen
                    //
                    AlnedexHelper E = new AlnedexHelper();
                    // Opens a new connection for this click and handles a null client the same way
                    // as LoadMailingsList, but without closing the form.
                    AlnedexClient Alnedex = E.GetAlnedexClient();
                    if (Alnedex == null)
                    {
                        //
                        // Verbindungsfehler anzeigen
                        //
                        if (E.LastError == "")
                            XtraMessageBox.Show("Keine Verbindung zum 'News & Mail Service' Server möglich. Bitte probieren Sie es später noch einmal oder kontaktieren Sie den Support.");
                        else if (E.LastError != "cancel")
                            XtraMessageBox.Show(E.LastError);
                        //
                        // fertig hier
                        //
                        return;
                    }
                    // The result of ResumeMailing is not checked, and this handler does not reload
                    // the list.
                    Alnedex.ResumeMailing(ID);
                }
             }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler in Modul BResumeMailing_Click: " + E.ToString());
            }
        }

        //
        // Versandauftrag anhalten
        //
        private void BStopMailing_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvJobs.SelectedItems.Count == 1)
                {
                    ListViewItem LVItem = lvJobs.SelectedItems[0];

                    string ID = LVItem.Text;

                    //
                    // Nachfragen
                    //
                    DialogResult DR = XtraMessageBox.Show("Möchten Sie den Auftrag '" + ID + "' wirklich stornieren?" + "\n\n" + "Achtung: Ein abgebrochenes Mailing kann nicht neu gestarted werden.", "News & Mail Service", MessageBoxButtons.YesNo);
                    // The Yes/No box returns only Yes or No, so every answer other than No goes on
                    // to cancel the job.
                    if (DR == DialogResult.No) return;
                    //
                    // Verbindung aufbauen
                    //
                    AlnedexHelper E = new AlnedexHelper();
                    AlnedexClient Alnedex = E.GetAlnedexClient();
                    if (Alnedex == null)
                    {
                        //
                        // Verbindungsfehler anzeigen
                        //
                        if (E.LastError == "")
                            XtraMessageBox.Show("Keine Verbindung zum 'News & Mail Service' Server möglich. Bitte probieren Sie es später noch einmal oder kontaktieren Sie den Support.");
                        else if (E.LastError != "cancel")
                            XtraMessageBox.Show(E.LastError);
                        //
                        // fertig hier
                        //
                        return;
                    }
                    //
                    // Mailing Job stoppen
                    //
                    bool bRes = Alnedex.CancelMailing(ID);
                    // After a successful cancel, the list is reloaded so the row shows the
                    // server's new status; after a failure, the list is left as it was.
                    if (bRes == true)
                    {
                        XtraMessageBox.Show("Der Auftrag mit der Nummer'" + ID + "' wurde erfolgreich storniert.");
                        LoadMailingsList();
                    }
                    else
                    {
                        XtraMessageBox.Show("Bei der Stornierung des Auftrags mit der Nummer'" + ID + "' trat ein Fehler auf!");
                    }
                }
            }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler in Modul BStopMailing_Click: " + E.ToString());
            }
        }

        //
        // Ergebnisse importieren
        //
        private void BSync_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvJobs.SelectedItems.Count == 1)
                {
                    ListViewItem LVItem = lvJobs.SelectedItems[0];

                    string shortguid = LVItem.Text;
                    // Reads the recipient count column; for example "1200" becomes 1200, while
                    // non-numeric text makes Convert.ToInt32 throw, which the catch below reports.
                    string strEmpfaenger = LVItem.SubItems[2].Text; 

                    DlgErgebnisImport E = new DlgErgebnisImport(shortguid, Convert.ToInt32(strEmpfaenger));
                    // Shown modally with the main window as owner, then disposed explicitly,
                    // because a form shown with ShowDialog is not disposed when it closes.
                    E.ShowDialog(CobraMain.MainWindow);
                    E.Dispose();
                }
            }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler in Modul BSync_Click: " + E.ToString());
            }
        }

        //
        // Recherche der Ergebnisse
        //
        private void BRecherche_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvJobs.SelectedItems.Count == 1)
                {
                    ListViewItem LVItem = lvJobs.SelectedItems[0];

                    string shortguid = LVItem.Text;
                    DlgErgebnisRecherche D = new DlgErgebnisRecherche(shortguid);
                    // The research dialog is shown without an owner; if it returns OK, this dialog
                    // closes as well.
                    DialogResult R = D.ShowDialog();
                    D.Dispose();
                    if (R == DialogResult.OK)
                        Close();
                }
            }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler in Modul  BRecherche_Click: " + E.ToString());
            }
        }
    }
}
