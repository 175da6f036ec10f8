// Stand-in for the online mail service: the TCP side. One command per connection; the request is
// the client's "<RDCMD>" record, the reply the "<RDXML>" record of ../../../shared/PROTOCOL.md.
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;

namespace AlnedexServer
{
    public class Server
    {
        public const char Separator = (char)176;
        private const string Escaped = "_mychr176_";
        private readonly Store mStore;

        public Server(Store store)
        {
            mStore = store;
        }

        /// <summary>Listens on 127.0.0.1:port (0 = a free port) and returns the port.</summary>
        public int Listen(int port, bool ssl, X509Certificate2 certificate)
        {
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            var thread = new Thread(() =>
            {
                while (true)
                {
                    TcpClient client = listener.AcceptTcpClient();
                    new Thread(() => Serve(client, ssl, certificate)) { IsBackground = true }.Start();
                }
            }) { IsBackground = true };
            thread.Start();
            return ((IPEndPoint)listener.LocalEndpoint).Port;
        }

        private void Serve(TcpClient client, bool ssl, X509Certificate2 certificate)
        {
            try
            {
                using (client)
                {
                    Stream stream = client.GetStream();
                    if (ssl)
                    {
                        var sslStream = new SslStream(stream, false);
                        sslStream.AuthenticateAsServer(certificate);
                        stream = sslStream;
                    }
                    // The client sends UTF-8 on both ports.
                    Encoding encoding = Encoding.UTF8;
                    string request = ReadRequest(stream, encoding);
                    string ip = ((IPEndPoint)client.Client.RemoteEndPoint).Address.ToString();
                    byte[] reply = Encoding.UTF8.GetBytes(FormatReply(mStore.Execute(ParseRequest(request), ip)));
                    stream.Write(reply, 0, reply.Length);
                    stream.Flush();
                    stream.Close();
                }
            }
            catch (Exception e)
            {
                Console.Error.WriteLine("AlnedexServer: " + e.Message);
            }
        }

        private static string ReadRequest(Stream stream, Encoding encoding)
        {
            var bytes = new MemoryStream();
            var buffer = new byte[16384];
            int read;
            while ((read = stream.Read(buffer, 0, buffer.Length)) > 0)
            {
                bytes.Write(buffer, 0, read);
                if (encoding.GetString(bytes.ToArray()).Contains("<FinishedXMLStream>")) break;
            }
            return encoding.GetString(bytes.ToArray());
        }

        /// <summary>The 14 values of RDXMLCommand.ToXMLString, by name.</summary>
        public static Request ParseRequest(string text)
        {
            int start = text.IndexOf("<RDCMD>", StringComparison.Ordinal);
            if (start >= 0) text = text.Substring(start + 7);
            int end = text.IndexOf("<FinishedXMLStream>", StringComparison.Ordinal);
            if (end >= 0) text = text.Substring(0, end);
            string[] values = text.Split(Separator);
            var request = new Request();
            for (int i = 0; i < Request.Names.Length && i < values.Length; i++)
                request[Request.Names[i]] = values[i].Trim().Replace(Escaped, Separator.ToString());
            return request;
        }

        /// <summary>The 9 reply values, each followed by the separator, each after the first preceded by a space.</summary>
        public static string FormatReply(Reply reply)
        {
            string[] values = { reply.ResponseString, reply.MessageToUser, reply.UserName, reply.JobID, reply.MaxMails,
                                reply.EmailsSent, reply.RemainingMails, reply.MaxSize, reply.Report };
            var text = new StringBuilder("<RDXML>");
            for (int i = 0; i < values.Length; i++)
                text.Append(i == 0 ? "" : " ").Append((values[i] ?? "").Replace(Separator.ToString(), Escaped)).Append(Separator);
            return text.Append("<FinishedXML>").ToString();
        }
    }

    public class Request : System.Collections.Generic.Dictionary<string, string>
    {
        public static readonly string[] Names = { "Command", "UserName", "Password", "UserEmailAddress", "Fields", "Logfile", "Message",
                                                  "MacAddress", "Name", "NewPassword", "JobID", "RecipientCount", "RecipientList", "EUVersion" };

        public string Get(string name)
        {
            string value;
            return TryGetValue(name, out value) ? value : "";
        }
    }

    public class Reply
    {
        public string ResponseString = "", MessageToUser = "", UserName = "", JobID = "", MaxMails = "",
                      EmailsSent = "", RemainingMails = "", MaxSize = "", Report = "";

        public Reply(string responseString, string messageToUser = "")
        {
            ResponseString = responseString;
            MessageToUser = messageToUser;
        }
    }
}
