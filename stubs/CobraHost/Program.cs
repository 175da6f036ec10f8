// Stand-in for the CRM's host program: an example that does the host's part and no more. It loads
// an address file into the CRM stand-in, points the plug-in's settings at the mail service and
// opens DlgMailings as the CRM's menu would: once at the start, and again from its menu entry.
using System;
using System.Windows.Forms;
using Alnedex4Cobra.Properties;
using Alnedex4Cobra.Wnd;
using Cobra.Common;

namespace CobraHost
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length != 6 || args[0] != "--addresses" || args[2] != "--server" || args[4] != "--port")
            {
                Console.Error.WriteLine("usage: CobraHost --addresses FILE --server IP --port N");
                return 2;
            }
            CrmStandIn.Load(args[1]);
            Settings.Default.ServerIP = args[3];
            Settings.Default.ServerPort = int.Parse(args[5]);

            var main = new Form { Text = "Cobra (stand-in)", Width = 800, Height = 600 };
            var menu = new MenuStrip();
            menu.Items.Add("Mailings...", null, (sender, e) => new DlgMailings().ShowDialog(main));
            main.MainMenuStrip = menu;
            main.Controls.Add(menu);
            CobraMain.MainWindow = main;
            main.Shown += (sender, e) => new DlgMailings().ShowDialog(main);
            Application.Run(main);
            return 0;
        }
    }
}
