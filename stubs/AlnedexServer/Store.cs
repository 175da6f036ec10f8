// Stand-in for the online mail service: its data and its commands. The data file holds one record
// a line ("kind|value|value...", see the README); it is read before each command, and what a command
// changes is appended to it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

namespace AlnedexServer
{
    public class Store
    {
        public const string TimeFormat = "yyyy/MM/dd HH:mm:ss";
        private static readonly Regex EmailPattern = new Regex(@"^[^@\s;]+@[^@\s;]+\.[^@\s;.]+$");
        private static readonly Regex DomainPattern = new Regex(@"^([a-z0-9]([a-z0-9-]*[a-z0-9])?\.)+[a-z]{2,}$", RegexOptions.IgnoreCase);
        private static readonly (string Phrase, double Score)[] SpamTriggers =
        {
            ("free", 1.0), ("100%", 1.5), ("act now", 2.0), ("click here", 1.0), ("limited time", 1.5),
            ("winner", 2.0), ("cash", 1.0), ("guarantee", 1.0), ("!!!", 2.0), ("$$$", 2.5), ("viagra", 3.0)
        };

        private readonly string mPath;
        private readonly int mDelay;
        private readonly object mLock = new object();

        private Dictionary<string, Account> mAccounts;
        private Dictionary<string, Job> mJobs;
        private List<string[]> mDoNotEmail;   // user, email, jobid, time, type, comment
        private List<string[]> mForms;        // user, id, name, heading
        private List<string[]> mResponses;    // formid, time, email, new
        private List<string[]> mCategories;   // user, id, name
        private List<string[]> mContacts;     // categoryid, line
        private Dictionary<string, string> mTokens;

        public Store(string path, int delaySeconds)
        {
            mPath = path;
            mDelay = delaySeconds;
        }

        public Reply Execute(Request request, string ip)
        {
            lock (mLock)
            {
                Load();
                DeliverDueJobs();
                return Run(request, ip);
            }
        }

        private class Account { public string User, Password, Email, Name, Level; public int Credits, MaxSize; }

        private class Job
        {
            public string Id, User, From, Time, Ip, Subject, Fields, Status = "Delivering";
            public DateTime StatusTime;
            public List<Recipient> Recipients = new List<Recipient>();
            public List<string[]> Events = new List<string[]>();   // email, type, time
        }

        private class Recipient { public string Line, Email, Explanation = "", Time = "", Code = ""; public int Result; }

        // ---- the data file ----

        private void Load()
        {
            mAccounts = new Dictionary<string, Account>();
            mJobs = new Dictionary<string, Job>();
            mDoNotEmail = new List<string[]>();
            mForms = new List<string[]>();
            mResponses = new List<string[]>();
            mCategories = new List<string[]>();
            mContacts = new List<string[]>();
            mTokens = new Dictionary<string, string>();
            if (!File.Exists(mPath)) return;
            foreach (string line in File.ReadAllLines(mPath, Encoding.UTF8))
            {
                if (line.Trim() == "" || line.StartsWith("#")) continue;
                Apply(line.Split('|').Select(Unescape).ToArray());
            }
        }

        private void Append(params string[] record)
        {
            File.AppendAllText(mPath, string.Join("|", record.Select(Escape)) + "\n", Encoding.UTF8);
            Apply(record);
        }

        private static string Escape(string value)
        {
            return (value ?? "").Replace("%", "%25").Replace("|", "%7C").Replace("\r", "%0D").Replace("\n", "%0A");
        }

        private static string Unescape(string value)
        {
            return value.Replace("%0A", "\n").Replace("%0D", "\r").Replace("%7C", "|").Replace("%25", "%");
        }

        private void Apply(string[] r)
        {
            Func<int, string> f = i => i < r.Length ? r[i] : "";
            Job job;
            switch (r[0])
            {
                case "account":
                    mAccounts[f(1)] = new Account { User = f(1), Password = f(2), Email = f(3), Name = f(4), Level = f(5),
                                                    Credits = ToInt(f(6)), MaxSize = ToInt(f(7)) };
                    break;
                case "job":
                    mJobs[f(1)] = new Job { Id = f(1), User = f(2), From = f(3), Time = f(4), Ip = f(5), Subject = f(6), Fields = f(7),
                                            StatusTime = ParseTime(f(4)) };
                    break;
                case "recipient":
                    if (mJobs.TryGetValue(f(1), out job))
                        job.Recipients.Add(new Recipient { Line = f(2), Email = f(2).Split(';')[0].Trim() });
                    break;
                case "status":
                    if (mJobs.TryGetValue(f(1), out job)) { job.Status = f(2); job.StatusTime = ParseTime(f(3)); }
                    break;
                case "result":
                    if (mJobs.TryGetValue(f(1), out job))
                        foreach (var recipient in job.Recipients.Where(x => Same(x.Email, f(2))))
                        {
                            recipient.Result = ToInt(f(3));
                            recipient.Explanation = f(4);
                            recipient.Time = f(5);
                            recipient.Code = f(6);
                        }
                    break;
                case "retry":
                    if (mJobs.TryGetValue(f(1), out job))
                        foreach (var recipient in job.Recipients.Where(x => x.Result == 5 || x.Result == 7)) recipient.Result = 0;
                    break;
                case "event":
                    if (mJobs.TryGetValue(f(1), out job)) job.Events.Add(new[] { f(2), f(3), f(4) });
                    break;
                case "donotemail": mDoNotEmail.Add(new[] { f(1), f(2), f(3), f(4), f(5), f(6) }); break;
                case "form": mForms.Add(new[] { f(1), f(2), f(3), f(4) }); break;
                case "response": mResponses.Add(new[] { f(1), f(2), f(3), f(4) }); break;
                case "category": mCategories.Add(new[] { f(1), f(2), f(3) }); break;
                case "contact": mContacts.Add(new[] { f(1), f(2) }); break;
                case "token": mTokens[f(1)] = f(2); break;
            }
        }

        private static int ToInt(string value)
        {
            int result;
            return int.TryParse(value, out result) ? result : 0;
        }

        private static DateTime ParseTime(string value)
        {
            DateTime result;
            return DateTime.TryParseExact(value, new[] { TimeFormat, "yyyy/MM/dd HH:mm" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out result)
                ? result : DateTime.MinValue;
        }

        private static string Now()
        {
            return DateTime.Now.ToString(TimeFormat, CultureInfo.InvariantCulture);
        }

        private static bool Same(string a, string b)
        {
            return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }

        // ---- delivery ----

        private void DeliverDueJobs()
        {
            // No mail is sent here. Each unique pending address of a due job gets a result from
            // its text alone: on the do-not-email list gives 6, bad syntax gives 5, a .invalid
            // ending gives 3 with 550, and any other address gives 1 with 250 OK. A job is due
            // mDelay seconds after its status time.
            foreach (var job in mJobs.Values.Where(j => j.Status == "Delivering" && DateTime.Now >= j.StatusTime.AddSeconds(mDelay)).ToList())
            {
                foreach (var recipient in job.Recipients.Where(x => x.Result == 0).GroupBy(x => x.Email.ToLowerInvariant()).Select(g => g.First()).ToList())
                {
                    string email = recipient.Email;
                    if (mDoNotEmail.Any(d => d[0] == job.User && Same(d[1], email)))
                        Append("result", job.Id, email, "6", "Not sent: on the do-not-email list", Now(), "");
                    else if (!EmailPattern.IsMatch(email))
                        Append("result", job.Id, email, "5", "501 Syntax error in address", Now(), "501");
                    else if (email.EndsWith(".invalid", StringComparison.OrdinalIgnoreCase))
                        Append("result", job.Id, email, "3", "550 Host unknown", Now(), "550");
                    else
                        Append("result", job.Id, email, "1", "250 OK", Now(), "250");
                }
                Append("status", job.Id, "Finished", Now());
            }
        }

        // ---- the commands ----

        private Reply Run(Request r, string ip)
        {
            string command = r.Get("Command");
            if (command == "CreateTrial") return CreateTrial(r);

            Account account;
            if (!mAccounts.TryGetValue(r.Get("UserName"), out account) || account.Password != r.Get("Password"))
            {
                string failed = command == "RetrieveInfo" ? "Login failed" : command == "Send" ? "Email delivery failed" : "Failed";
                return new Reply(failed, "Invalid user name or password");
            }

            switch (command)
            {
                case "RetrieveInfo":
                    int used = CreditsUsed(account);
                    return new Reply("Here are the Account Stats", account.Level)
                    {
                        MaxMails = account.Credits.ToString(), EmailsSent = used.ToString(),
                        RemainingMails = (account.Credits - used).ToString(), MaxSize = account.MaxSize.ToString()
                    };
                case "Send": return Send(account, r, ip);
                case "RDGetListOfJobs":
                    var lines = JobsOf(account).OrderByDescending(j => ParseTime(j.Time)).ThenByDescending(j => j.Id).Select(j => string.Join(";",
                        j.Recipients.Count, j.Status, j.From, j.Time, j.Ip, Encode(j.Subject, true), j.Id, Encode(j.Subject, false).Replace(";", "\u00b0"))).ToArray();
                    return new Reply("RDListOfJobs", string.Join("\r", lines));
                case "RDRetrieveForms": return RetrieveForms(account, r.Get("Message"));
                case "RDImportContacts": return ImportContacts(account, r);
                case "RDCreateToken":
                    string token = Guid.NewGuid().ToString("N");
                    Append("token", account.User, token);
                    return new Reply("RDTokenCreated", token);
                case "RDCreateDomainKey":
                    string domain = r.Get("Message");
                    if (!DomainPattern.IsMatch(domain)) return new Reply("RDCreateDomainKeyFailed", "'" + domain + "' is not a domain name");
                    return new Reply("RDCreateDomainKeyOk", "v=DKIM1; k=rsa; p=" + NewPublicKey());
                case "CheckSpamTriggers": return CheckSpamTriggers(r.Get("Message"));
                case "RetDoNotEmail":
                    string jobId = r.Get("JobID");
                    var entries = mDoNotEmail.Where(d => d[0] == account.User && (jobId == "" || d[2] == jobId));
                    return new Reply("RetDoNotEmailOk") { Report = string.Concat(entries.Select(d => string.Join(";", d[1], d[2], d[0], d[3], d[4], d[5]) + "\n")) };
            }

            Job job;
            if (!mJobs.TryGetValue(r.Get("JobID"), out job) || job.User != account.User)
                return new Reply("Failed", "Unknown job '" + r.Get("JobID") + "'");
            var results = job.Recipients.Where(x => x.Result != 0).ToList();

            switch (command)
            {
                case "RDJobSummary":
                    return new Reply("RDJobSummaryOk", string.Join("|", job.Recipients.Count, job.Status, job.From, job.Time, job.Ip, job.Subject, job.Subject));
                case "RDJobStatistics":
                    var counts = new List<int> { job.Recipients.Count };
                    for (int i = 1; i <= 7; i++) counts.Add(job.Recipients.Count(x => x.Result == i));
                    counts.Add(job.Recipients.Count(x => x.Result == 0));
                    return new Reply("RDJobStatisticsOk", string.Join("|", counts));
                case "RetrieveReport":
                    return new Reply("Report retrieved successfully")
                    {
                        Report = string.Concat(results.Select(x => string.Join(";", x.Email, x.Result, x.Explanation, x.Time, x.Code) + "\r"))
                    };
                case "RDGetClicksViews":
                    return new Reply("RDGetClicksViewsOk") { Report = string.Concat(job.Events.Select(e => string.Join(";", e) + "\r")) };
                case "TestMessageStatus":
                    if (job.Recipients.Count == 0 || job.Recipients[0].Result == 0) return new Reply("Failed", "The test message has not been delivered yet");
                    return new Reply("TestMessageStatusResult", job.Recipients[0].Explanation) { MaxMails = job.Recipients[0].Code };
                case "RDGetSpecialQuery":
                    IEnumerable<string> selected;
                    if (r.Get("Name") == "Result") selected = results.Where(x => x.Result.ToString() == r.Get("Message")).Select(x => x.Email);
                    else if (r.Get("Name") == "Event") selected = job.Events.Where(e => Same(e[1], r.Get("Message"))).Select(e => e[0]);
                    else return new Reply("Failed", "Unknown query '" + r.Get("Name") + "'");
                    return new Reply("RDGetSpecialQueryOk") { Report = string.Join("\r\n", selected.Distinct(StringComparer.OrdinalIgnoreCase)) };
                case "RDPauseMailing": return ChangeStatus(job, command, new[] { "Delivering" }, "Paused");
                case "RDResumeMailing": return ChangeStatus(job, command, new[] { "Paused" }, "Delivering");
                case "RDCancelMailing": return ChangeStatus(job, command, new[] { "Delivering", "Paused" }, "Canceled");
                case "RDRetryMailing":
                    if (job.Status != "Finished") return new Reply("Failed", "The job is " + job.Status);
                    Append("retry", job.Id);
                    return ChangeStatus(job, command, new[] { "Finished" }, "Delivering");
            }
            return new Reply("Failed", "Unknown command '" + command + "'");
        }

        private IEnumerable<Job> JobsOf(Account account)
        {
            return mJobs.Values.Where(j => j.User == account.User);
        }

        private int CreditsUsed(Account account)
        {
            return JobsOf(account).Sum(j => j.Recipients.Count);
        }

        /// <summary>Base64 where the text is not plain ASCII; a mailing name also where it holds a ";".</summary>
        private static string Encode(string text, bool isName)
        {
            if (text.All(c => c < 128) && !(isName && text.Contains(";"))) return text;
            return "=?UTF-8?B?" + Convert.ToBase64String(Encoding.UTF8.GetBytes(text)) + "=?=";
        }

        private Reply ChangeStatus(Job job, string command, string[] from, string to)
        {
            if (!from.Contains(job.Status)) return new Reply("Failed", "The job is " + job.Status);
            Append("status", job.Id, to, Now());
            return new Reply(command + "Ok");
        }

        private Reply CreateTrial(Request r)
        {
            string name = r.Get("Name"), email = r.Get("UserEmailAddress"), password = r.Get("Password");
            string why = name == "" ? "Please enter your name"
                : password == "" ? "Please enter a password"
                : !EmailPattern.IsMatch(email) ? "'" + email + "' is not an email address"
                : mAccounts.Values.Any(a => Same(a.Email, email)) ? "There is an account for " + email + " already" : null;
            if (why != null) return new Reply("Trial Account Creation Failed", why);
            string user = "trial" + (mAccounts.Count + 1).ToString("D4");
            while (mAccounts.ContainsKey(user)) user += "x";
            Append("account", user, password, email, name, "0", "100", "1048576");
            return new Reply("Trial Account Created") { UserName = user };
        }

        private static List<string> Lines(string list)
        {
            return list.Split(new[] { "\r\n", "\n", "\r" }, StringSplitOptions.None).Where(l => l.Trim() != "").ToList();
        }

        private Reply Send(Account account, Request r, string ip)
        {
            var recipients = Lines(r.Get("RecipientList"));
            string message = r.Get("Message");
            int left = account.Credits - CreditsUsed(account);
            if (recipients.Count == 0) return new Reply("Email delivery failed", "No recipients");
            if (recipients.Count > left) return new Reply("Email delivery failed", "Not enough credits left: " + left + " for " + recipients.Count + " recipients");
            if (message.Length > account.MaxSize) return new Reply("Email delivery failed", "The message is larger than " + account.MaxSize + " bytes");

            var subject = Regex.Match(message, @"^Subject:[ \t]*(.*?)\r?$", RegexOptions.Multiline);
            string id = Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant();
            Append("job", id, account.User, r.Get("UserEmailAddress"), Now(), ip, subject.Success ? subject.Groups[1].Value : "", r.Get("Fields"));
            foreach (string line in recipients) Append("recipient", id, line);
            return new Reply("Email delivery successful") { JobID = id };
        }

        private Reply RetrieveForms(Account account, string start)
        {
            DateTime since = start == "" ? DateTime.MinValue : ParseTime(start);
            var lines = mForms.Where(f => f[0] == account.User).Select(f =>
            {
                var responses = mResponses.Where(x => x[0] == f[1] && ParseTime(x[1]) >= since).ToList();
                return string.Join(";", f[1], f[2], f[3], responses.Count, responses.Count(x => Same(x[3], "yes")));
            });
            return new Reply("RDListOfForms", string.Join("\r", lines));
        }

        private Reply ImportContacts(Account account, Request r)
        {
            int emailField = r.Get("Fields").Split(';').ToList().FindIndex(x => Same(x.Trim(), "email"));
            if (emailField < 0) return new Reply("Failed", "No email field");
            var records = Lines(r.Get("RecipientList")).Where(l => l.Split(';').Length > emailField && EmailPattern.IsMatch(l.Split(';')[emailField].Trim())).ToList();
            if (records.Count == 0) return new Reply("Failed", "No records");

            string name = r.Get("Message");
            var category = mCategories.FirstOrDefault(c => c[0] == account.User && c[2] == name);
            if (category == null)
            {
                Append("category", account.User, (mCategories.Count + 1).ToString(), name);
                category = mCategories.Last();
            }
            foreach (string line in records) Append("contact", category[1], line);
            return new Reply("RDImportContactsOk", category[1]) { MaxMails = records.Count.ToString() };
        }

        private static Reply CheckSpamTriggers(string message)
        {
            if (message.Trim() == "") return new Reply("SpamTriggerFailed", "The message is empty");
            var report = new StringBuilder();
            double total = 0;
            foreach (var trigger in SpamTriggers)
            {
                int count = Regex.Matches(message, Regex.Escape(trigger.Phrase), RegexOptions.IgnoreCase).Count;
                if (count == 0) continue;
                total += count * trigger.Score;
                report.Append(string.Format(CultureInfo.InvariantCulture, "\"{0}\" found {1} time(s): {2:0.0}\r\n", trigger.Phrase, count, count * trigger.Score));
            }
            if (total == 0) return new Reply("SpamTriggerReport", "No spam triggers found");
            report.Append(string.Format(CultureInfo.InvariantCulture, "Total score: {0:0.0}", total));
            return new Reply("SpamTriggerReport", report.ToString());
        }

        /// <summary>A new RSA public key as base64 DER SubjectPublicKeyInfo, as a DKIM record carries it.</summary>
        private static string NewPublicKey()
        {
            using (var rsa = new RSACryptoServiceProvider(1024))
            {
                RSAParameters key = rsa.ExportParameters(false);
                byte[] rsaEncryption = { 0x2a, 0x86, 0x48, 0x86, 0xf7, 0x0d, 0x01, 0x01, 0x01 };
                byte[] publicKey = Der(0x30, Integer(key.Modulus), Integer(key.Exponent));
                return Convert.ToBase64String(Der(0x30, Der(0x30, Der(0x06, rsaEncryption), new byte[] { 0x05, 0x00 }), Der(0x03, new byte[] { 0 }, publicKey)));
            }
        }

        private static byte[] Integer(byte[] value)
        {
            return value[0] >= 0x80 ? Der(0x02, new byte[] { 0 }, value) : Der(0x02, value);
        }

        private static byte[] Der(byte tag, params byte[][] parts)
        {
            byte[] content = parts.SelectMany(p => p).ToArray();
            int n = content.Length;
            byte[] length = n < 0x80 ? new[] { (byte)n } : n < 0x100 ? new byte[] { 0x81, (byte)n } : new byte[] { 0x82, (byte)(n >> 8), (byte)n };
            return new[] { tag }.Concat(length).Concat(content).ToArray();
        }
    }
}
