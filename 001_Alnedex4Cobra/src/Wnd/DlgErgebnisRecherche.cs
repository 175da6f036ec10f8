/*
 * Searches the Cobra addresses whose newsletter address has a chosen result in one send job and
 * hands them to Cobra as the current research. BOk_Click maps the checked radio button to an
 * Ergebnis value, connects, and calls Research. Research fetches the server list belonging to that
 * result and builds a case-insensitive set of email addresses from it. It then walks all Cobra
 * addresses with a Receiver and passes the matching IDs to IResearchManager.SetResearch. The
 * dialog closes with OK only when at least one address was found.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using LorlaTra;

using DevExpress.XtraEditors;

using Cobra.Common;
using Cobra.Common.Database.Interfaces;

using Alnedex4Cobra.Classes;

namespace Alnedex4Cobra.Wnd
{
    /// <summary>
    /// Übergibt die Adressen mit einem gewählten Ergebnis eines Versandauftrags als Recherche an Cobra
    /// </summary>
    public partial class DlgErgebnisRecherche : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Each value picks the source list in Research. The first two read the delivery log,
        /// Abgemeldet reads the unsubscribe list, and the other two read the tracking log.
        /// </summary>
        internal enum Ergebnis { Zugestellt, NichtZugestellt, Geoeffnet, Geklickt, Abgemeldet }

        private readonly string mJobID;

        public DlgErgebnisRecherche(string jobID)
        {
            InitializeComponent();

            mJobID = jobID;
            Text = "Recherche " + jobID;
        }

        private void BOk_Click(object sender, EventArgs e)
        {
            try
            {
                AlnedexClient Alnedex = AlnedexHelper.Connect();
                if (Alnedex == null) return;

                // The chain follows the radio buttons' order, and Abgemeldet is the fallback when
                // none of the first four is checked.
                Ergebnis E = RBDelivered.Checked ? Ergebnis.Zugestellt
                           : RBNotDelivered.Checked ? Ergebnis.NichtZugestellt
                           : RBOpened.Checked ? Ergebnis.Geoeffnet
                           : RBClicked.Checked ? Ergebnis.Geklickt
                           : Ergebnis.Abgemeldet;
                int iFound = Research(Alnedex, E);
                // A result of -1 means the fetch failed, and 0 means no match. In both cases the
                // dialog stays open so another result can be tried.
                if (iFound < 0)
                    XtraMessageBox.Show("Die Ergebnisse konnten nicht abgerufen werden: " + Alnedex.GetErrorDetails());
                else if (iFound == 0)
                    XtraMessageBox.Show("Es wurden keine Adressen mit diesem Ergebnis gefunden.");
                else
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
            catch (Exception E)
            {
                XtraMessageBox.Show("Fehler in Modul BOk_Click: " + E.ToString());
            }
        }

        /// <summary>
        /// Sucht die Adressen, deren Newsletter-Adresse das Ergebnis hat, und übergibt sie als
        /// aktuelle Recherche an Cobra. Liefert ihre Anzahl, -1 wenn die Ergebnisse nicht abgerufen
        /// werden konnten.
        /// </summary>
        internal int Research(AlnedexClient Alnedex, Ergebnis ergebnis)
        {
            IEnumerable<string> Addresses;
            switch (ergebnis)
            {
                case Ergebnis.Zugestellt:
                case Ergebnis.NichtZugestellt:
                    List<DeliveryLogItem> Log = Alnedex.RetrieveDeliveryLog(mJobID);
                    if (Log == null) return -1;
                    // Comparing the two booleans keeps entries with status "1" for Zugestellt and
                    // all other statuses for NichtZugestellt. For example, status "2" counts as
                    // not delivered.
                    Addresses = Log.Where(L => (L.DeliveryResult == "1") == (ergebnis == Ergebnis.Zugestellt)).Select(L => L.EmailAddress);
                    break;
                case Ergebnis.Abgemeldet:
                    List<DoNotEmailListItem> Unsubscribed = Alnedex.RetrieveDoNotEmailListForJob(mJobID);
                    if (Unsubscribed == null) return -1;
                    Addresses = Unsubscribed.Select(U => U.EmailAddress);
                    break;
                // Reached for Geoeffnet and Geklickt, which select tracking entries of type "View"
                // and "Click" respectively.
                default:
                    List<TrackingLogItem> Tracking = Alnedex.RetrieveTrackingLog(mJobID);
                    if (Tracking == null) return -1;
                    string Type = (ergebnis == Ergebnis.Geoeffnet) ? "View" : "Click";
                    Addresses = Tracking.Where(T => T.Type == Type).Select(T => T.EmailAddress);
                    break;
            }
            // The set ignores case and drops duplicates, so an address with several tracking
            // entries is matched once, and each lookup in the loop is a hash lookup.
            HashSet<string> Wanted = new HashSet<string>(Addresses, StringComparer.OrdinalIgnoreCase);

            List<int> Found = new List<int>();
            List<int> AddressIDs = AlnedexHelper.GetAddressIDs();
            // With no Cobra addresses the method returns 0, and the research is left unchanged.
            if (AddressIDs.Count == 0) return 0;
            Receiver R = new Receiver(AddressIDs);
            while (!R.IsEOF)
            {
                // Empty newsletter addresses are skipped.
                if (R.NewsletterRecipientAddress != "" && Wanted.Contains(R.NewsletterRecipientAddress))
                    Found.Add(R.CurrentAddressID);
                R.MoveNext();
            }

            // The research is only replaced when at least one address matched, so a search without
            // hits keeps Cobra's current research.
            if (Found.Count > 0)
                CobraMain.Container.ResolveType<IResearchManager>().SetResearch(Found);
            return Found.Count;
        }
    }
}
