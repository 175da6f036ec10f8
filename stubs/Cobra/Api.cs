// Stand-in for the CRM that hosts the plug-in: its API as the plug-in calls it, in the namespaces
// that the plug-in imports. CrmStandIn.cs fills it from a data file.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Cobra.Common.Database;
using Cobra.Common.Database.Data;
using DevExpress.Xpo;

namespace Cobra.Common
{
    public static class CobraMain
    {
        public static readonly Container Container = new Container();
        public static readonly UnitOfWorkProvider UnitOfWorkProvider = new UnitOfWorkProvider();
        public static IWin32Window MainWindow { get; set; }
    }

    /// <summary>The CRM's services by their interface.</summary>
    public class Container
    {
        private readonly Dictionary<Type, object> mServices = new Dictionary<Type, object>();

        public void Register<T>(T service)
        {
            mServices[typeof(T)] = service;
        }

        public T ResolveType<T>()
        {
            return (T)mServices[typeof(T)];
        }
    }
}

namespace Cobra.Common.Database
{
    public class UnitOfWorkProvider
    {
        public UnitOfWork DefaultUnitOfWork { get; set; }
    }
}

namespace Cobra.Common.Database.Schema
{
    public class FieldInfo
    {
        public string LogicalName { get; set; }
        public string DisplayName { get; set; }
        /// <summary>Flags; 1024 marks a mail field.</summary>
        public int Membership { get; set; }
    }

    public class TableInfo
    {
        public static TableInfo Addresses { get; set; } = new TableInfo { LogicalName = "ADDRESSES" };
        public static TableInfo Contacts { get; } = new TableInfo { LogicalName = "CONTACTS" };

        public string LogicalName { get; set; }
        public List<FieldInfo> FieldCollection { get; } = new List<FieldInfo>();
    }
}

namespace Cobra.Common.Database.BusinessObjects.Data
{
    using Cobra.Common.Database.Schema;

    /// <summary>One address; its members are named by the fields' logical names.</summary>
    public class AddressView : XPBaseObject
    {
        public AddressView(Session session) : base(session)
        {
        }

        protected override string KeyMemberName
        {
            get { return "ID"; }
        }

        public int ID
        {
            get { return GetMemberValue<int>("ID"); }
        }

        public object GetValue(FieldInfo field)
        {
            return GetMemberValue(field.LogicalName);
        }

        protected override void OnSaved()
        {
            if (!CrmStandIn.Loading) Console.WriteLine("CRM: address " + ID + " saved: " + CrmStandIn.Describe(this));
        }
    }

    public class Contact : XPBaseObject
    {
        public Contact(Session session) : base(session)
        {
        }

        protected override void OnSaved()
        {
            Console.WriteLine("CRM: contact for address " + GetMemberValue("SUPERID") + " (" + GetMemberValue("ART") + ", by " +
                              GetMemberValue("CREATEDBY") + "): " + GetMemberValue("NOTES0"));
        }
    }

    public class Keyword
    {
        public int ID { get; set; }
        public string Text { get; set; }
    }
}

namespace Cobra.Common.Database.Data
{
    public enum KeywordCreation
    {
        None
    }

    public enum AddressScope
    {
        CurrentAddress
    }
}

namespace Cobra.Common.Database.Interfaces
{
    using Cobra.Common.Database.BusinessObjects.Data;

    public interface IKeywordManager
    {
        /// <summary>The keyword with this text; where there is none and createIfMissing is set, a new one.</summary>
        Keyword FindKeyword(string text, KeywordCreation creation, bool createIfMissing);
        bool AutoCommit { get; set; }
        void AddKeyword(int keywordID, AddressScope scope);
    }

    /// <summary>The CRM's current research: the addresses it shows.</summary>
    public interface IResearchManager
    {
        void SetResearch(IList<int> addressIDs);
    }
}

namespace Cobra.Common.UserManagement
{
    public class User
    {
        public string Shortname { get; set; }
    }

    public interface IUserManagement
    {
        User CurrentUser { get; }
    }
}

namespace Cobra.Common.GridControls.Interfaces
{
    public interface IGridController
    {
        void ReloadTableDataSources(string tableName, bool keepPosition);
    }
}
