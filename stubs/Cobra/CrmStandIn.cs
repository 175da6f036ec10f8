// Stand-in for the CRM that hosts the plug-in: its services, and its address table read from a
// data file. What the plug-in changes is kept here and printed to the console as it happens.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Cobra.Common.Database.BusinessObjects.Data;
using Cobra.Common.Database.Data;
using Cobra.Common.Database.Interfaces;
using Cobra.Common.Database.Schema;
using Cobra.Common.GridControls.Interfaces;
using Cobra.Common.UserManagement;
using DevExpress.Xpo;

namespace Cobra.Common
{
    public class CrmStandIn : IKeywordManager, IUserManagement, IGridController, IResearchManager
    {
        private readonly List<Keyword> mKeywords = new List<Keyword>();
        private int mBoundAddressID;

        /// <summary>Set while the data file is read, so that reading it prints nothing.</summary>
        public static bool Loading { get; private set; }

        /// <summary>keyword texts by address ID</summary>
        public Dictionary<int, List<string>> AddressKeywords { get; } = new Dictionary<int, List<string>>();
        public List<int> Research { get; private set; } = new List<int>();
        public User CurrentUser { get; } = new User { Shortname = Environment.UserName };
        public bool AutoCommit { get; set; }

        /// <summary>
        /// Reads the address table into the CRM: "field|logical name|display name|membership" lines,
        /// then "address|ID|value|value..." lines with a value for each field in that order.
        /// </summary>
        public static CrmStandIn Load(string path)
        {
            var crm = new CrmStandIn();
            Loading = true;
            var unitOfWork = new UnitOfWork();
            var table = new TableInfo { LogicalName = "ADDRESSES" };
            foreach (string line in File.ReadAllLines(path))
            {
                if (line.Trim() == "" || line.StartsWith("#")) continue;
                string[] values = line.Split('|');
                if (values[0] == "field")
                    table.FieldCollection.Add(new FieldInfo { LogicalName = values[1], DisplayName = values[2], Membership = int.Parse(values[3]) });
                else if (values[0] == "address")
                {
                    var address = new AddressView(unitOfWork);
                    address.SetMemberValue("ID", int.Parse(values[1]));
                    for (int i = 0; i < table.FieldCollection.Count && i + 2 < values.Length; i++)
                        address.SetMemberValue(table.FieldCollection[i].LogicalName, values[i + 2]);
                }
            }
            TableInfo.Addresses = table;
            unitOfWork.CommitChanges();
            Loading = false;
            CobraMain.UnitOfWorkProvider.DefaultUnitOfWork = unitOfWork;
            CobraMain.Container.Register<IKeywordManager>(crm);
            CobraMain.Container.Register<IUserManagement>(crm);
            CobraMain.Container.Register<IGridController>(crm);
            CobraMain.Container.Register<IResearchManager>(crm);
            return crm;
        }

        public static string Describe(AddressView address)
        {
            return string.Join(", ", TableInfo.Addresses.FieldCollection.Select(f => f.DisplayName + " = " + address.GetValue(f)));
        }

        public Keyword FindKeyword(string text, KeywordCreation creation, bool createIfMissing)
        {
            var keyword = mKeywords.FirstOrDefault(k => k.Text == text);
            if (keyword == null && createIfMissing)
            {
                keyword = new Keyword { ID = mKeywords.Count + 1, Text = text };
                mKeywords.Add(keyword);
                Console.WriteLine("CRM: keyword " + keyword.ID + " created: " + text);
            }
            return keyword;
        }

        /// <summary>Points the keyword manager at one address, for AddKeyword with AddressScope.CurrentAddress.</summary>
        public void Bind(int addressID)
        {
            mBoundAddressID = addressID;
        }

        public void AddKeyword(int keywordID, AddressScope scope)
        {
            if (mBoundAddressID == 0) throw new InvalidOperationException("No address is bound");
            string text = mKeywords.First(k => k.ID == keywordID).Text;
            if (!AddressKeywords.ContainsKey(mBoundAddressID)) AddressKeywords[mBoundAddressID] = new List<string>();
            AddressKeywords[mBoundAddressID].Add(text);
            Console.WriteLine("CRM: address " + mBoundAddressID + " keyword: " + text);
        }

        public void ReloadTableDataSources(string tableName, bool keepPosition)
        {
            Console.WriteLine("CRM: grid " + tableName + " reloaded");
        }

        public void SetResearch(IList<int> addressIDs)
        {
            Research = addressIDs.ToList();
            Console.WriteLine("CRM: research of " + addressIDs.Count + " addresses: " + string.Join(", ", addressIDs));
        }
    }
}
