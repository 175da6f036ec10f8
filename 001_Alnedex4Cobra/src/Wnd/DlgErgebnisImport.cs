/*
 * Imports the results of one send job into Cobra addresses. The user edits a keyword template and
 * chooses which actions to apply. BImport_Click then connects and calls ImportResults.
 * ImportResults fetches the job's delivery log and, optionally, its unsubscribe list, then walks
 * all Cobra addresses with a Receiver. For each address whose newsletter address appears there, it
 * writes the filled template as a keyword and/or contact, or unsubscribes it. The job ID fixed at
 * construction is used for every server query, and keyword errors are gathered and shown after the
 * run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using LorlaTra;

using DevExpress.XtraEditors;

using Alnedex4Cobra.Classes;

namespace Alnedex4Cobra.Wnd
{
    /// <summary>
    /// Importiert die Ergebnisse eines Versandauftrags in die Adressen von Cobra
    /// </summary>
    public partial class DlgErgebnisImport : DevExpress.XtraEditors.XtraForm
    {
        private readonly string mJobID;

        public DlgErgebnisImport(string jobID, int recipientCount)
        {
            InitializeComponent();

            mJobID = jobID;
            // Math.Max keeps the maximum at least 1, e.g. a recipient count of 0 gives 1.
            progressBar.Maximum = Math.Max(recipientCount, 1);
            Text = "Ergebnisimport " + jobID;
        }

        /// <summary>
        /// Stichworteintrag mit DlgSelectStichwort festlegen
        /// </summary>
        private void BStichwort_Click(object sender, EventArgs e)
        {
            // The current template is passed in as the starting value and is only replaced when
            // the dialog ends with OK.
            DlgSelectStichwort D = new DlgSelectStichwort(EStichwort.Text);
            if (D.ShowDialog(this) == DialogResult.OK)
                EStichwort.Text = D.Stichwort;
        }

        private void BImport_Click(object sender, EventArgs e)
        {
            try
            {
                AlnedexClient Alnedex = AlnedexHelper.Connect();
                if (Alnedex == null) return;

                Cursor = Cursors.WaitCursor;
                List<string> Errors = new List<string>();
                int iUpdated = ImportResults(Alnedex, EStichwort.Text, CBKeyword.Checked, CBContact.Checked, CBUnsubscribe.Checked, Errors);
                Cursor = Cursors.Default;
                // A negative count means the delivery log or the unsubscribe list could not be
                // fetched.
                if (iUpdated < 0)
                {
                    XtraMessageBox.Show("Die Ergebnisse konnten nicht abgerufen werden: " + Alnedex.GetErrorDetails());
                    return;
                }
                //
                // Fehler und Ergebnis anzeigen
                //
                if (Errors.Count > 0)
                    XtraMessageBox.Show(string.Join("\n", Errors));
                XtraMessageBox.Show(iUpdated + " Adressen wurden aktualisiert.");
                // The dialog closes with OK after any completed import, even when keyword errors
                // were listed.
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception E)
            {
                // The cursor is reset here as well, because an exception skips the reset after
                // ImportResults.
                Cursor = Cursors.Default;
                XtraMessageBox.Show("Fehler in Modul BImport_Click: " + E.ToString());
            }
        }

        /// <summary>
        /// Schreibt das Versandprotokoll und die Abmeldungen des Auftrags in die Adressen, deren
        /// Newsletter-Adresse darin steht. Liefert die Anzahl der aktualisierten Adressen, -1 wenn
        /// die Ergebnisse nicht abgerufen werden konnten; die Fehler von SetKeyword kommen in errors.
        /// </summary>
        internal int ImportResults(AlnedexClient Alnedex, string stichwort, bool setKeyword, bool setContact, bool unsubscribe, List<string> errors)
        {
            List<DeliveryLogItem> Log = Alnedex.RetrieveDeliveryLog(mJobID);
            // With unsubscribing off, an empty list is used, so the later match finds nothing and
            // null can only mean a failed fetch.
            List<DoNotEmailListItem> Unsubscribed = unsubscribe ? Alnedex.RetrieveDoNotEmailListForJob(mJobID) : new List<DoNotEmailListItem>();
            if (Log == null || Unsubscribed == null) return -1;

            List<int> AddressIDs = AlnedexHelper.GetAddressIDs();
            // Without any Cobra addresses the method returns 0 before a Receiver is created.
            if (AddressIDs.Count == 0) return 0;

            int iUpdated = 0;
            progressBar.Value = 0;
            Receiver R = new Receiver(AddressIDs);
            while (!R.IsEOF)
            {
                string Address = R.NewsletterRecipientAddress;
                bool bUpdated = false;
                // The log is searched linearly for each address and ignores case. If an address
                // appears more than once, the first entry wins.
                DeliveryLogItem L = Log.FirstOrDefault(I => string.Equals(I.EmailAddress, Address, StringComparison.OrdinalIgnoreCase));
                // Only non-empty addresses found in the log get the template filled. The SMTP code
                // is the leading three digits of the explanation, e.g. "550 5.1.1 User unknown"
                // gives "550". Without three leading digits the match value is empty, so that
                // placeholder becomes "".
                if (L != null && Address != "")
                {
                    //
                    // Platzhalter füllen
                    //
                    string Text = stichwort.Replace("<JobID>", mJobID)
                                           .Replace("<Versandstatus numerisch>", L.DeliveryResult)
                                           .Replace("<Versandstatus beschreibung>", AlnedexHelper.GetResultDescription(L.DeliveryResult))
                                           .Replace("<SMTP Rückgabecode>", Regex.Match(L.ResultExplanation, @"^\d{3}").Value)
                                           .Replace("<SMTP Ergebnisbeschreibung>", L.ResultExplanation);
                    if (setKeyword)
                    {
                        // A non-empty return value from SetKeyword is treated as an error message
                        // and collected.
                        string Error = R.SetKeyword(Text);
                        if (Error != "") errors.Add(Error);
                    }
                    if (setContact) R.SetContact(Text);
                    // A log match only counts as an update when at least one of the two actions is
                    // chosen.
                    bUpdated = setKeyword || setContact;
                    // Progress advances once per matched address and is capped at Maximum. More
                    // matches than the expected recipient count would otherwise push Value past
                    // Maximum, which ProgressBar rejects with an exception.
                    progressBar.Value = Math.Min(progressBar.Value + 1, progressBar.Maximum);
                }
                // The unsubscribe check is independent of the log match. Since bUpdated is per
                // address, an address that is both updated and unsubscribed counts once.
                if (Address != "" && Unsubscribed.Any(U => string.Equals(U.EmailAddress, Address, StringComparison.OrdinalIgnoreCase)))
                {
                    R.UnsubscribeFromNewsletter();
                    bUpdated = true;
                }
                if (bUpdated) iUpdated++;
                // DoEvents lets the window repaint the progress bar during the loop.
                Application.DoEvents();
                R.MoveNext();
            }
            return iUpdated;
        }
    }
}
