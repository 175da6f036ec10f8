/*
 * Drives the plug-in's windows against the local AlnedexServer that Plugin starts. It covers the
 * mailing list and its buttons, error reporting when the job list or the login fails, the report
 * and log of the delivered job J1, importing J1's results into the CRM addresses, and searching
 * addresses by result. Windows are really shown, and their private controls are read through
 * Plugin.Field. Modal windows are caught by a WinForms timer that polls Application.OpenForms.
 * Tests that change the shared server port or login restore it in a finally block.
 */
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Alnedex4Cobra.Classes;
using Alnedex4Cobra.Properties;
using Alnedex4Cobra.Wnd;
using Cobra.Common;
using Cobra.Common.Database.BusinessObjects.Data;
using DevExpress.Xpo;
using LorlaTra;
using Xunit;

namespace Alnedex4Cobra.Tests
{
    public class WindowTests
    {
        public WindowTests()
        {
            Assert.NotNull(Plugin.Crm);
        }

        [Fact]
        public void DlgMailingsListsTheJobsSetsTheButtonsAndResumes()
        {
            using (var dlg = new DlgMailings())
            {
                dlg.Show();
                // Lets the shown dialog process its pending messages before its job list is read.
                Application.DoEvents();
                var jobs = Plugin.Field<ListView>(dlg, "lvJobs").Items.Cast<ListViewItem>().ToDictionary(i => i.Text);
                // J1 has three recipient lines in the data file. A finished job is expected to
                // show as Versendet.
                Assert.Equal("Winter sale|3|Versendet", string.Join("|", jobs["J1"].SubItems[1].Text, jobs["J1"].SubItems[2].Text, jobs["J1"].SubItems[3].Text));
                Assert.Equal("Pausiert", jobs["J2"].SubItems[3].Text);

                // Selecting a row is expected to switch the buttons: sync only for the finished
                // J1, and resume rather than stop for the paused J2.
                jobs["J1"].Selected = true;
                Assert.True(Plugin.Field<Button>(dlg, "BSync").Enabled);
                Assert.False(Plugin.Field<Button>(dlg, "BResumeMailing").Visible);
                jobs["J1"].Selected = false;
                jobs["J2"].Selected = true;
                var resume = Plugin.Field<Button>(dlg, "BResumeMailing");
                Assert.True(resume.Visible && resume.Enabled);
                Assert.False(Plugin.Field<Button>(dlg, "BStopMailing").Visible);
                Assert.False(Plugin.Field<Button>(dlg, "BSync").Enabled);
                resume.PerformClick();
            }
            // Resuming appends a Delivering status stamped with the current time. Because Plugin
            // built the Store with a delay of 3600 seconds, DeliverDueJobs does not finish the job
            // until an hour later, so the status is still Delivering here.
            Assert.Equal("Delivering", new AlnedexHelper().GetAlnedexClient().RetrieveJobInformation("J2").Status);
        }

        [Fact]
        public void DlgMailingsShowsWhyTheJobListFailedAndCloses()
        {
            // A service that takes the login and then fails the job list.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            new Thread(() =>
            {
                // Two connections are served, one command each: the account check, answered with
                // success, and then the job list, answered with Failed and the maintenance text.
                for (int i = 0; i < 2; i++)
                    using (var client = listener.AcceptTcpClient())
                    {
                        var stream = client.GetStream();
                        string request = "";
                        var buffer = new byte[16384];
                        // Reads until the request's end marker, because the client keeps the
                        // connection open for the reply.
                        while (!request.Contains("<FinishedXMLStream>"))
                            request += System.Text.Encoding.UTF8.GetString(buffer, 0, stream.Read(buffer, 0, buffer.Length));
                        var reply = request.Contains("RetrieveInfo") ? new AlnedexServer.Reply("Here are the Account Stats", "0") : new AlnedexServer.Reply("Failed", "Service in maintenance");
                        var bytes = System.Text.Encoding.UTF8.GetBytes(AlnedexServer.Server.FormatReply(reply));
                        stream.Write(bytes, 0, bytes.Length);
                    }
            }) { IsBackground = true }.Start();
            int port = Settings.Default.ServerPort;
            // Points the plug-in at the failing listener; the finally block restores the real
            // server's port.
            Settings.Default.ServerPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            string message = null;
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            // The message box is modal, so the timer finds it by its type name, copies its text
            // from a private field and closes it, which lets ShowDialog return.
            timer.Tick += (sender, e) =>
            {
                var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm");
                if (box == null) return;
                timer.Stop();
                message = Plugin.Field<string>(box, "msgbox_text");
                box.Close();
            };
            try
            {
                timer.Start();
                using (var dlg = new DlgMailings())
                    Assert.Equal(DialogResult.Cancel, dlg.ShowDialog());
                Assert.Equal("Service in maintenance", message);
            }
            finally
            {
                timer.Dispose();
                Settings.Default.ServerPort = port;
                listener.Stop();
            }
        }

        [Fact]
        public void AlnedexHelperGivesTheReasonWhenItHasNoClient()
        {
            var helper = new AlnedexHelper();
            try
            {
                Plugin.Login("demo", "wrong");
                // The server answers a wrong password with "Invalid user name or password", and
                // the helper is expected to keep that text as LastError.
                Assert.Null(helper.GetAlnedexClient());
                Assert.Equal("Invalid user name or password", helper.LastError);
                Plugin.Login("", "");
                AlnedexClient client = null;
                // With an empty login, the helper is expected to open DlgAccountSetup. WhenShown
                // closes it at once, which the helper reports as cancel.
                Plugin.WhenShown<DlgAccountSetup>(() => client = helper.GetAlnedexClient(), f => { });
                Assert.Null(client);
                Assert.Equal("cancel", helper.LastError);
            }
            finally
            {
                // Restores the login that the other tests rely on.
                Plugin.Login("demo", "demo123");
            }
        }

        [Fact]
        public void AlnedexBrowserShowsTheReportOfADeliveredJob()
        {
            string report = null;
            Plugin.WhenShown<AlnedexBrowser>(() => new AlnedexBrowser().ShowReportForJob("J1"), f => report = Plugin.Field<TextBox>(f, "ETReport").Text);
            // J1's results, traced through DeliverDueJobs: ben is on demo's do-not-email list and
            // gets result 6, carl ends in .invalid and gets 3 with 550 Host unknown, and anna gets
            // 1 with 250 OK. That is one of each in the report.
            Assert.Contains("Betreff:    Winter sale", report);
            Assert.Contains("Empfänger:  3", report);
            Assert.Contains("Zugestellt:               1", report);
            Assert.Contains("Host unbekannt:           1", report);
            Assert.Contains("Nicht anschreiben:        1", report);
        }

        [Fact]
        public void AlnedexBrowserShowsTheLogOfADeliveredJob()
        {
            string log = null;
            Plugin.WhenShown<AlnedexBrowser>(() => new AlnedexBrowser().ShowLogForJob("J1"), f => log = Plugin.Field<TextBox>(f, "ETReport").Text);
            var lines = log.Split(new[] { '\r', '\n' }, System.StringSplitOptions.RemoveEmptyEntries);
            // RetrieveReport lists only recipients that have a result, in their data-file order,
            // so anna comes first and carl last.
            Assert.Equal(3, lines.Length);
            Assert.Matches(@"^anna@example.org +Zugestellt +250 OK +\d{4}/\d\d/\d\d ", lines[0]);
            Assert.Matches(@"^carl@nowhere.invalid +Host unbekannt +550 Host unknown +\d{4}/", lines[2]);
        }

        [Fact]
        public void DlgErgebnisImportWritesTheResultsIntoTheAddressesOfTheLog()
        {
            var client = new AlnedexHelper().GetAlnedexClient();
            var errors = new List<string>();
            var import = new DlgErgebnisImport("J1", 3);
            // The template fills in the job ID, the numeric result, its description, the SMTP code
            // and the SMTP text. anna and ben match addresses 1 and 2, anna despite the upper case
            // in EMAIL1 and ben through EMAIL2. carl matches no address, so 2 results are
            // imported.
            Assert.Equal(2, import.ImportResults(client, "<JobID>/<Versandstatus numerisch>/<Versandstatus beschreibung>/<SMTP Rückgabecode>/<SMTP Ergebnisbeschreibung>", true, true, true, errors));
            Assert.Empty(errors);
            Assert.Contains("J1/1/Zugestellt/250/250 OK", Plugin.Crm.AddressKeywords[1]);
            // The double slash comes from the empty SMTP code that the server stores for
            // do-not-email results.
            Assert.Contains("J1/6/Nicht anschreiben//Not sent: on the do-not-email list", Plugin.Crm.AddressKeywords[2]);
            // The filter on J1/ keeps out contacts that other tests wrote, such as Receiver
            // contact.
            var contacts = new XPCollection<Contact>(CobraMain.UnitOfWorkProvider.DefaultUnitOfWork).Where(c => ((string)c.GetMemberValue("NOTES0")).StartsWith("J1/")).ToList();
            Assert.Equal(new object[] { 1, 2 }, contacts.Select(c => c.GetMemberValue("SUPERID")));
            // Ben's do-not-email result is expected to clear the Newsletter field of address 2.
            Assert.Equal("Nein", CobraMain.UnitOfWorkProvider.DefaultUnitOfWork.GetObjectByKey<AddressView>(2).GetMemberValue("NEWSLETTER"));
            // Address 3 is not a recipient of J1, so it is expected to receive no keyword.
            Assert.False(Plugin.Crm.AddressKeywords.ContainsKey(3));
        }

        [Fact]
        public void DlgErgebnisRechercheHandsTheAddressesWithTheResultToTheCrm()
        {
            var client = new AlnedexHelper().GetAlnedexClient();
            var research = new DlgErgebnisRecherche("J1");
            // J1's only event is ben's Click, so exactly address 2 is handed over; the next search
            // replaces the list with anna's address 1.
            Assert.Equal(1, research.Research(client, DlgErgebnisRecherche.Ergebnis.Geklickt));
            Assert.Equal(new[] { 2 }, Plugin.Crm.Research);
            Assert.Equal(1, research.Research(client, DlgErgebnisRecherche.Ergebnis.Zugestellt));
            Assert.Equal(new[] { 1 }, Plugin.Crm.Research);
        }

        [Fact]
        public void DlgErgebnisRechercheFindsNoAddressWhereNoneHasTheResult()
        {
            var client = new AlnedexHelper().GetAlnedexClient();
            Plugin.Crm.SetResearch(new[] { 3 });
            // J1 has no open event, so no address is found, and the CRM's earlier research list of
            // {3} is expected to stay as it was.
            Assert.Equal(0, new DlgErgebnisRecherche("J1").Research(client, DlgErgebnisRecherche.Ergebnis.Geoeffnet));
            Assert.Equal(new[] { 3 }, Plugin.Crm.Research);
        }
    }
}
