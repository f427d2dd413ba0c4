/*
 * A dialog hosting ContactSearchWithResults for finding a contact. Add, edit and select events
 * from the control are forwarded through this form's own events so the owner can handle them. When
 * no ContactSelected subscriber exists, selecting records ContactID and closes with OK, while the
 * Next button records it and closes with Yes, so callers tell the two apart by DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Summary description for FormContactSearch.
    /// </summary>
    public class FormContactSearch : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// Stays Guid.Empty unless a selection closes the form or the caller assigns it; a
        /// selection forwarded to a ContactSelected subscriber does not set it.
        /// </summary>
        private Guid m_gContactID;
        private System.ComponentModel.IContainer components;
        private ContactSearchWithResults contactSearchWithResults1;


        public FormContactSearch(Icon icon, clsApplicationObject appObject, bool NewQuoteWorkflowMode)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);


            this.Icon = icon;
            this.contactSearchWithResults1.AppObject = appObject;
            this.contactSearchWithResults1.ShowCountryCode = appObject.AppConfig.ShowCountryCodeForContacts;
            this.contactSearchWithResults1.ContactSelected += new ContactSearchWithResults.OnContactSelected(contactSearchWithResults1_ContactSelected);
            this.contactSearchWithResults1.AddNewContact += new ContactSearchWithResults.OnAddContact(contactSearchWithResults1_AddNewContact);
            this.contactSearchWithResults1.EditExistingContact += new ContactSearchWithResults.OnEditContact(contactSearchWithResults1_EditExistingContact);
            this.contactSearchWithResults1.NextButtonClicked += new ContactSearchWithResults.OnContactSelected(contactSearchWithResults1_NextButtonClicked);
            // Lets the control assign this form's default buttons.
            this.contactSearchWithResults1.SetDefaultButtons(this);

            // The caption uses the configured singular contact name, such as a name followed by "
            // search".
            this.Text = appObject.AppConfig.SystemNameContactSingular + " search";

            this.contactSearchWithResults1.NewQuoteWorkflowMode = NewQuoteWorkflowMode;
        }

        /// <summary>
        /// Runs the first constructor with the new-quote workflow off, then sets which buttons and
        /// messages the control shows.
        /// </summary>
        public FormContactSearch(Icon icon, clsApplicationObject appObject, bool SelectVisible,
            bool DeleteVisible, bool EditVisible, bool AddVisible, bool allowSearchMessage, bool showEditSearchMessage)
            : this(icon, appObject, false)
        {
            this.contactSearchWithResults1.SelectButtonVisible = SelectVisible;
            this.contactSearchWithResults1.DeleteButtonVisible = DeleteVisible;
            this.contactSearchWithResults1.EditButtonVisible = EditVisible;
            this.contactSearchWithResults1.AddButtonVisible = AddVisible;
            this.contactSearchWithResults1.AllowSearchMessage = allowSearchMessage;
            this.contactSearchWithResults1.ShowEditSearchMessage = showEditSearchMessage;
        }

		public Guid ContactID
		{
			get	{ return m_gContactID; }
			set	{ m_gContactID = value; }	
		}

        public string AddButtonName
        {
            set { this.contactSearchWithResults1.AddButtonName = value; }
        }

        private void contactSearchWithResults1_EditExistingContact(Guid contactID)
        {
            // The search reruns only when a subscriber handled the edit, so the results show the
            // edited contact.
            if (EditExistingContact != null)
            {
                EditExistingContact(contactID);
                this.contactSearchWithResults1.PerformSearch(true);
            }
        }

        private void contactSearchWithResults1_AddNewContact(ClientsStruct defaultData)
        {
            if (AddNewContact != null)
            {
                // The form is passed along so the handler can use it, for instance as the owner of
                // another dialog.
                AddNewContact(this, defaultData);
            }
        }

        private void contactSearchWithResults1_ContactSelected(Guid contactID)
        {
            // With a subscriber the form stays open and ContactID is left unchanged; without one
            // it closes with OK.
            if (ContactSelected != null)
            {
                ContactSelected(contactID);
            }
            else
            {
                m_gContactID = contactID;
                this.DialogResult = DialogResult.OK;                
            }
        }

        private void contactSearchWithResults1_NextButtonClicked(Guid contactID)
        {
            m_gContactID = contactID;
            // Yes, rather than OK, marks that the user pressed Next.
            this.DialogResult = DialogResult.Yes;
        }

        public delegate void OnAddContact(FormContactSearch owner, ClientsStruct defaultData);
        public delegate void OnContactSelected(Guid contactID);
        public delegate void OnEditContact(Guid contactID);
        /// <summary>
        /// Raised with this form and the control's default data when the user asks to add a
        /// contact.
        /// </summary>
        public event OnAddContact AddNewContact;
        /// <summary>
        /// Subscribing changes selection behaviour: the form no longer closes on its own when a
        /// contact is chosen.
        /// </summary>
        public event OnContactSelected ContactSelected;
        public event OnEditContact EditExistingContact;

        private void FormContactSearch_Load(object sender, EventArgs e)
        {
            // Puts focus in the first search field when the dialog opens.
            this.contactSearchWithResults1.SetFocusToFirstField();
		}

        #region Windows Form Designer generated code
        protected override void Dispose( bool disposing )
        {
            // Releases the designer container only during explicit disposal.
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormContactSearch));
            this.contactSearchWithResults1 = new ZALDETIA.CenterpointUI.ContactSearchWithResults();
            this.SuspendLayout();
            // 
            // contactSearchWithResults1
            // 
            resources.ApplyResources(this.contactSearchWithResults1, "contactSearchWithResults1");
            this.contactSearchWithResults1.Name = "contactSearchWithResults1";
            // 
            // FormContactSearch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.contactSearchWithResults1);
            this.Name = "FormContactSearch";
            this.Load += new System.EventHandler(this.FormContactSearch_Load);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
