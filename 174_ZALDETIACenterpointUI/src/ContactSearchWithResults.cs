/*
 * Wraps a contact search with a results list and Select, Next, Edit and Add buttons. When the
 * search control reports a search, OnSearchPerformed asks the application object's data access for
 * matching contacts, lists them with each contact's ID kept in its row, then selects the first row
 * or offers to add a new contact. UpdateButtons sets each button's enabled state and Select text
 * from the current selection and the two Allow flags, and runs after every change to them. The
 * buttons pass the selected ID, or the defaults taken from the search fields, to the host through
 * the events. AppObject must be set before any search runs.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// The contact search (ContactSearch) with its results below it and the buttons that act on a found contact:
    /// select, next (new quote workflow), edit and add. The search runs through the data access's contact search;
    /// the host handles what the buttons ask for through the events.
    /// </summary>
    public class ContactSearchWithResults : UserControl
    {
        /// <summary>
        /// Each delegate receives the contact ID, or the default data for a new contact, that the
        /// host should act on.
        /// </summary>
        public delegate void OnContactSelected(Guid contactID);
        public delegate void OnAddContact(ClientsStruct defaultData);
        public delegate void OnEditContact(Guid contactID);

        public event OnContactSelected ContactSelected;
        /// <summary>
        /// Next shares Select's signature and, like Select, can pass Guid.Empty when
        /// AllowSelectWithNoData lets it be pressed with no row chosen.
        /// </summary>
        public event OnContactSelected NextButtonClicked;
        public event OnAddContact AddNewContact;
        public event OnEditContact EditExistingContact;

        private ContactSearch contactSearch;
        private ListView listViewResults;
        private FlowLayoutPanel panelButtons;
        private Button buttonSelect;
        private Button buttonNext;
        private Button buttonEdit;
        private Button buttonAdd;
        private clsApplicationObject m_oAppObject;
        private bool m_bNewQuoteWorkflowMode;
        private bool m_bAllowSelectWithNoData;
        private bool m_bAllowAppconfigSelectButtonNaming;

        public ContactSearchWithResults()
        {
            contactSearch = new ContactSearch();
            listViewResults = new ListView();
            panelButtons = new FlowLayoutPanel();
            buttonSelect = new Button { Text = "&Select", AutoSize = true };
            buttonNext = new Button { Text = "&Next", AutoSize = true, Visible = false };
            buttonEdit = new Button { Text = "&Edit", AutoSize = true };
            buttonAdd = new Button { Text = "&Add", AutoSize = true };
            // Layout is suspended while the child controls are built, and ResumeLayout(true) lays
            // them out once at the end.
            SuspendLayout();
            contactSearch.Dock = DockStyle.Top;
            contactSearch.SearchPerformed += new ContactSearch.OnSearchPerformed(OnSearchPerformed);
            contactSearch.ClearResults += new ContactSearch.OnClearResults(OnClearResults);
            listViewResults.Dock = DockStyle.Fill;
            listViewResults.View = View.Details;
            listViewResults.FullRowSelect = true;
            listViewResults.MultiSelect = false;
            listViewResults.HideSelection = false;
            foreach (string column in new string[] { "Name", "Address", "City", "State", "Zip", "Phone" })
                listViewResults.Columns.Add(column, 100);
            listViewResults.SelectedIndexChanged += (s, e) => UpdateButtons();
            // A double-click acts as Select only when the Select button is shown and a row with an
            // ID is chosen.
            listViewResults.DoubleClick += (s, e) => { if (buttonSelect.Visible && SelectedContactID != Guid.Empty) buttonSelect.PerformClick(); };
            panelButtons.Dock = DockStyle.Bottom;
            panelButtons.FlowDirection = FlowDirection.RightToLeft;
            panelButtons.AutoSize = true;
            panelButtons.Controls.AddRange(new Control[] { buttonSelect, buttonNext, buttonEdit, buttonAdd });
            // Select itself does not check the ID; UpdateButtons enables it only when a row is
            // chosen or AllowSelectWithNoData is set.
            buttonSelect.Click += (s, e) => { if (ContactSelected != null) ContactSelected(SelectedContactID); };
            buttonNext.Click += (s, e) => { if (NextButtonClicked != null) NextButtonClicked(SelectedContactID); };
            // Edit never raises its event for Guid.Empty, even if the button is clicked while no
            // row is chosen.
            buttonEdit.Click += (s, e) => { if (EditExistingContact != null && SelectedContactID != Guid.Empty) EditExistingContact(SelectedContactID); };
            buttonAdd.Click += (s, e) => RaiseAddNewContact();
            // Later-added controls dock first, so the search claims the top and the buttons the
            // bottom before the list fills what remains.
            Controls.Add(listViewResults);
            Controls.Add(panelButtons);
            Controls.Add(contactSearch);
            ResumeLayout(true);
            // With no rows yet, this leaves Select, Next and Edit disabled unless
            // AllowSelectWithNoData is set.
            UpdateButtons();
        }

        public clsApplicationObject AppObject
        {
            set
            {
                m_oAppObject = value;
                // The search control gets the same application object it needs for its own work.
                contactSearch.AppObject = value;
                UpdateButtons();
            }
        }

        public bool ShowCountryCode { set { contactSearch.ShowCountryCode = value; } }
        public bool AllowSearchMessage { set { contactSearch.AllowSearchMessage = value; } }
        public bool ShowEditSearchMessage { set { contactSearch.ShowEditSearchMessage = value; } }

        /// <summary>In the new quote workflow the Next button goes on with the chosen contact.</summary>
        public bool NewQuoteWorkflowMode
        {
            // Next is shown only in the new quote workflow.
            set { m_bNewQuoteWorkflowMode = value; buttonNext.Visible = value; UpdateButtons(); }
        }

        public bool SelectButtonVisible { set { buttonSelect.Visible = value; } }
        public bool EditButtonVisible { set { buttonEdit.Visible = value; } }
        public bool AddButtonVisible { set { buttonAdd.Visible = value; } }

        /// <summary>
        /// Kept for the hosts that set it: the data access offers no way to delete a contact, so there is no
        /// Delete button to show.
        /// </summary>
        public bool DeleteButtonVisible { set; private get; }

        public string AddButtonName { set { buttonAdd.Text = value; } }

        /// <summary>Select may be pressed with nothing chosen; the host then gets an empty ID.</summary>
        public bool AllowSelectWithNoData
        {
            set { m_bAllowSelectWithNoData = value; UpdateButtons(); }
        }

        /// <summary>The Select button takes its text from the configuration, one for no choice and one for a choice.</summary>
        public bool AllowAppconfigSelectButtonNaming
        {
            set { m_bAllowAppconfigSelectButtonNaming = value; UpdateButtons(); }
        }

        public void SetDefaultButtons(Form form)
        {
            // A null form is ignored.
            if (form != null)
                contactSearch.SetDefaultButtons(form);
        }

        public void PerformSearch(bool surpressUI)
        {
            contactSearch.PerformSearch(surpressUI);
        }

        public void SetFocusToFirstField()
        {
            contactSearch.SetFocusToFirstField();
        }

        private Guid SelectedContactID
        {
            // MultiSelect is off, so at most one row is selected. Its Tag holds the contact's
            // Guid, set in OnSearchPerformed. No selection gives Guid.Empty, which every button
            // check treats as no contact.
            get { return listViewResults.SelectedItems.Count > 0 ? (Guid)listViewResults.SelectedItems[0].Tag : Guid.Empty; }
        }

        private void OnSearchPerformed()
        {
            // m_oAppObject is used without a null check here. A null result list is treated like
            // an empty one.
            ClientsStructSearchResultList results = m_oAppObject.DataAccess.PerformContactSearch(contactSearch.SearchParameters);
            // BeginUpdate and EndUpdate keep the list from redrawing once for each added row.
            listViewResults.BeginUpdate();
            listViewResults.Items.Clear();
            if (results != null)
            {
                foreach (ClientsStructSearchResult contact in results)
                {
                    // Cells follow the column headers: name, address, city, state, postal code and
                    // phone, all from the ship-to fields.
                    ListViewItem item = new ListViewItem(new string[] { contact.ShipName, contact.ShipAddress1, contact.ShipCity,
                        contact.ShipState, contact.ShipPotalCode, contact.ShipPhone });
                    item.Tag = contact.ContactID;
                    listViewResults.Items.Add(item);
                }
            }
            listViewResults.EndUpdate();
            if (listViewResults.Items.Count > 0)
            {
                // Selecting the first row raises SelectedIndexChanged, which runs UpdateButtons
                // and so enables Select and Edit for it.
                listViewResults.Items[0].Selected = true;
            }
            else if (buttonAdd.Visible && MessageBox.Show(CenterpointUIResources.Strings.FoundThatMatchYourSearchCriteriaCreateNew, ParentForm == null ? string.Empty : ParentForm.Text,
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                // This is reached only when nothing matched, Add is shown, and the user answers
                // Yes. The dialog's caption is the parent form's title, or empty when there is no
                // parent form.
                RaiseAddNewContact();
            }
            // This still runs after no results or a declined offer, so the buttons match the
            // cleared list.
            UpdateButtons();
        }

        private void OnClearResults()
        {
            listViewResults.Items.Clear();
            UpdateButtons();
        }

        private void RaiseAddNewContact()
        {
            // With no subscriber nothing happens, and the search fields are not read.
            if (AddNewContact != null)
            {
                ClientsStruct defaultData = new ClientsStruct();
                // The search control copies what was typed into the new record, so the add form
                // starts from the search criteria.
                contactSearch.GetDefaultData(defaultData);
                AddNewContact(defaultData);
            }
        }

        private void UpdateButtons()
        {
            bool bHasSelection = SelectedContactID != Guid.Empty;
            // Example: with no row chosen and AllowSelectWithNoData false, Select, Next and Edit
            // are all disabled. With the flag set, Select and Next are enabled and Edit stays
            // disabled.
            buttonSelect.Enabled = bHasSelection || m_bAllowSelectWithNoData;
            buttonNext.Enabled = bHasSelection || m_bAllowSelectWithNoData;
            buttonEdit.Enabled = bHasSelection;
            // Without configuration naming, or before AppObject is set, Select keeps whatever text
            // it already has.
            if (m_bAllowAppconfigSelectButtonNaming && m_oAppObject != null)
            {
                buttonSelect.Text = bHasSelection ? m_oAppObject.AppConfig.ContactSearchWithResultsSelectButtonNameWithSelection
                    : m_oAppObject.AppConfig.ContactSearchWithResultsSelectButtonNameNoSelection;
            }
        }
    }
}
