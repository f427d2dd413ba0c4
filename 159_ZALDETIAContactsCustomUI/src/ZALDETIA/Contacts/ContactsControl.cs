// ContactsControl, used by 078 QuoteHeaderControl2 (the quote's customer panel): the quote's contact in tabs (general,
// shipping, billing, job info, comment). Typing marks the quote dirty and reports the field; Find/Edit buttons raise
// FindContactClicked/EditContactClicked for the header to handle.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Regions;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.Contacts
{
    /// <summary>
    /// Edits a quote's contact in tabs: the general, shipping, billing and job info tabs each hold
    /// a ContactFieldsPanel that maps ClientsStruct property names to text boxes by reflection, and
    /// a fifth tab holds a free comment box. Setting ContactsData fills every box with m_bLoading
    /// raised so those fills are not reported; reading it writes the trimmed texts back into the
    /// same contact object. Each user edit goes through FieldChanged, which raises
    /// ContactFieldChanged and then QuoteSetDirty. A tab is hidden by removing its page and shown
    /// again at the place its fixed order gives it; the Find and Edit buttons only raise events.
    /// </summary>
    public class ContactsControl : UserControl
    {
        public delegate void OnContactFieldChanged(string FieldName, string NewValue);
        public delegate void OnSetRequiredDataValue(RequiredDataFieldName FieldName, string Value);
        public delegate void OnQuoteSetDirty();

        /// <summary>Where the control sits (the header's customer panel or its sales category panel).</summary>
        public enum ControlLocation
        {
            HeaderOnQuoteCustomer,
            HeaderOnSalesCategory
        }

        public event OnQuoteSetDirty QuoteSetDirty;
        public event OnContactFieldChanged ContactFieldChanged;
        public event OnSetRequiredDataValue SetRequiredDataValue;
        public event EventHandler FindContactClicked;
        public event EventHandler EditContactClicked;

        private readonly TabControl m_oTabs = new TabControl { Dock = DockStyle.Fill };
        /// <summary>
        /// The pages stay in these fields while removed from the tab control, so Show can insert
        /// them again.
        /// </summary>
        private readonly TabPage m_tabGeneral = new TabPage("General"), m_tabShipping = new TabPage("Shipping"), m_tabBilling = new TabPage("Billing"),
            m_tabJobInfo = new TabPage("Job Info"), m_tabComment = new TabPage("Comment");
        /// <summary>
        /// ShippingAddressPanel derives from ContactFieldsPanel, so all four panels are walked as
        /// one array in ReadOnly and ContactsData.
        /// </summary>
        private readonly ContactFieldsPanel m_oGeneral, m_oBilling, m_oJobInfo;
        private readonly ShippingAddressPanel m_oShipping;
        private readonly TextBox m_txtComment = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };
        /// <summary>
        /// Hidden until CreateContactCheckVisible is set; every panel reads and writes this one
        /// check box through CreateContactChecked.
        /// </summary>
        private readonly CheckBox m_chkCreateContact = new CheckBox { Text = "Create contact", AutoSize = true, Visible = false };
        private readonly CheckBox m_chkUseContactData = new CheckBox { Text = "Use contact data", AutoSize = true };
        /// <summary>
        /// The object last given to ContactsData; reading ContactsData writes the box texts into
        /// it, so the caller's object is changed in place.
        /// </summary>
        private ClientsStruct m_oContact;
        /// <summary>
        /// True while the control fills boxes itself; FieldChanged ignores the TextChanged events
        /// raised meanwhile.
        /// </summary>
        private bool m_bLoading;
        private bool m_bReadOnly;

        public ContactsControl()
        {
            // Each name must be a string property of ClientsStruct: Show and Store look it up by
            // reflection, and a name with no such property makes them throw.
            m_oGeneral = new ContactFieldsPanel(this, new[] { "ShipName", "ShipFirstName", "ShipLastName", "ShipPhone", "ShipMobilePhone", "ShipFax", "ShipEmail" });
            m_oShipping = new ShippingAddressPanel(this, new[] { "ShipAddr1", "ShipAddr2", "ShipCity", "ShipState", "ShipZip" });
            m_oBilling = new ContactFieldsPanel(this, new[] { "BillName", "BillAddr1", "BillAddr2", "BillCity", "BillState", "BillZip", "BillPhone" });
            m_oJobInfo = new ContactFieldsPanel(this, new[] { "JobName", "JobAddress", "JobCity", "JobState", "JobZip", "JobPhone", "JobEmail", "JobInfo" });
            m_tabGeneral.Controls.Add(m_oGeneral);
            m_tabShipping.Controls.Add(m_oShipping);
            m_tabBilling.Controls.Add(m_oBilling);
            m_tabJobInfo.Controls.Add(m_oJobInfo);
            m_tabComment.Controls.Add(m_txtComment);
            // Comment edits are reported under the field name "Comment".
            m_txtComment.TextChanged += (s, e) => FieldChanged("Comment", m_txtComment.Text);
            m_oTabs.TabPages.AddRange(new[] { m_tabGeneral, m_tabShipping, m_tabBilling, m_tabJobInfo, m_tabComment });

            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 30 };
            Button btnFind = new Button { Text = "Find...", AutoSize = true };
            Button btnEdit = new Button { Text = "Edit...", AutoSize = true };
            // The buttons only raise their events, with this control as sender; with no handler
            // nothing happens.
            btnFind.Click += (s, e) => { if (FindContactClicked != null) FindContactClicked(this, e); };
            btnEdit.Click += (s, e) => { if (EditContactClicked != null) EditContactClicked(this, e); };
            buttons.Controls.AddRange(new Control[] { btnFind, btnEdit, m_chkCreateContact, m_chkUseContactData });
            // The button row is added last, so WinForms docks it first at the top and the tab
            // control fills the space left below it.
            Controls.Add(m_oTabs);
            Controls.Add(buttons);
        }

        public ControlLocation FENMEROLocation { get; set; }
        public Action<bool> EnableJobInfo { get; set; }
        public clsApplicationObject AppObject { get; set; }
        public clsQuotation Quote { get; set; }
        public ClientsStruct ProjectOwner { get; set; }
        public AProgrammingPoints ProgrammingPoints { get; set; }
        public OnCalculateSetupCharges CalculateSetupCharges { get; set; }
        public OnRefreshSetupCharges RefreshSetupCharges { get; set; }
        public bool ContactAdded { get; set; }
        public bool NewQuoteWorkflowMode { get; set; }
        public bool ClientsVisible { get; set; }
        public bool PreferencesVisible { get; set; }

        public ContactFieldsPanel GeneralControl { get { return m_oGeneral; } }
        public Control BillingControl { get { return m_oBilling; } }
        public ContactFieldsPanel JobInfoControl { get { return m_oJobInfo; } }
        public ShippingAddressPanel ShippingControl { get { return m_oShipping; } }

        /// <summary>
        /// The getters test whether the page is in the tab control; the number passed to Show is
        /// the page's fixed position, 0 for General through 4 for Comment.
        /// </summary>
        public bool GeneralVisible { get { return Shown(m_tabGeneral); } set { Show(m_tabGeneral, value, 0); } }
        public bool ShippingVisible { get { return Shown(m_tabShipping); } set { Show(m_tabShipping, value, 1); } }
        public bool BillingVisible { get { return Shown(m_tabBilling); } set { Show(m_tabBilling, value, 2); } }
        public bool JobInfoVisible { get { return Shown(m_tabJobInfo); } set { Show(m_tabJobInfo, value, 3); } }
        public bool CommentVisible { get { return Shown(m_tabComment); } set { Show(m_tabComment, value, 4); } }

        public bool CreateContactCheckVisible { get { return m_chkCreateContact.Visible; } set { m_chkCreateContact.Visible = value; } }
        public bool UseContactDataChecked { get { return m_chkUseContactData.Checked; } set { m_chkUseContactData.Checked = value; } }
        internal bool CreateContactChecked { get { return m_chkCreateContact.Checked; } set { m_chkCreateContact.Checked = value; } }

        public bool ReadOnly
        {
            get { return m_bReadOnly; }
            set
            {
                // Only the text boxes turn read-only; the buttons and check boxes stay usable.
                m_bReadOnly = value;
                foreach (ContactFieldsPanel panel in new ContactFieldsPanel[] { m_oGeneral, m_oShipping, m_oBilling, m_oJobInfo })
                    panel.SetReadOnly(value);
                m_txtComment.ReadOnly = value;
            }
        }

        /// <summary>The contact shown; null clears the fields.</summary>
        public ClientsStruct ContactsData
        {
            get
            {
                // Null when no contact was set; otherwise the panel texts are stored trimmed,
                // while the comment is stored as typed.
                if (m_oContact == null)
                    return null;
                foreach (ContactFieldsPanel panel in new ContactFieldsPanel[] { m_oGeneral, m_oShipping, m_oBilling, m_oJobInfo })
                    panel.Store(m_oContact);
                m_oContact.Comment = m_txtComment.Text;
                return m_oContact;
            }
            set
            {
                // A null contact clears every box and the comment; the loading flag stops these
                // fills from reaching ContactFieldChanged or QuoteSetDirty.
                m_bLoading = true;
                m_oContact = value;
                foreach (ContactFieldsPanel panel in new ContactFieldsPanel[] { m_oGeneral, m_oShipping, m_oBilling, m_oJobInfo })
                    panel.Show(value);
                m_txtComment.Text = value == null ? string.Empty : value.Comment;
                m_bLoading = false;
            }
        }

        /// <summary>A contact needs a name.</summary>
        public bool ValidateSave(QuoteHeaderErrorList Errors)
        {
            // With no contact loaded the check passes; otherwise a ShipName of only spaces trims
            // to empty and fails.
            return m_oContact == null || !string.IsNullOrEmpty(m_oGeneral.Value("ShipName"));
        }

        public void ResetConfigurations()
        {
            // Every removed tab is inserted again at its fixed place.
            GeneralVisible = ShippingVisible = BillingVisible = JobInfoVisible = CommentVisible = true;
        }

        public bool HasJobInfoData()
        {
            return m_oJobInfo.HasData();
        }

        public bool HasCommentData()
        {
            // A comment of only whitespace counts as empty.
            return !string.IsNullOrEmpty(m_txtComment.Text.Trim());
        }

        // Shows a contact in one panel; without reportChanges the field edits it makes are not reported (nor mark the quote dirty).
        internal void ShowInPanel(ContactFieldsPanel panel, ClientsStruct contact, bool reportChanges)
        {
            // The previous flag is saved and restored, so a call made during a load does not end
            // that load early; reportChanges false suppresses reports only for this panel's fill.
            bool loading = m_bLoading;
            m_bLoading = loading || !reportChanges;
            panel.Show(contact);
            m_bLoading = loading;
        }

        internal void FieldChanged(string FieldName, string NewValue)
        {
            // Edits made while loading are neither reported nor mark the quote dirty.
            if (m_bLoading)
                return;
            if (ContactFieldChanged != null)
                ContactFieldChanged(FieldName, NewValue);
            if (QuoteSetDirty != null)
                QuoteSetDirty();
        }

        private bool Shown(TabPage page)
        {
            return m_oTabs.TabPages.Contains(page);
        }

        private void Show(TabPage page, bool visible, int order)
        {
            // Asking for the state the page already has does nothing, so a shown page is never
            // inserted twice.
            if (visible == Shown(page))
                return;
            if (!visible)
            {
                m_oTabs.TabPages.Remove(page);
                return;
            }
            // The index is the number of pages before this one in the fixed order that are shown.
            // Example: with Shipping and Billing hidden, showing Comment (4) counts General and
            // Job Info, gives 2, and puts Comment after Job Info.
            int index = 0;
            TabPage[] all = { m_tabGeneral, m_tabShipping, m_tabBilling, m_tabJobInfo, m_tabComment };
            for (int i = 0; i < order; i++)
                if (Shown(all[i]))
                    index++;
            m_oTabs.TabPages.Insert(index, page);
        }
    }

    /// <summary>A column of labelled text boxes, one per ClientsStruct property named.</summary>
    public class ContactFieldsPanel : TableLayoutPanel
    {
        private readonly ContactsControl m_oOwner;
        private readonly Dictionary<string, TextBox> m_oBoxes = new Dictionary<string, TextBox>();

        /// <summary>
        /// Two columns, an auto-sized label then a box taking the rest; each field adds a label and
        /// its box in that order, so they fill one row. Each box's TextChanged reports its own
        /// field name to the owner.
        /// </summary>
        internal ContactFieldsPanel(ContactsControl owner, string[] fields)
        {
            m_oOwner = owner;
            Dock = DockStyle.Fill;
            ColumnCount = 2;
            AutoScroll = true;
            ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            foreach (string field in fields)
            {
                TextBox box = new TextBox { Dock = DockStyle.Fill };
                string name = field;
                box.TextChanged += (s, e) => m_oOwner.FieldChanged(name, box.Text);
                m_oBoxes[field] = box;
                Controls.Add(new Label { Text = field, AutoSize = true, Anchor = AnchorStyles.Left });
                Controls.Add(box);
            }
        }

        // 009's QuoteControl sets and reads "create contact" on the panel shown; the panels share the control's one check box.
        public bool CreateContactChecked { get { return m_oOwner.CreateContactChecked; } set { m_oOwner.CreateContactChecked = value; } }

        internal string Value(string field)
        {
            TextBox box;
            // An unknown field gives an empty string; a known one gives its trimmed text.
            return m_oBoxes.TryGetValue(field, out box) ? box.Text.Trim() : string.Empty;
        }

        internal bool HasData()
        {
            // True when any box holds more than whitespace.
            foreach (TextBox box in m_oBoxes.Values)
                if (box.Text.Trim().Length > 0)
                    return true;
            return false;
        }

        internal void SetReadOnly(bool readOnly)
        {
            foreach (TextBox box in m_oBoxes.Values)
                box.ReadOnly = readOnly;
        }

        // 078's quote header after its setup: the fields are editable unless the contacts control is read-only.
        public void EvaluateFieldsEnabled()
        {
            // Follows the owner's ReadOnly setting at the time of the call.
            SetReadOnly(m_oOwner.ReadOnly);
        }

        // Writes the panel's fields into the given contact (078: the project owner's job info), made if there is none.
        public void SaveData(ref ClientsStruct contact)
        {
            // A null contact is replaced by a new one, which the ref hands back to the caller.
            if (contact == null)
                contact = new ClientsStruct();
            Store(contact);
        }

        internal void Show(ClientsStruct contact)
        {
            // A null contact, or a property that is null or not a string, shows as an empty box.
            foreach (KeyValuePair<string, TextBox> pair in m_oBoxes)
                pair.Value.Text = contact == null ? string.Empty : (typeof(ClientsStruct).GetProperty(pair.Key).GetValue(contact, null) as string) ?? string.Empty;
        }

        internal void Store(ClientsStruct contact)
        {
            // Writes each box's trimmed text into the property of the same name.
            foreach (KeyValuePair<string, TextBox> pair in m_oBoxes)
                typeof(ClientsStruct).GetProperty(pair.Key).SetValue(contact, pair.Value.Text.Trim(), null);
        }
    }

    /// <summary>The shipping address fields, with the custom UI region a custom check box may sit in (none here).</summary>
    public class ShippingAddressPanel : ContactFieldsPanel
    {
        private readonly ContactsControl m_oShippingOwner;

        internal ShippingAddressPanel(ContactsControl owner, string[] fields) : base(owner, fields)
        {
            // The base panel keeps its owner private, so this class holds its own reference to
            // reach ShowInPanel.
            m_oShippingOwner = owner;
        }

        public IRegionWrapper CustomCheckBoxRegion { get; set; }

        // 009 hides the shipping tab's check box panel when the general tab shows the check box; the one check box here
        // sits in the control's button row, so this only keeps the setting.
        public bool HideCheckBoxPanel { get; set; }

        public bool HasShippingAddress()
        {
            // True when any shipping address box holds more than whitespace.
            return HasData();
        }

        // Shows the contact's shipping address; 078 passes false, false when it fills the address from a contact it
        // just picked (the changes are neither reported nor mark the quote dirty).
        public void LoadData(ClientsStruct contact)
        {
            LoadData(contact, true, true);
        }

        public void LoadData(ClientsStruct contact, bool reportChanges, bool setDirty)
        {
            // The two flags are merged because FieldChanged reports a field and marks the quote
            // dirty together: LoadData(contact, false, true) still does both, and only false,
            // false does neither.
            m_oShippingOwner.ShowInPanel(this, contact, reportChanges || setDirty);
        }
    }
}
