// clsContacts (used by 009 Form1, ContactUserControl, QuoteControl, QuoteBusinessLogic; 078 QuoteHeaderControl2,
// NewQuoteContactDriven, MasterControl): the contacts (clients) kept in the local database, with the edit form
// (frmContacts) for adding and editing one, and the sync with a shared contact database.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.Contacts
{
    public class clsContacts : IContactSyncable, IDisposable
    {
        private readonly AProgrammingPoints m_oProgrammingPoints;

        public clsContacts(AProgrammingPoints ProgrammingPoints)
        {
            m_oProgrammingPoints = ProgrammingPoints;
        }

        public clsContacts(AProgrammingPoints ProgrammingPoints, clsApplicationObject AppObject) : this(ProgrammingPoints)
        {
            ApplicationObject = AppObject;
        }

        public clsApplicationObject ApplicationObject { get; set; }

        /// <summary>The shared contact database the contacts sync with (empty: none).</summary>
        public string ContactSyncDBLocation { get; set; } = string.Empty;

        /// <summary>Set when the user closed the add/edit form with its extra ("New Quote") button.</summary>
        public bool CreateNewQuote { get; private set; }

        public bool Load(Guid ContactID, ref ClientsStruct Contact, bool ShowErrors)
        {
            try
            {
                Contact.ClientID = ContactID;
                ApplicationObject.LocalDataAccess.GetClientInfo(ref Contact);
                return true;
            }
            catch (Exception ex)
            {
                ShowError(ShowErrors, ex);
                return false;
            }
        }

        public bool Load(Guid ContactID, ref ClientsStruct Contact, bool ShowErrors, clsQuotation Quote)
        {
            return Load(ContactID, ref Contact, ShowErrors);
        }

        /// <summary>Adds the contact when it is new (no ID or not stored yet), else updates it; then syncs it to the shared
        /// contact database unless SaveLocalOnly.</summary>
        public bool Save(ref ClientsStruct Contact, bool ShowErrors, bool SaveLocalOnly)
        {
            try
            {
                if (Contact.ClientID == Guid.Empty || string.IsNullOrEmpty(ApplicationObject.LocalDataAccess.GetClientName(Contact.ClientID)))
                    ApplicationObject.LocalDataAccess.AddClient(ref Contact);
                else
                    ApplicationObject.LocalDataAccess.EditClient(ref Contact);
                return SaveLocalOnly || Sync(Contact, ShowErrors);
            }
            catch (Exception ex)
            {
                ShowError(ShowErrors, ex);
                return false;
            }
        }

        /// <summary>Stores the changes to an existing contact.</summary>
        public bool Edit(ref ClientsStruct Contact, bool ShowErrors, bool SaveLocalOnly)
        {
            try
            {
                ApplicationObject.LocalDataAccess.EditClient(ref Contact);
                return SaveLocalOnly || Sync(Contact, ShowErrors);
            }
            catch (Exception ex)
            {
                ShowError(ShowErrors, ex);
                return false;
            }
        }

        public bool Edit(Guid ContactID, Icon FormIcon, bool ShowErrors, bool SaveLocalOnly)
        {
            return Edit(ContactID, FormIcon, ShowErrors, null, SaveLocalOnly, 0, false);
        }

        /// <summary>Opens the contact in the edit form; OK (or the extra button, when ExtraButtonText is given) saves it.</summary>
        public bool Edit(Guid ContactID, Icon FormIcon, bool ShowErrors, string ExtraButtonText, bool SaveLocalOnly, int ExtraButtonWidth, bool CheckExternal)
        {
            ClientsStruct contact = new ClientsStruct();
            if (!Load(ContactID, ref contact, ShowErrors))
                return false;
            if (!ShowForm(FormIcon, ref contact, ExtraButtonText, ExtraButtonWidth))
                return false;
            return Save(ref contact, ShowErrors, SaveLocalOnly);
        }

        public Guid Add(Icon FormIcon, bool ShowErrors, ClientsStruct DefaultData)
        {
            return Add(FormIcon, ShowErrors, DefaultData, null, 0, false);
        }

        /// <summary>Opens the edit form on a new contact (filled from DefaultData); saved on OK. Returns its ID, or Guid.Empty
        /// when the user cancelled or the save failed.</summary>
        public Guid Add(Icon FormIcon, bool ShowErrors, ClientsStruct DefaultData, string ExtraButtonText, int ExtraButtonWidth, bool CheckExternal)
        {
            ClientsStruct contact = DefaultData != null ? new ClientsStruct(DefaultData, false) : new ClientsStruct();
            if (!ShowForm(FormIcon, ref contact, ExtraButtonText, ExtraButtonWidth))
                return Guid.Empty;
            return Save(ref contact, ShowErrors, false) ? contact.ClientID : Guid.Empty;
        }

        public bool Delete(Guid ContactID, bool ShowErrors)
        {
            try
            {
                return ApplicationObject.LocalDataAccess.DeleteClientsForUser(ApplicationObject.User.UserID, ApplicationObject.User.Manufacturer, ContactID);
            }
            catch (Exception ex)
            {
                ShowError(ShowErrors, ex);
                return false;
            }
        }

        public bool HaveContactName(string Name)
        {
            return ApplicationObject.LocalDataAccess.HaveContactName(Name);
        }

        public Guid GetContactID(string Name)
        {
            return ApplicationObject.LocalDataAccess.GetContactID(Name);
        }

        /// <summary>Saves each contact (ClientsStruct) of the list.</summary>
        public void ImportContacts(ArrayList Contacts)
        {
            foreach (object item in Contacts)
            {
                ClientsStruct contact = item as ClientsStruct;
                if (contact != null)
                    Save(ref contact, false, false);
            }
        }

        /// <summary>Sends the contacts changed since the last sync to the shared contact database, when there is one.</summary>
        public void PerformContactSync()
        {
            if (ApplicationObject == null || string.IsNullOrEmpty(ContactSyncDBLocation))
                return;
            string error;
            ApplicationObject.LocalDataAccess.SyncStaleContacts(ContactSyncDBLocation, out error);
        }

        public void Dispose()
        {
        }

        private bool Sync(ClientsStruct Contact, bool ShowErrors)
        {
            if (string.IsNullOrEmpty(ContactSyncDBLocation))
                return true;
            string error;
            bool ok = ApplicationObject.LocalDataAccess.SyncContact(Contact, ContactSyncDBLocation, out error);
            if (!ok && ShowErrors && !string.IsNullOrEmpty(error))
                MessageBox.Show(error);
            return ok;
        }

        private bool ShowForm(Icon FormIcon, ref ClientsStruct Contact, string ExtraButtonText, int ExtraButtonWidth)
        {
            CreateNewQuote = false;
            using (frmContacts form = new frmContacts(FormIcon, ApplicationObject.LocalDataAccess, ApplicationObject.User,
                       ApplicationObject.AppConfig.DiscountCodesVisible, false, ApplicationObject.AppConfig.SystemNameContactSingular,
                       ApplicationObject, m_oProgrammingPoints))
            {
                form.ContactsData = Contact;
                form.ExtraButtonText = ExtraButtonText;
                if (ExtraButtonWidth > 0)
                    form.ExtraButtonWidth = ExtraButtonWidth;
                if (form.ShowDialog() != DialogResult.OK)
                    return false;
                Contact = form.ContactsData;
                CreateNewQuote = form.ExtraButtonClicked;
                return true;
            }
        }

        private static void ShowError(bool ShowErrors, Exception ex)
        {
            if (ShowErrors)
                MessageBox.Show(ex.Message);
        }
    }
}
