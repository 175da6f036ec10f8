/*
 * Checks Receiver against the three CRM addresses that Plugin loads: walking forward and back over
 * them, choosing the newsletter address by field priority, reading selected fields, and recording
 * a contact, a keyword and an unsubscription. Every test builds its own Receiver from a list of
 * address IDs. The constructor touches Plugin.Crm so that the shared setup has run first. The
 * contact and keyword checks read back CRM state that outlives the test, and one test swaps the
 * keyword manager in the container and then restores it.
 */
using System.Collections.Generic;
using System.Linq;
using Alnedex4Cobra.Classes;
using Cobra.Common;
using Cobra.Common.Database.BusinessObjects.Data;
using Cobra.Common.Database.Data;
using Cobra.Common.Database.Interfaces;
using DevExpress.Xpo;
using Xunit;

namespace Alnedex4Cobra.Tests
{
    public class ReceiverTests
    {
        public ReceiverTests()
        {
            // Reading Plugin.Crm runs Plugin's static constructor first, which writes the data
            // file, starts the local server, loads the CRM addresses and logs in.
            Assert.NotNull(Plugin.Crm);
        }

        [Fact]
        public void WalksTheAddressesAndReadsTheirFields()
        {
            var r = new Receiver(new List<int> { 1, 2, 3 });
            // Address 1 is expected as the CRM data holds it, with EMAIL1 keeping its upper-case
            // ANNA.
            Assert.Equal("Anna Muster, Muster GmbH, Sehr geehrte Frau Muster, ANNA@example.org",
                         r.FirstName + " " + r.LastName + ", " + r.CompanyName + ", " + r.Briefanrede + ", " + r.EmailAddress);
            r.MoveNext();
            Assert.Equal("2 ben@example.org", r.CurrentAddressID + " " + r.EmailAddress);
            r.MoveNext();
            r.MoveNext();
            // Moving past the last of three IDs is expected to set IsEOF and leave address 3
            // current. Its Newsletter field is Nein in the CRM data and is read as unsubscribed.
            Assert.True(r.IsEOF);
            Assert.Equal(3, r.CurrentAddressID);
            Assert.True(r.HasUnsubscribed);
            r.MovePrevious();
            Assert.False(r.IsEOF);
            Assert.Equal("Ben", r.FirstName);
            r.MovePrevious();
            r.MovePrevious();
            // Stepping back before the first ID is expected to set IsBOF, with address 1 still
            // current.
            Assert.True(r.IsBOF);
            Assert.Equal(1, r.CurrentAddressID);
        }

        [Fact]
        public void TakesTheMailAddressByPriority()
        {
            var r = new Receiver(new List<int> { 3 });
            // Address 3's EMAIL1 has spaces around it in the data; the default priorities are
            // expected to pick it, trimmed.
            Assert.Equal("frieda@example.org", r.NewsletterRecipientAddress);
            r.Priority1EmailField = "EMAIL2";
            r.Priority2EmailField = "EMAIL1";
            // Each change of the priority fields is followed by SetSelectedFields before the
            // address is read again.
            r.SetSelectedFields("");
            Assert.Equal("frieda@home.example", r.NewsletterRecipientAddress);
            r.Priority1EmailField = "NOTE";
            r.Priority2EmailField = "";
            r.Priority3EmailField = "EMAIL1";
            r.SetSelectedFields("");
            // NOTE is empty for address 3 and priority 2 is blank, so the choice is expected to
            // fall through to priority 3, which is EMAIL1.
            Assert.Equal("frieda@example.org", r.NewsletterRecipientAddress);
        }

        [Fact]
        public void ReadsTheSelectedFieldsWithEscapedSemicolons()
        {
            var r = new Receiver(new List<int> { 1 });
            r.SetSelectedFields("NOTE;;COMPANY;NOSUCHFIELD;");
            // Trace: NOTE gives a;b with its semicolon escaped as \;, and COMPANY gives Muster
            // GmbH, each value followed by a semicolon. The empty entry and the unknown
            // NOSUCHFIELD add no value and no display name.
            Assert.Equal("a\\;b;Muster GmbH;", r.SelectedFieldValues);
            Assert.Equal("Notiz;Company;", r.SelectedFieldDisplayNames);
            Assert.Equal("a\\;b", r.GetFieldValue("NOTE"));
            Assert.Equal("", r.GetFieldValue("NOSUCHFIELD"));
            r.SetSelectedFields("COMPANY;COMPANY;");
            // A field named twice is expected to be read twice.
            Assert.Equal("Muster GmbH;Muster GmbH;", r.SelectedFieldValues);
        }

        [Fact]
        public void RecordsAContactSetsAKeywordAndUnsubscribes()
        {
            var r = new Receiver(new List<int> { 1 });
            r.SetContact("Receiver contact");
            // The newest Contact in the default unit of work is taken to be the one just written.
            var contact = new XPCollection<Contact>(CobraMain.UnitOfWorkProvider.DefaultUnitOfWork).Last();
            Assert.Equal("1 EA Receiver contact", contact.GetMemberValue("SUPERID") + " " + contact.GetMemberValue("ART") + " " + contact.GetMemberValue("NOTES0"));
            // An empty string means the keyword was set; a failure comes back as message text, as
            // the test below shows.
            Assert.Equal("", r.SetKeyword("Receiver keyword"));
            Assert.Contains("Receiver keyword", Plugin.Crm.AddressKeywords[1]);
            Assert.False(r.HasUnsubscribed);
            r.UnsubscribeFromNewsletter();
            r.SetSelectedFields("");
            Assert.True(r.HasUnsubscribed);
        }

        private class KeywordManagerWithoutBind : IKeywordManager
        {
            /// <summary>
            /// Collects every keyword ID passed to AddKeyword, so the test can check that none was
            /// added.
            /// </summary>
            public readonly List<int> Added = new List<int>();
            public bool AutoCommit { get; set; }
            public Keyword FindKeyword(string text, KeywordCreation creation, bool createIfMissing) { return new Keyword { ID = 1, Text = text }; }
            public void AddKeyword(int keywordID, AddressScope scope) { Added.Add(keywordID); }
        }

        [Fact]
        public void ReportsAKeywordManagerItCannotPointAtTheAddressAndAddsNoKeyword()
        {
            var manager = new KeywordManagerWithoutBind();
            // The swap stays within this test only because Plugin.cs turns off parallel test runs,
            // and the finally block registers Plugin.Crm again.
            CobraMain.Container.Register<IKeywordManager>(manager);
            try
            {
                Assert.StartsWith("Error in Receiver.SetKeyword to record '1'", new Receiver(new List<int> { 1 }).SetKeyword("Unbound"));
                Assert.Empty(manager.Added);
            }
            finally
            {
                CobraMain.Container.Register<IKeywordManager>(Plugin.Crm);
            }
        }
    }
}
