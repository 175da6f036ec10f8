/*
 * Shows either a job's send report or its delivery log as fixed-width text in a read-only box
 * inside a modal dialog. Both public methods first connect through AlnedexHelper.Connect, then
 * fetch the data from the client. If a fetch returns null, the client's error details are shown
 * and the method returns. Otherwise the window title and text lines are set, and then ShowDialog
 * opens the form. So the form only opens when data was obtained.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using LorlaTra;

using DevExpress.XtraEditors;

using Alnedex4Cobra.Classes;

namespace Alnedex4Cobra.Wnd
{
    /// <summary>
    /// Zeigt den Versandbericht oder das Versandprotokoll eines Auftrags an
    /// </summary>
    public partial class AlnedexBrowser : DevExpress.XtraEditors.XtraForm
    {
        public AlnedexBrowser()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Versandbericht: Zusammenfassung und Anzahl der Empfänger je Ergebnis
        /// </summary>
        public void ShowReportForJob(string jobID)
        {
            // Connect has already shown a message for a failed connection and stays silent on a
            // cancelled account setup, so null needs no further handling here.
            AlnedexClient Alnedex = AlnedexHelper.Connect();
            if (Alnedex == null) return;

            JobInformation J = Alnedex.RetrieveJobInformation(jobID);
            // Statistics are only fetched when job information came back, so S == null covers both
            // failed calls, and J is known to be non-null past this check.
            JobStatistics S = (J == null) ? null : Alnedex.RetrieveJobStatistics(jobID);
            if (S == null)
            {
                XtraMessageBox.Show(Alnedex.GetErrorDetails());
                return;
            }

            Text = "Versandbericht " + jobID;
            // The order follows the status numbers 1 to 7 of GetResultDescription: counts[i] gets
            // the label for status i+1, e.g. counts[0] (Success) is labelled "Zugestellt".
            // Reordering would mislabel the lines.
            string[] counts = { S.Success, S.UserUnknown, S.HostUnknown, S.RelayDenied, S.OtherError, S.DoNotEmail, S.Timeout };
            List<string> lines = new List<string>
            {
                "Betreff:    " + J.MailingName,
                "Absender:   " + J.From,
                "Datum:      " + J.SubmitDate,
                "Empfänger:  " + J.RecipientCount,
                "Status:     " + J.Status,
                ""
            };
            for (int i = 0; i < counts.Length; i++)
                lines.Add((AlnedexHelper.GetResultDescription((i + 1).ToString()) + ":").PadRight(26) + counts[i]);
            ETReport.Lines = lines.ToArray();
            ShowDialog();
        }

        /// <summary>
        /// Versandprotokoll: eine Zeile je Empfänger
        /// </summary>
        public void ShowLogForJob(string jobID)
        {
            AlnedexClient Alnedex = AlnedexHelper.Connect();
            if (Alnedex == null) return;

            List<DeliveryLogItem> Log = Alnedex.RetrieveDeliveryLog(jobID);
            if (Log == null)
            {
                XtraMessageBox.Show(Alnedex.GetErrorDetails());
                return;
            }

            Text = "Versandprotokoll " + jobID;
            // Columns are padded to 32, 22 and 40 characters for the monospaced font. Longer
            // values are not cut and shift the rest of their line. Unknown status codes show as
            // their raw number.
            ETReport.Lines = Log.Select(L => L.EmailAddress.PadRight(32) + AlnedexHelper.GetResultDescription(L.DeliveryResult).PadRight(22) +
                                             L.ResultExplanation.PadRight(40) + L.TimeDate).ToArray();
            ShowDialog();
        }
    }
}
