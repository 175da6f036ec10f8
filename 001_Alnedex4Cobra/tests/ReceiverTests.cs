using System.Collections.Generic;
using System.Linq;
using Alnedex4Cobra.Classes;
using Cobra.Common;
using Cobra.Common.Database.BusinessObjects.Data;
using DevExpress.Xpo;
using Xunit;

namespace Alnedex4Cobra.Tests
{
    public class ReceiverTests
    {
        public ReceiverTests()
        {
            Assert.NotNull(Plugin.Crm);
        }

        [Fact]
        public void WalksTheAddressesAndReadsTheirFields()
        {
            var r = new Receiver(new List<int> { 1, 2, 3 });
            Assert.Equal("Anna Muster, Muster GmbH, Sehr geehrte Frau Muster, ANNA@example.org",
                         r.FirstName + " " + r.LastName + ", " + r.CompanyName + ", " + r.Briefanrede + ", " + r.EmailAddress);
            r.MoveNext();
            Assert.Equal("2 ben@example.org", r.CurrentAddressID + " " + r.EmailAddress);
            r.MoveNext();
            r.MoveNext();
            Assert.True(r.IsEOF);
            Assert.Equal(3, r.CurrentAddressID);
            Assert.True(r.HasUnsubscribed);
            r.MovePrevious();
            Assert.False(r.IsEOF);
            Assert.Equal("Ben", r.FirstName);
            r.MovePrevious();
            r.MovePrevious();
            Assert.True(r.IsBOF);
            Assert.Equal(1, r.CurrentAddressID);
        }

        [Fact]
        public void TakesTheMailAddressByPriority()
        {
            var r = new Receiver(new List<int> { 3 });
            Assert.Equal("frieda@example.org", r.NewsletterRecipientAddress);
            r.Priority1EmailField = "EMAIL2";
            r.Priority2EmailField = "EMAIL1";
            r.SetSelectedFields("");
            Assert.Equal("frieda@home.example", r.NewsletterRecipientAddress);
            r.Priority1EmailField = "NOTE";
            r.Priority2EmailField = "";
            r.Priority3EmailField = "EMAIL1";
            r.SetSelectedFields("");
            Assert.Equal("frieda@example.org", r.NewsletterRecipientAddress);
        }

        [Fact]
        public void ReadsTheSelectedFieldsWithEscapedSemicolons()
        {
            var r = new Receiver(new List<int> { 1 });
            r.SetSelectedFields("NOTE;;COMPANY;NOSUCHFIELD;");
            Assert.Equal("a\\;b;Muster GmbH;", r.SelectedFieldValues);
            Assert.Equal("Notiz;Company;", r.SelectedFieldDisplayNames);
            Assert.Equal("a\\;b", r.GetFieldValue("NOTE"));
            Assert.Equal("", r.GetFieldValue("NOSUCHFIELD"));
        }

        [Fact]
        public void RecordsAContactSetsAKeywordAndUnsubscribes()
        {
            var r = new Receiver(new List<int> { 1 });
            r.SetContact("Receiver contact");
            var contact = new XPCollection<Contact>(CobraMain.UnitOfWorkProvider.DefaultUnitOfWork).Last();
            Assert.Equal("1 EA Receiver contact", contact.GetMemberValue("SUPERID") + " " + contact.GetMemberValue("ART") + " " + contact.GetMemberValue("NOTES0"));
            Assert.Equal("", r.SetKeyword("Receiver keyword"));
            Assert.Contains("Receiver keyword", Plugin.Crm.AddressKeywords[1]);
            Assert.False(r.HasUnsubscribed);
            r.UnsubscribeFromNewsletter();
            r.SetSelectedFields("");
            Assert.True(r.HasUnsubscribed);
        }
    }
}
