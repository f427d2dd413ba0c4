/*
 * A user control that starts a new quote from a contact, either by picking an existing contact
 * through an embedded search or by adding a new one. The host must set ProgrammingPoints and
 * Quote, then AppObject once the control is on its form. The AppObject setter configures the
 * search control and subscribes the two handlers. The handlers write the chosen contact into the
 * quote's clientinfo and close the parent form through its DialogResult. That is OK to go on with
 * a new quote, or Cancel after existing quotes are passed to OpenQuote. Most other INewQuote
 * members ignore their values or return fixed results.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.INewQuote;
using ZALDETIA.CenterpointUI;
using ZALDETIA.Contacts;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.User;
using ZALDETIA.IDataAccess;
using ZALDETIA.GeneralUI;
using ZALDETIA.AdvancedSearch;
namespace WeltaRia
{
    public class NewQuoteContactDriven : System.Windows.Forms.UserControl, ZALDETIA.INewQuote.INewQuote
    {
        private System.Windows.Forms.Panel panelMain;
        private ContactSearchWithResults contactSearchWithResults1;
        /// <summary>
        /// Source of config, user and data access for every handler and getter; it is null until
        /// AppObject is set, so reading QuoteName, ClientID or ApplicationPreferences before then
        /// throws a NullReferenceException.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
		/// <summary>
		/// The quote supplied by the host through Quote; both handlers write the chosen contact
		/// into its clientinfo, so it must be set before any contact is selected or added.
		/// </summary>
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        /// <summary>
        /// Together with m_iDrawHeight this fixes IdealSize at 768 by 450; nothing in the control
        /// changes these values.
        /// </summary>
        private int m_iDrawWidth = 768;
        private int m_iDrawHeight = 450;

        public NewQuoteContactDriven()
        {
            InitializeComponent();
        }
        
        #region INewQuote Members

        public clsApplicationObject AppObject
        {
            // Configures and wires the embedded search in one pass, so the search control needs no
            // setup of its own elsewhere.
            set
            {
                this.m_oAppObject = value;

				this.contactSearchWithResults1.AllowAppconfigSelectButtonNaming = true;

				this.contactSearchWithResults1.AppObject = value;
				this.contactSearchWithResults1.ShowCountryCode = this.m_oAppObject.AppConfig.ShowCountryCodeForContacts;
                this.contactSearchWithResults1.SelectButtonVisible = true;
                this.contactSearchWithResults1.DeleteButtonVisible = false;
                this.contactSearchWithResults1.EditButtonVisible = false;
                this.contactSearchWithResults1.AddButtonVisible = true;
                this.contactSearchWithResults1.AllowSearchMessage = true;
				this.contactSearchWithResults1.AddButtonName = "N&ew " + this.m_oAppObject.AppConfig.SystemNameContactSingular;
                // True only for a non-manufacturer user without the
                // UseClientSearchForExternalUsers right; both handlers recompute the same test as
                // checkExternal.
                this.contactSearchWithResults1.AllowSelectWithNoData =
                    !this.m_oAppObject.User.Manufacturer &&
                    !this.m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers");

                this.contactSearchWithResults1.ContactSelected += new ContactSearchWithResults.OnContactSelected(contactSearchWithResults1_ContactSelected);
                this.contactSearchWithResults1.AddNewContact += new ContactSearchWithResults.OnAddContact(contactSearchWithResults1_AddNewContact);
                // ParentForm is null until the control sits on a form, so the host must add the
                // control before setting AppObject.
                this.contactSearchWithResults1.SetDefaultButtons(ParentForm);
            }
        }

		/// <summary>
		/// Opens the add-contact dialog seeded with defaultData, then loads the saved record by its
		/// returned Guid; an empty Guid or a failed load leaves the quote unchanged and the parent
		/// form open.
		/// </summary>
		private void contactSearchWithResults1_AddNewContact(ClientsStruct defaultData)
		{
			Contacts.clsContacts oContacts = new Contacts.clsContacts(this.m_oProgrammingPoints, this.m_oAppObject);
            bool checkExternal = !this.m_oAppObject.User.Manufacturer && !this.m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers");
            Guid contactGuid = oContacts.Add(this.ParentForm.Icon, true, defaultData, "&New Quote...", 83, checkExternal);
			ClientsStruct NewContact = new ClientsStruct();
            if (contactGuid != System.Guid.Empty)
            {
                // NewContact is filled by ref; only a successful load replaces the quote's client
                // and closes the parent with OK, and the cast assumes the direct Parent is a Form.
                if (oContacts.Load(contactGuid, ref NewContact, true))
                {
                    this.m_oQuote.clientinfo = NewContact;
                    ((Form)this.Parent).DialogResult = DialogResult.OK;
                }
            }
		}
        
        /// <summary>
        /// An empty ID sets a blank client and closes with OK. Any other ID opens the contact in an
        /// edit dialog. If the dialog returns true, the contact is loaded and the user either
        /// starts a new quote or picks from that contact's existing quotes.
        /// </summary>
        private void contactSearchWithResults1_ContactSelected(System.Guid contactID)
        {
            if (contactID == System.Guid.Empty)
            {
                this.m_oQuote.clientinfo = new ClientsStruct();
                ((Form)this.Parent).DialogResult = DialogResult.OK;
            }
            else
            {
                bool checkExternal = !this.m_oAppObject.User.Manufacturer && !this.m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers");
                Contacts.clsContacts oContacts = new Contacts.clsContacts(this.m_oProgrammingPoints, this.m_oAppObject);
                string strCaption = "&Find " + this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps + "...";
                // When Edit returns false nothing further happens and the parent form stays open.
                if (oContacts.Edit(contactID, this.ParentForm.Icon, true, strCaption, false, 83, checkExternal))
                {
                    ClientsStruct SelectedContact = new ClientsStruct();
                    // If the load fails, clientinfo keeps its previous value but the flow still
                    // continues to the quote choice below.
                    if (oContacts.Load(contactID, ref SelectedContact, true))
                    {
                        this.m_oQuote.clientinfo = SelectedContact;
                    }

                    // CreateNewQuote is read from the same clsContacts instance after Edit has
                    // run, so it reflects the choice made in that dialog.
                    if (oContacts.CreateNewQuote)
                    {
                        ((Form)this.Parent).DialogResult = DialogResult.OK;
                    }
                    else
                    {
                        // The search form is preloaded with the contact's ID as a Client field and
                        // runs that search as soon as it loads.
                        FormQuoteSearch frm = new FormQuoteSearch(this.m_oAppObject.DataAccess, this.m_oAppObject, 
                                    this.m_oAppObject.User.Manufacturer, true, false, false, 
                                    true, checkExternal, true);
                        frm.AddSearchData(BaseAdvancedSearch.FieldNameType.Client, contactID.ToString());
                        frm.PerformSearchAtLoad = true;

                        // Any result other than OK, or OK with neither a new quote nor any
                        // selected quotes, leaves the parent form open.
                        if (frm.ShowDialog(this.ParentForm) == DialogResult.OK)
                        {
                            if (frm.NewQuoteSelected)
                            {
                                ((Form)this.Parent).DialogResult = DialogResult.OK;
                            }
                            else if (frm.QuoteGuids.Count > 0)
                            {
                                // The event is null when nothing subscribes; the parent still
                                // closes with Cancel, so without a subscriber the selected quotes
                                // are not opened.
                                if (this.OpenQuote != null)
                                {
                                    this.OpenQuote(frm.QuoteGuids, frm.ImportQuote, frm.UseQuoteCache, false);
                                }
                                ((Form)this.Parent).DialogResult = DialogResult.Cancel;
                            }
                        }
                    }
                }
            }
        }
        
        public AProgrammingPoints ProgrammingPoints
        {
            set { this.m_oProgrammingPoints = value; }
        }

        /// <summary>
        /// Always the configured default name; the setter discards the value.
        /// </summary>
        public string QuoteName
        {
            get { return this.m_oAppObject.AppConfig.DefaultQuoteName; }
            set { }
        }

        public bool LoadInitialList
        {
            set { }
        }

        public string ProjectName
        {
            get { return this.m_oAppObject.AppConfig.DefaultProjectName; }
            set {}
        }

        /// <summary>
        /// Recomputed on every read. A non-manufacturer user gets their ClientDefaultID if it is
        /// set and exists in the local database, otherwise whatever GetClientForUser returns. A
        /// manufacturer always gets Guid.Empty.
        /// </summary>
        public System.Guid ClientID
        {
            get
            {
                if (!this.m_oAppObject.User.Manufacturer)
                {
                    //check for default client, ensure it exists locally
                    if (this.m_oAppObject.User.ClientDefaultID != System.Guid.Empty &&
                        this.m_oAppObject.LocalDataAccess.DoesClientRecordExist(this.m_oAppObject.User.ClientDefaultID))
                    {
                        return this.m_oAppObject.User.ClientDefaultID;
                    }
                    else
                    {
                        return this.m_oAppObject.LocalDataAccess.GetClientForUser(this.m_oAppObject.User.UserID);
                    }
                }
                else
                {
                    return System.Guid.Empty;
                }
            }
            set {}
        }

        public System.Guid UserID
        {
            set { }
        }


        /// <summary>
        /// Always returns an empty string; the setter discards the value.
        /// </summary>
        public string QuoteHeaderDataXML
        {
            get
            {
                string strReturn = string.Empty;
                return strReturn;
            }
            set
            {
            }
        }

        public ArrayList Projects
        {
            set {}
        }

        public ZALDETIA.CommonLibrary.NameValue.NameGUIDList Clients
        {
            set {}
        }

        public string RemoteDBConnection
        {
            set {}
        }

        /// <summary>
        /// Built from the two fixed draw fields, so it is 768 by 450.
        /// </summary>
        public System.Drawing.Size IdealSize
        {
            get
            {
                return new Size(this.m_iDrawWidth, this.m_iDrawHeight);
            }
        }

        /// <summary>
        /// Reports no default button; the search control's buttons are set through
        /// SetDefaultButtons instead.
        /// </summary>
        public System.Windows.Forms.Button DefaultButton
        {
            get
            {
                return null;
            }
        }

        public bool CopyQuote
        {
            set
            {
            }
        }

        /// <summary>
        /// Always false, as is SkipUserDialog below.
        /// </summary>
        public bool UseLatestPK
        {
            get
            {
                return false;
            }
        }

        public bool Manufacturer
        {
            set { }
        }

        public bool CanAddClient
        {
            set { }
        }

        public bool LockProjectAndQuote
        {
            set {}
        }

        public ZALDETIA.IDataAccess.IDataAccess DataAccess
        {
            set {}
        }

        public ApplicationConfiguration.clsApplicationConfiguration AppConfig
        {
            set { }
        }

        public User.clsUser User
        {
            set { }
        }

        public Icon icon
        {
            set {}
        }

		public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
		{
            set { this.m_oQuote = value; }
            get { return this.m_oQuote; }
		}

        public ZALDETIA.ApplicationPrefs.ApplicationPrefs ApplicationPreferences
        {
            // Passes through the current user's preferences; assigned values are discarded.
            get { return this.m_oAppObject.User.ApplicationPreferences; }
            set { }
        }

        /// <summary>
        /// Each read creates a fresh, unchecked CheckBox that belongs to no form, so changes made
        /// to it are not kept between reads.
        /// </summary>
        public System.Windows.Forms.CheckBox chkDeletedCanceled
        {
            get
            {
                return new CheckBox();
            }
        }

        public bool SkipUserDialog
        {
            get { return false; }
        }

        /// <summary>
        /// Stored for the host; nothing in this control reads or writes it.
        /// </summary>
        public clsQuotation ParentQuote { get; set; }

        /// <summary>
        /// Raised only from the quote-search path of the contact-selected handler.
        /// </summary>
        public event ZALDETIA.INewQuote.OnOpenQuote OpenQuote;

        #endregion

        #region Designer generated code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Only managed components are released, and only when disposing is true; base.Dispose
            // always runs.
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NewQuoteContactDriven));
            this.panelMain = new System.Windows.Forms.Panel();
			this.contactSearchWithResults1 = new ZALDETIA.CenterpointUI.ContactSearchWithResults();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.contactSearchWithResults1);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // contactSearchWithResults1
            // 
			this.contactSearchWithResults1.Cursor = System.Windows.Forms.Cursors.Default;
			resources.ApplyResources(this.contactSearchWithResults1, "contactSearchWithResults1");
			this.contactSearchWithResults1.Name = "contactSearchWithResults1";
            // 
            // NewQuoteContactDriven
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Name = "NewQuoteContactDriven";
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

    }
}
