// Stand-in for the online mail service: a small replacement server that speaks the protocol of
// ../../../shared/PROTOCOL.md on 127.0.0.1, keeps its data in one text file and sends no real mail.
using System;
using System.Security.Cryptography.X509Certificates;

namespace AlnedexServer
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string data = null, cert = null, certPassword = "";
            int port = 1023, sslPort = 0, delay = 0;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--data": data = args[i + 1]; break;
                    case "--port": port = int.Parse(args[i + 1]); break;
                    case "--ssl-port": sslPort = int.Parse(args[i + 1]); break;
                    case "--cert": cert = args[i + 1]; break;
                    case "--cert-password": certPassword = args[i + 1]; break;
                    case "--delay": delay = int.Parse(args[i + 1]); break;
                    default: return Usage();
                }
            }
            if (data == null || (sslPort != 0 && cert == null)) return Usage();

            var server = new Server(new Store(data, delay));
            server.Listen(port, false, null);
            if (sslPort != 0) server.Listen(sslPort, true, new X509Certificate2(cert, certPassword));
            Console.WriteLine("AlnedexServer: data " + data + ", port " + port + (sslPort != 0 ? ", SSL port " + sslPort : "") + ", delay " + delay + " s");
            System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            return 0;
        }

        private static int Usage()
        {
            Console.Error.WriteLine("usage: AlnedexServer --data FILE [--port 1023] [--ssl-port N --cert FILE.pfx [--cert-password PW]] [--delay SECONDS]");
            return 2;
        }
    }
}
