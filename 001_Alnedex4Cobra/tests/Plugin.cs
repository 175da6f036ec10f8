using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Alnedex4Cobra.Properties;
using Cobra.Common;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Alnedex4Cobra.Tests
{
    /// <summary>
    /// What the host does for the tests: the mail service replacement on a free loopback port with
    /// a delivered job (J1) and a paused one (J2), the CRM stand-in with its addresses, the
    /// plug-in's settings pointed at the replacement and a saved login.
    /// </summary>
    public static class Plugin
    {
        public static readonly string DataFile = Path.Combine(Path.GetTempPath(), "alnedex4cobra-" + Guid.NewGuid().ToString("N") + ".txt");
        public static readonly CrmStandIn Crm;

        static Plugin()
        {
            File.WriteAllText(DataFile, string.Join("\n",
                "account|demo|demo123|demo@shop.example|Demo Shop|0|100|1048576",
                "job|J1|demo|news@shop.example|2026/12/01 10:00:00|127.0.0.1|Winter sale|Email;",
                "recipient|J1|anna@example.org;", "recipient|J1|ben@example.org;", "recipient|J1|carl@nowhere.invalid;",
                "event|J1|ben@example.org|Click|2026/12/01 12:00:00",
                "donotemail|demo|ben@example.org|J1|2026/12/02 08:00:00|Unsubscribed|link",
                "job|J2|demo|news@shop.example|2026/12/10 09:00:00|127.0.0.1|Neujahr|Email;",
                "recipient|J2|anna@example.org;",
                "status|J2|Paused|2026/12/10 09:05:00") + "\n");
            // DlgAccountSetup takes the port as an Int16: a free port below 32768.
            var server = new AlnedexServer.Server(new AlnedexServer.Store(DataFile, 3600));
            int port = 0;
            for (int p = 20000 + new Random().Next(10000); port == 0; p++)
            {
                try { port = server.Listen(p, false, null); }
                catch (System.Net.Sockets.SocketException) { }
            }

            string addresses = Path.Combine(Path.GetTempPath(), "alnedex4cobra-addresses-" + Guid.NewGuid().ToString("N") + ".txt");
            File.WriteAllText(addresses, string.Join("\n",
                "field|COMPANY|Company|0", "field|FIRSTNAME|Vorname|0", "field|LASTNAME|Nachname|0", "field|SALUTATION|Briefanrede|0",
                "field|EMAIL1|E-Mail|1024", "field|EMAIL2|E-Mail privat|1024", "field|NEWSLETTER|Newsletter|0", "field|NOTE|Notiz|0",
                "address|1|Muster GmbH|Anna|Muster|Sehr geehrte Frau Muster|ANNA@example.org||Ja|a;b",
                "address|2|Beispiel AG|Ben|Beispiel|Sehr geehrter Herr Beispiel||ben@example.org|Ja|",
                "address|3|Fremd GmbH|Frieda|Fremd|Sehr geehrte Frau Fremd| frieda@example.org |frieda@home.example|Nein|"));
            Crm = CrmStandIn.Load(addresses);

            Settings.Default.ServerIP = "127.0.0.1";
            Settings.Default.ServerPort = port;
            Login("demo", "demo123");
        }

        public static void Login(string user, string password)
        {
            LorlaTra.My.MySettings.Default.RDUsername = user;
            LorlaTra.My.MySettings.Default.RDPassword = password;
        }

        public static T Field<T>(object form, string name)
        {
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        /// <summary>Runs show, and on the first form of type T that it opens, runs onShown and closes it.</summary>
        public static void WhenShown<T>(Action show, Action<T> onShown) where T : Form
        {
            var timer = new Timer { Interval = 100 };
            timer.Tick += (sender, e) =>
            {
                var form = Application.OpenForms.OfType<T>().FirstOrDefault();
                if (form == null) return;
                timer.Stop();
                onShown(form);
                form.Close();
            };
            timer.Start();
            show();
            timer.Dispose();
        }
    }
}
