/*
 * Lets the user assign managed users to quote print headers. The caller passes the header list,
 * the users that can be managed and an optional header to show first; the list is sorted by
 * RealName and bound to the combo box. Each header's RelatedUsers holds user IDs. Choosing a
 * header writes the shown assignments back into the previously shown header, then rebuilds the
 * assigned and available list views from the new one. Moving users between lists matches list
 * items to users by UserName, and closing writes the shown lists back and returns OK, with results
 * read through SelectedUserHeaders.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.GeneralUI
{
    public class FormAssignQuoteHeader : Form
    {
        #region Members

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/User_Management/User_Management_Form.htm";
        /// <summary>
        /// Same list object the caller passed in, so the sort and the edits to its headers are
        /// visible to the caller.
        /// </summary>
        private QuotePrintHeaderList m_lQuotePrintHeaders;
        private QuotePrintHeaderList m_lSelectedHeaders = new QuotePrintHeaderList();
        /// <summary>
        /// Holds the full user details; list items carry only display text, so the handlers look
        /// users up here by UserName.
        /// </summary>
        private UserDataMgtList m_lControllableUsers;
        /// <summary>
        /// Header whose users the list views currently show; CollectUsers writes into this one, not
        /// into the combo box selection.
        /// </summary>
        private QuotePrintHeader m_oShownHeader;

        private IContainer components;
        private Label lbQuoteHeader;
        private ComboBox cboQuoteHeader;
        private Label lbAvailableUsers;
        private Label lbAssignedUsers;
        private ListView lsbAvailableUsers;
        private ListView lsbAssignedUsers;
        private Button btnLessThan;
        private Button btnGreaterThan;
        private Button btnOK;
        private HelpProvider hpHelpProvider;
        private ColumnHeader AvailableUserName;
        private ColumnHeader AvailableFirstName;
        private ColumnHeader AvailableLastName;
        private ColumnHeader AvailableCompany;
        private ColumnHeader AssignedUserName;
        private ColumnHeader AssignedFirstName;
        private ColumnHeader AssignedLastName;
        private ColumnHeader AssignedCompnay;

        #endregion Members

        #region Properties

        /// <summary>
        /// Quote header list bound to the quote header combo box, including the users assigned to each header.
        /// </summary>
        public QuotePrintHeaderList SelectedUserHeaders
        {
            // Returns the list bound in the constructor, so its headers carry the RelatedUsers and
            // Update action set by CollectUsers.
            get { return cboQuoteHeader.DataSource as QuotePrintHeaderList; }
        }
        #endregion Properties

        #region Events

        /// <summary>
        /// Sorts the quote headers by name, shows them in the combo box and selects the header passed in.
        /// </summary>
        /// <param name="QuotePrintHeaders">Quote Headers to display to the user so they can be forwarded to specific managed user</param>
        /// <param name="ControllableUsers">List of users that can be managed</param>
        /// <param name="SelectedHeader">Header to select initially</param>
        public FormAssignQuoteHeader(QuotePrintHeaderList QuotePrintHeaders, UserDataMgtList ControllableUsers, QuotePrintHeader SelectedHeader)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_lQuotePrintHeaders = QuotePrintHeaders;
            m_lControllableUsers = ControllableUsers;

            // Sorts in place before binding, so headers named "B", "A" appear as "A", "B" in the
            // combo box and in the caller's list.
            m_lQuotePrintHeaders.Sort((p1, p2) => p1.RealName.CompareTo(p2.RealName));

            // Binding selects the first header, which runs the selection handler and fills both
            // list views while the form is not yet visible.
            this.cboQuoteHeader.DataSource = m_lQuotePrintHeaders;

            // The item must be an object from the bound list; choosing one other than the current
            // selection raises the handler again and refills the lists for it.
            if (SelectedHeader != null)
                cboQuoteHeader.SelectedItem = SelectedHeader;
        }

        /// <summary>
        /// OK button on close form.
        /// </summary>
        /// <param name="sender">button</param>
        /// <param name="e">click</param>
        private void btnOK_Click(object sender, EventArgs e)
        {

            // CloseDialog writes the shown assignments back before setting OK.
            this.CloseDialog();
        }

        /// <summary>
        /// Add users to header user list
        /// </summary>
        /// <param name="sender">button</param>
        /// <param name="e">click</param>
        private void btnGreaterThan_Click(object sender, EventArgs e)
        {

            // Selected users are gathered into a separate list first, so the available list is not
            // changed while its SelectedItems is being enumerated.
            List<UserDataMgt> oCurrentQuoteUsers = new List<UserDataMgt>();

            foreach (ListViewItem lvItem in lsbAvailableUsers.SelectedItems)
            {
                string sUserName = lvItem.Text;
                UserDataMgt cu = m_lControllableUsers.Find(p => p.UserName == sUserName);
                oCurrentQuoteUsers.Add(cu);
            }

            foreach (UserDataMgt cu in oCurrentQuoteUsers)
            {
                this.AddListBoxItem(lsbAssignedUsers, cu);

                foreach (ListViewItem lbItem in lsbAvailableUsers.Items)
                {
                    if (lbItem.Text == cu.UserName)
                    {
                        lsbAvailableUsers.Items.Remove(lbItem);
                    }
                }
            }

            // Moved items were appended at the end, so both lists are re-sorted by UserName.
            RefreshUsers();

        }

        /// <summary>
        /// Remove users from header user list
        /// </summary>
        /// <param name="sender">button</param>
        /// <param name="e">click</param>
        private void btnLessThan_Click(object sender, EventArgs e)
        {
            // Mirror of btnGreaterThan_Click with the two lists swapped.
            List<UserDataMgt> oCurrentQuoteUsers = new List<UserDataMgt>();

            foreach (ListViewItem lvItem in lsbAssignedUsers.SelectedItems)
            {
                string sUserName = lvItem.Text;
                UserDataMgt cu = m_lControllableUsers.Find(p => p.UserName == sUserName);
                oCurrentQuoteUsers.Add(cu);
            }

            foreach (UserDataMgt cu in oCurrentQuoteUsers)
            {
                this.AddListBoxItem(lsbAvailableUsers, cu);

                foreach (ListViewItem lbItem in lsbAssignedUsers.Items)
                {
                    if (lbItem.Text == cu.UserName)
                    {
                        lsbAssignedUsers.Items.Remove(lbItem);
                    }
                }
            }

            RefreshUsers();

        }

        /// <summary>
        /// Fills the assigned users with the users of the selected header and the available users with the remaining controllable users.
        /// </summary>
        /// <param name="sender">Combo box</param>
        /// <param name="e">Selection changed</param>
        private void cboQuoteHeader_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The as-cast gives null when nothing is selected, which leaves the lists as they are.
            QuotePrintHeader qph = this.cboQuoteHeader.SelectedItem as QuotePrintHeader;

            if (qph != null)
            {
                // Both lists are rebuilt from the header's stored users. A header with null
                // RelatedUsers starts with none assigned.
                if (qph.RelatedUsers == null)
                    qph.RelatedUsers = new List<Guid>();
                // The edits shown for the header being left are written back into it first.
                if (Visible)
                    CollectUsers();
                // Set only after CollectUsers, so the write-back goes to the header that was shown
                // and not to the newly chosen one.
                m_oShownHeader = qph;
                lsbAssignedUsers.Items.Clear();
                lsbAvailableUsers.Items.Clear();

                foreach (Guid userId in qph.RelatedUsers)
                {
                    if (m_lControllableUsers != null)
                    {
                        UserDataMgt cu = m_lControllableUsers.Find(p => p.UserID == userId);
                        if (cu != null)
                            if (lsbAssignedUsers.Items.Find(cu.UserName, true).Length == 0)
                                AddListBoxItem(lsbAssignedUsers, cu);
                    }
                }

                // The available list gets the controllable users whose IDs are not in
                // RelatedUsers, so the two lists split the users between them.
                foreach (UserDataMgt cu in m_lControllableUsers)
                {
                    if (!qph.RelatedUsers.Contains(cu.UserID))
                    {
                        if (lsbAvailableUsers.Items.Find(cu.UserName, true).Length == 0)
                            AddListBoxItem(lsbAvailableUsers, cu);
                    }
                }
            }
        }

        private void FormAssignQuoteHeader_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Closing from the title bar also writes the assignments back and sets DialogResult to
            // OK.
            this.CloseDialog();
        }
        #endregion Events

        #region Private methods

        /// <summary>
        /// Adds users to the current header list
        /// </summary>
        private void CollectUsers()
        {
            // Replaces the shown header's RelatedUsers with the IDs of the users now in the
            // assigned list; for example, assigned items "user1" and "user2" give their two IDs,
            // and a repeated user is added only once.
            QuotePrintHeader qph = m_oShownHeader;

            if (qph != null)
            {
                qph.RelatedUsers.Clear();

                foreach (ListViewItem lvItm in lsbAssignedUsers.Items)
                {
                    string sUserName = lvItm.Text;
                    UserDataMgt cu = m_lControllableUsers.Find(p => p.UserName == sUserName);
                    if (!qph.RelatedUsers.Contains(cu.UserID))
                        qph.RelatedUsers.Add(cu.UserID);
                }

                // The header is flagged for update whenever this runs, even if its assignments did
                // not change.
                qph.Action = QuotePrintHeaderAction.Update;
            }
        }

        /// <summary>
        /// Collect the users and close dialog box
        /// </summary>
        private void CloseDialog()
        {
            // Runs before Close so the caller sees the final assignments once the dialog returns.
            CollectUsers();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Refreshes the available users and assigned users sorted properly.
        /// </summary>
        private void RefreshUsers()
        {
            // Rebuilds both lists from the user objects looked up by item text, sorted by UserName
            // with culture-aware string comparison.
            List<UserDataMgt> oAvailUsers = new List<UserDataMgt>();
            List<UserDataMgt> oAssignedUsers = new List<UserDataMgt>();

            foreach (ListViewItem ctrAvailItm in lsbAvailableUsers.Items)
            {
                string sUserName = ctrAvailItm.Text;
                UserDataMgt cu = m_lControllableUsers.Find(p => p.UserName == sUserName);
                oAvailUsers.Add(cu);
            }

            foreach (ListViewItem ctrAssignedItm in lsbAssignedUsers.Items)
            {
                string sUserName = ctrAssignedItm.Text;
                UserDataMgt cu = m_lControllableUsers.Find(p => p.UserName == sUserName);
                oAssignedUsers.Add(cu);
            }

            oAvailUsers.Sort((p1, p2) => p1.UserName.CompareTo(p2.UserName));
            oAssignedUsers.Sort((p1, p2) => p1.UserName.CompareTo(p2.UserName));

            lsbAvailableUsers.Items.Clear();
            lsbAssignedUsers.Items.Clear();
            
            foreach (UserDataMgt cu in oAvailUsers)
            {
                AddListBoxItem(lsbAvailableUsers, cu);
            }

            foreach (UserDataMgt cu in oAssignedUsers)
            {
                AddListBoxItem(lsbAssignedUsers, cu);
            }
        }

        /// <summary>
        /// Adds a user to the list assigned or available.
        /// </summary>
        /// <param name="ListView">list box user control to add to</param>
        /// <param name="User">User who's information will populate the list with</param>
        private void AddListBoxItem(ListView ListView, UserDataMgt User)
        {
            // Item text is the UserName, which every handler uses as the key back into
            // m_lControllableUsers; the subitems follow the column order user name, first name,
            // last name, company.
            ListViewItem liItem = new ListViewItem(User.UserName);
            liItem.SubItems.Add(User.FirstName);
            liItem.SubItems.Add(User.LastName);
            liItem.SubItems.Add(User.CompanyName);
            ListView.Items.Add(liItem);
        }

        #endregion Private methods

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAssignQuoteHeader));
            this.lbQuoteHeader = new System.Windows.Forms.Label();
            this.cboQuoteHeader = new System.Windows.Forms.ComboBox();
            this.lbAvailableUsers = new System.Windows.Forms.Label();
            this.lbAssignedUsers = new System.Windows.Forms.Label();
            this.lsbAvailableUsers = new System.Windows.Forms.ListView();
            this.lsbAssignedUsers = new System.Windows.Forms.ListView();
            this.btnLessThan = new System.Windows.Forms.Button();
            this.btnGreaterThan = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.AvailableUserName = new System.Windows.Forms.ColumnHeader();
            this.AvailableFirstName = new System.Windows.Forms.ColumnHeader();
            this.AvailableLastName = new System.Windows.Forms.ColumnHeader();
            this.AvailableCompany = new System.Windows.Forms.ColumnHeader();
            this.AssignedUserName = new System.Windows.Forms.ColumnHeader();
            this.AssignedFirstName = new System.Windows.Forms.ColumnHeader();
            this.AssignedLastName = new System.Windows.Forms.ColumnHeader();
            this.AssignedCompnay = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // lbQuoteHeader
            // 
            resources.ApplyResources(this.lbQuoteHeader, "lbQuoteHeader");
            this.lbQuoteHeader.Name = "lbQuoteHeader";
            // 
            // cboQuoteHeader
            // 
            this.cboQuoteHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboQuoteHeader.FormattingEnabled = true;
            resources.ApplyResources(this.cboQuoteHeader, "cboQuoteHeader");
            this.cboQuoteHeader.Name = "cboQuoteHeader";
            this.cboQuoteHeader.SelectedIndexChanged += new System.EventHandler(this.cboQuoteHeader_SelectedIndexChanged);
            // 
            // lbAvailableUsers
            // 
            resources.ApplyResources(this.lbAvailableUsers, "lbAvailableUsers");
            this.lbAvailableUsers.Name = "lbAvailableUsers";
            // 
            // lbAssignedUsers
            // 
            resources.ApplyResources(this.lbAssignedUsers, "lbAssignedUsers");
            this.lbAssignedUsers.Name = "lbAssignedUsers";
            // 
            // lsbAvailableUsers
            // 
            this.lsbAvailableUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.AvailableUserName,
            this.AvailableFirstName,
            this.AvailableLastName,
            this.AvailableCompany});
            this.lsbAvailableUsers.FullRowSelect = true;
            this.lsbAvailableUsers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            resources.ApplyResources(this.lsbAvailableUsers, "lsbAvailableUsers");
            this.lsbAvailableUsers.Name = "lsbAvailableUsers";
            this.lsbAvailableUsers.UseCompatibleStateImageBehavior = false;
            this.lsbAvailableUsers.View = System.Windows.Forms.View.Details;
            // 
            // lsbAssignedUsers
            // 
            this.lsbAssignedUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.AssignedUserName,
            this.AssignedFirstName,
            this.AssignedLastName,
            this.AssignedCompnay});
            this.lsbAssignedUsers.FullRowSelect = true;
            this.lsbAssignedUsers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            resources.ApplyResources(this.lsbAssignedUsers, "lsbAssignedUsers");
            this.lsbAssignedUsers.Name = "lsbAssignedUsers";
            this.lsbAssignedUsers.UseCompatibleStateImageBehavior = false;
            this.lsbAssignedUsers.View = System.Windows.Forms.View.Details;
            // 
            // btnLessThan
            // 
            resources.ApplyResources(this.btnLessThan, "btnLessThan");
            this.btnLessThan.Name = "btnLessThan";
            this.btnLessThan.UseVisualStyleBackColor = true;
            this.btnLessThan.Click += new System.EventHandler(this.btnLessThan_Click);
            // 
            // btnGreaterThan
            // 
            resources.ApplyResources(this.btnGreaterThan, "btnGreaterThan");
            this.btnGreaterThan.Name = "btnGreaterThan";
            this.btnGreaterThan.UseVisualStyleBackColor = true;
            this.btnGreaterThan.Click += new System.EventHandler(this.btnGreaterThan_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // AvailableUserName
            // 
            resources.ApplyResources(this.AvailableUserName, "AvailableUserName");
            // 
            // AvailableFirstName
            // 
            resources.ApplyResources(this.AvailableFirstName, "AvailableFirstName");
            // 
            // AvailableLastName
            // 
            resources.ApplyResources(this.AvailableLastName, "AvailableLastName");
            // 
            // AvailableCompany
            // 
            resources.ApplyResources(this.AvailableCompany, "AvailableCompany");
            // 
            // AssignedUserName
            // 
            resources.ApplyResources(this.AssignedUserName, "AssignedUserName");
            // 
            // AssignedFirstName
            // 
            resources.ApplyResources(this.AssignedFirstName, "AssignedFirstName");
            // 
            // AssignedLastName
            // 
            resources.ApplyResources(this.AssignedLastName, "AssignedLastName");
            // 
            // AssignedCompnay
            // 
            resources.ApplyResources(this.AssignedCompnay, "AssignedCompnay");
            // 
            // FormAssignQuoteHeader
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnGreaterThan);
            this.Controls.Add(this.btnLessThan);
            this.Controls.Add(this.lsbAssignedUsers);
            this.Controls.Add(this.lsbAvailableUsers);
            this.Controls.Add(this.lbAssignedUsers);
            this.Controls.Add(this.lbAvailableUsers);
            this.Controls.Add(this.cboQuoteHeader);
            this.Controls.Add(this.lbQuoteHeader);
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAssignQuoteHeader";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.TopMost = true;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FormAssignQuoteHeader_FormClosed);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
