/*
 * Steps through a list of address record IDs one at a time and, for the current one, loads its
 * address row and copies mail addresses, name fields, the newsletter flag and a chosen set of
 * field values into read-only properties. Bind does this loading and runs whenever the current ID
 * or the selected field list changes, so every property describes the same record. MoveNext and
 * MovePrevious move the cursor and set IsEOF and IsBOF, which callers check after each step.
 * SetContact, SetKeyword and UnsubscribeFromNewsletter write to the record the cursor currently
 * points at.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Cobra.Common;
using Cobra.Common.Database;
using Cobra.Common.Database.BusinessObjects.Data;
using Cobra.Common.Database.Data;
using Cobra.Common.Database.Interfaces;
using Cobra.Common.Database.Schema;
using Cobra.Common.GridControls.Interfaces;
using Cobra.Common.UserManagement;
using Alnedex4Cobra.Properties;
using DevExpress.Xpo;

namespace Alnedex4Cobra.Classes
{
    public class Receiver
    {
        /// <summary>
        /// The cursor finds its place by searching this list for CurrentAddressID and stores no
        /// index, so with duplicate IDs the first match always wins: with [5, 7, 5], MoveNext from
        /// the last 5 finds index 0 and returns to 7, never reaching EOF.
        /// </summary>
        private List<int> AddressList { get; set; }
        public int CurrentAddressID { get; private set; }
        /// <summary>
        /// Row for CurrentAddressID loaded by Bind; every record property is read from it.
        /// </summary>
        private AddressView CurrentAddressObject { get; set; }

        //returns true if List.EOF -> no contacts loaded!
        public bool IsEOF { get; private set; }

        //returns true if back on first contact
        public bool IsBOF { get; private set; }

        //all addresses found for current contact
        public List<string> CurrentMailAddresses { get; private set; }

        //various fields
        public string FirstName { get; private set; }
        public string LastName { get; private set; }
        /// <summary>
        /// First non-empty mail field of the record in collection order, and the last fallback for
        /// NewsletterRecipientAddress.
        /// </summary>
        public string EmailAddress { get; private set; }
        public string CompanyName { get; private set; }
        public string Briefanrede { get; private set; }
        /// <summary>
        /// True only when the Newsletter field holds exactly "Nein", compared case-sensitively.
        /// </summary>
        public bool HasUnsubscribed { get; private set; }
        public string NewsletterRecipientAddress { get; private set; }

        //table sorting priorities for NewsletterRecipientAddress lookup
        public string Priority1EmailField { get; set; }
        /// <summary>
        /// Tried in order by BindNewsletterRecipientAddress; a change takes effect only at the next
        /// Bind, that is the next move or SetSelectedFields call.
        /// </summary>
        public string Priority2EmailField { get; set; }
        public string Priority3EmailField { get; set; }

        //contains all field IDs to be displayed and/or replaced in the eMail (see classMailMessages)
        public string SelectedFields { get; private set; } //a list of LogicalNames

        //split recordFieldValues into following strings (each field's value conatined)
        public string SelectedFieldValues { get; private set; }

        //split recordFieldDisplayNames into following strings (each field's name conatined)
        public string SelectedFieldDisplayNames { get; private set; }

        /// <summary>
        /// Maps each selected logical name to its escaped value for the current record; rebuilt on
        /// every Bind and read by GetFieldValue.
        /// </summary>
        private Dictionary<string, string> mRecordFieldValues;

        public Receiver(List<int> addresses)
        {
            CurrentMailAddresses = new List<string>();

            AddressList = addresses;
            // Indexing the first entry throws on an empty list, so callers must pass at least one
            // ID.
            CurrentAddressID = AddressList[0];
            Priority1EmailField = Settings.Default.Priority1EmailField;
            Priority2EmailField = Settings.Default.Priority2EmailField;
            Priority3EmailField = Settings.Default.Priority3EmailField;
            // The priority fields must be set before this call because
            // BindNewsletterRecipientAddress reads them; SelectedFields is still null here, so no
            // field values are bound until SetSelectedFields.
            Bind();
        }

        /// <summary>
        /// Takes semicolon-separated logical names and rebinds the current record at once, so
        /// SelectedFieldValues, SelectedFieldDisplayNames and GetFieldValue follow the new list.
        /// </summary>
        public void SetSelectedFields(string aSelectedFields)
        {
            SelectedFields = aSelectedFields;
            Bind();
        }

        /// <summary>
        /// At the end the cursor stays put: with [10, 20, 30] and current 30, the index goes from 2
        /// to 3, which is past 2, so IsEOF turns true while CurrentAddressID and all bound data
        /// stay on 30.
        /// </summary>
        public void MoveNext()
        {
            IsBOF = false;
            int posCurrentID = AddressList.FindIndex(a => a == CurrentAddressID);

            // A current ID that is not in the list sets both flags and rebinds nothing.
            if (AddressList.Count == 0 || posCurrentID == -1)
            {
                IsBOF = true;
                IsEOF = true;
                posCurrentID = 0;
                return;
            }

            posCurrentID += 1;

            IsEOF = (posCurrentID > AddressList.Count - 1 || posCurrentID == -1);
            if (!IsEOF)
            {
                CurrentAddressID = AddressList[posCurrentID];
                Bind();
            }
        }

        /// <summary>
        /// Mirrors MoveNext: clearing IsEOF first lets a caller step back from the end, and
        /// stepping back from index 0 gives -1, which sets IsBOF and keeps the first record bound.
        /// </summary>
        public void MovePrevious()
        {
            IsEOF = false;
            int posCurrentID = AddressList.FindIndex(a => a == CurrentAddressID);

            if (AddressList.Count == 0 || posCurrentID == -1)
            {
                IsBOF = true;
                IsEOF = true;
                posCurrentID = 0;
                return;
            }

            posCurrentID -= 1;

            IsBOF = (posCurrentID < 0);
            if (!IsBOF)
            {
                CurrentAddressID = AddressList[posCurrentID];
                Bind();
            }
        }

        /// <summary>
        /// Adds a contact row linked to the current address through SUPERID, with the text in
        /// NOTES0 and the current user's short name as creator. The nested commit only hands its
        /// changes to the parent unit of work, so the default unit of work must be committed
        /// afterwards; the contacts grid is then reloaded to show the new row.
        /// </summary>
        public void SetContact(string text)
        {
            var userManager = CobraMain.Container.ResolveType<IUserManagement>();

            using (var contactUoW = CobraMain.UnitOfWorkProvider.DefaultUnitOfWork.BeginNestedUnitOfWork())
            {
                var contactObject = new Contact(contactUoW);
                contactObject.SetMemberValue("SUPERID", CurrentAddressID);
                contactObject.SetMemberValue("ART", "EA");
                contactObject.SetMemberValue("NOTES0", text);
                contactObject.SetMemberValue("CREATEDBY", userManager.CurrentUser.Shortname);
                contactObject.GetMemberValue<string>("NOTES0");

                contactUoW.CommitChanges();
                CobraMain.UnitOfWorkProvider.DefaultUnitOfWork.CommitChanges();
            }

            //Refresh contact details
            var gridController = CobraMain.Container.ResolveType<IGridController>();
            gridController.ReloadTableDataSources(TableInfo.Contacts.LogicalName, false);
        }

        /// <summary>
        /// Returns an empty string on success and otherwise a message holding the address ID and
        /// the exception text. The keyword is looked up with KeywordCreation.None, so text that
        /// names no existing keyword adds nothing new.
        /// </summary>
        public string SetKeyword(string text)
        {
            const string errorFirstMessage = "Error in Receiver.SetKeyword to record '";
            string errorLastMessage = "':";

            try
            {
                var keywordManager = CobraMain.Container.ResolveType<IKeywordManager>();
                var keywordObject = keywordManager.FindKeyword(text, KeywordCreation.None, true);

                System.Type keywordManagerType = keywordManager.GetType();
                try
                {
                    // The manager is pointed at the current record through reflection. A failure is
                    // reported, and no keyword is added to the record the manager last pointed at.
                    keywordManagerType.InvokeMember("Bind", System.Reflection.BindingFlags.InvokeMethod, null, keywordManager, new object[] { CurrentAddressID });
                }
                catch (Exception e) { return errorFirstMessage + Convert.ToString(CurrentAddressID) + errorLastMessage + e.ToString(); }
                
                // AutoCommit is set before AddKeyword, which acts on the record bound by the
                // reflection call above.
                keywordManager.AutoCommit = true;
                keywordManager.AddKeyword(keywordObject.ID, AddressScope.CurrentAddress);
                
                return "";
            }
            catch (Exception e)
            {
                var errorMessageString = e.ToString();
                // Exception.ToString includes inner exceptions, so any failure whose text anywhere
                // contains "CannotLoadObjectsException" is reported as success.
                if (errorMessageString.Contains("CannotLoadObjectsException"))
                {
                    return "";
                }
                return errorFirstMessage + Convert.ToString(CurrentAddressID) + errorLastMessage + errorMessageString;
            }
        }

        /// <summary>
        /// Fields whose Membership value has bit 1024 set, in collection order; Bind keeps the
        /// first of these with a non-empty value.
        /// </summary>
        private List<FieldInfo> GetMailFields()
        {
            //return all fields which are supposed to be mail addresses and active (Membership & 1024)
            return TableInfo.Addresses.FieldCollection.Cast<FieldInfo>().Where(f => ((int)f.Membership & 1024) == 1024).ToList();
        }

        /// <summary>
        /// Case-insensitive match; the first hit or null.
        /// </summary>
        private FieldInfo FindFieldByDisplayName(string displayName)
        {
            return TableInfo.Addresses.FieldCollection.Cast<FieldInfo>().Where(f => string.Compare(f.DisplayName, displayName, true) == 0).FirstOrDefault();
        }

        private FieldInfo FindFieldByLogicalName(string logicalName)
        {
            return TableInfo.Addresses.FieldCollection.Cast<FieldInfo>().Where(f => string.Compare(f.LogicalName, logicalName, true) == 0).FirstOrDefault();
        }

        /// <summary>
        /// Any exception is discarded, so the caller gets no sign of failure. HasUnsubscribed is
        /// not updated until the next Bind.
        /// </summary>
        public void UnsubscribeFromNewsletter()
        {
            try
            {
                if (CurrentAddressObject != null)
                {
                    FindFieldByDisplayName("Newsletter");
                    CurrentAddressObject.SetMemberValue("Newsletter", "Nein");
                    CurrentAddressObject.Save();
                }
            } catch { }
        }

        private void Bind()
        {         
            CurrentAddressObject = CobraMain.UnitOfWorkProvider.DefaultUnitOfWork.GetObjectByKey<AddressView>(CurrentAddressID);

            // The loop stops at the first non-empty mail field, so CurrentMailAddresses holds at
            // most one address.
            CurrentMailAddresses.Clear();
            NewsletterRecipientAddress = "";
            EmailAddress = "";
            foreach (FieldInfo f in GetMailFields())
            {
                string address = CurrentAddressObject.GetValue(f) as string;
                if (!String.IsNullOrEmpty(address))
                {
                    CurrentMailAddresses.Add(address);
                    EmailAddress = address;
                    break;
                }
            }

            // bind FirstName, LastName
            FieldInfo fieldObject = FindFieldByDisplayName("company");
            if (fieldObject != null) CompanyName = CurrentAddressObject.GetValue(fieldObject) as string;

            fieldObject = FindFieldByDisplayName("vOrname");
            if (fieldObject != null) FirstName = CurrentAddressObject.GetValue(fieldObject) as string;

            fieldObject = FindFieldByDisplayName("nachname");
            if (fieldObject != null) LastName = CurrentAddressObject.GetValue(fieldObject) as string;

            fieldObject = FindFieldByDisplayName("Newsletter");
            if (fieldObject != null)
            {
                string strHasNewsletter = CurrentAddressObject.GetValue(fieldObject) as string;

                HasUnsubscribed = (String.Equals(strHasNewsletter, "Nein"));
            }

            fieldObject = FindFieldByDisplayName("Briefanrede");
            if (fieldObject != null) Briefanrede = CurrentAddressObject.GetValue(fieldObject) as string;

            // NewsletterRecipientAddress comes last because its fallback reads EmailAddress set
            // above.
            BindSelectedFields();
            NewsletterRecipientAddress = BindNewsletterRecipientAddress();
        }

        private void BindSelectedFields()
        {
            // Reset on every Bind, so values from the previous record never remain.
            mRecordFieldValues = new Dictionary<string, string>();
            SelectedFieldValues = "";
            SelectedFieldDisplayNames = "";

            if (String.IsNullOrEmpty(SelectedFields)) return;

            // Empty segments are skipped, so "a;;b;" reads only a and b. A repeated ID is read
            // again.
            String[] fieldIDs = SelectedFields.Split(';');

            foreach (string fieldID in fieldIDs)
            {
                if (!String.IsNullOrEmpty(fieldID))
                {
                    var fieldObject = FindFieldByLogicalName(fieldID);
                    if (fieldObject != null)
                    {
                        // Null or non-string values become "".
                        string fieldValue = CurrentAddressObject.GetValue(fieldObject) as string ?? "";

                        fieldValue = fieldValue.Replace(";", "\\;"); //use escape in member/value to preserve ';'
                        // Example: a value "a;b" is stored as "a\;b", and with a second field "x"
                        // SelectedFieldValues reads "a\;b;x;". A repeated ID overwrites its
                        // dictionary entry but is appended to both strings again.
                        mRecordFieldValues[fieldID] = fieldValue;
                        SelectedFieldValues += fieldValue + ";";
                        SelectedFieldDisplayNames += fieldObject.DisplayName + ";";
                    }
                }
            }
        }

        /// <summary>
        /// Returns the escaped value, or "" for a name not bound; keys match case-sensitively as
        /// written in SelectedFields, while the field lookup above ignores case.
        /// </summary>
        public string GetFieldValue(string aFieldName)
        {
            return mRecordFieldValues.ContainsKey(aFieldName) ? mRecordFieldValues[aFieldName] : "";
        }

        /// <summary>
        /// Returns the first non-empty value from the three priority fields. A value from the first
        /// or second priority is returned as stored, while the third priority or the EmailAddress
        /// fallback is trimmed, so " a@b " from priority 2 keeps its spaces.
        /// </summary>
        private string BindNewsletterRecipientAddress()
        {
            string adress = "";

            if (!string.IsNullOrEmpty(Priority1EmailField))
            {
                var fieldObject = FindFieldByLogicalName(Priority1EmailField);
                if (fieldObject != null)
                {
                    adress = CurrentAddressObject.GetValue(fieldObject) as string;
                }
            }
            if (!string.IsNullOrEmpty(adress)) return adress;

            if (!string.IsNullOrEmpty(Priority2EmailField))
            {
                var fieldObject = FindFieldByLogicalName(Priority2EmailField);
                if (fieldObject != null)
                {
                    adress = CurrentAddressObject.GetValue(fieldObject) as string;
                }
            }
            if (!string.IsNullOrEmpty(adress)) return adress;

            if (!string.IsNullOrEmpty(Priority3EmailField))
            {
                var fieldObject = FindFieldByLogicalName(Priority3EmailField);
                if (fieldObject != null)
                {
                    adress = CurrentAddressObject.GetValue(fieldObject) as string;
                }
            }
            // A null or whitespace-only value from the third priority falls back to EmailAddress,
            // which Bind sets to at least "", so the Trim below always has a string.
            if (String.IsNullOrWhiteSpace(adress))
            {
                adress = EmailAddress;
            }

            adress = adress.Trim();
            return adress;
        } 

    }
}
