// FormAddSecuritySettings, FormChangeSettings, FormCopyGroupInfo, frmUserInfo, used by FormManageGroupSecurity and
// FormUsersInGroupDetailed (adds/edits a security setting, sets the value of the selected settings, picks the group a new group
// copies; edits a group's user).
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// Adds a security setting (the caller lists it; the group save stores it) or edits one (stored on OK when changed).
    /// The name must be given and unique.
    /// </summary>
    public class FormAddSecuritySettings : Form
    {
        /// <summary>
        /// Used to fill the application list, to check the name and, on edit, to store the setting.
        /// </summary>
        private readonly ARemoteDataAccessSQL m_RDA;
        /// <summary>
        /// Edit mode locks the application list, drops the application check in ok_Click and stores
        /// the setting itself. Add mode only validates.
        /// </summary>
        private readonly bool m_bEdit;
        private readonly ComboBox cboApplication = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly TextBox txtName = new TextBox(), txtShortDescription = new TextBox();
        private readonly TextBox txtLongDescription = new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical };
        /// <summary>
        /// The ApplicationID last set. It is returned when the list has no selection, for example
        /// when the ID matched no listed application.
        /// </summary>
        private Guid m_gApplicationID;

        public FormAddSecuritySettings(ZALDETIA.ApplicationObject.clsApplicationObject AppObj, Icon icon, bool isEdit)
        {
            m_RDA = AppObj.RemoteDataAccessSQL;
            m_bEdit = isEdit;
            Icon = icon;
            Text = isEdit ? "Edit Security Setting" : "Add Security Setting";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(420, 250);
            // Each row is placed at a fixed y. The label sits 3 pixels lower than its control so
            // its text lines up with the box.
            AddRow("Application", cboApplication, 10, 21);
            AddRow("Name", txtName, 40, 20);
            AddRow("Short description", txtShortDescription, 70, 20);
            AddRow("Long description", txtLongDescription, 100, 100);
            // A null list leaves the combo box empty, which in add mode makes ok_Click refuse
            // every attempt.
            ApplicationsList applications = m_RDA.GetApplications();
            if (applications != null)
                for (int i = 0; i < applications.Count; i++)
                    cboApplication.Items.Add(applications[i]);
            cboApplication.DisplayMember = "ApplicationName";
            // An edited setting keeps the application it belongs to.
            cboApplication.Enabled = !isEdit;
            // Any text change marks the form dirty, including text set through SecurityName,
            // ShortDescription or LongDescription. Filling in an edited setting therefore also
            // sets IsDirty, unless it is set back to false afterwards.
            foreach (Control c in new Control[] { txtName, txtShortDescription, txtLongDescription })
                c.TextChanged += (s, e) => IsDirty = true;
            // OK has no DialogResult of its own, so a failed check in ok_Click keeps the dialog
            // open.
            Button ok = new Button { Text = "OK" };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(240, 215, 80, 25);
            cancel.SetBounds(330, 215, 80, 25);
            ok.Click += ok_Click;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private void AddRow(string label, Control control, int y, int height)
        {
            Controls.Add(new Label { Text = label, Location = new Point(10, y + 3), AutoSize = true });
            control.SetBounds(130, y, 280, height);
            Controls.Add(control);
        }

        private void ok_Click(object sender, EventArgs e)
        {
            // The name is checked after trimming, so blanks alone count as empty. The application
            // is required only when adding, since its list is disabled on edit.
            if (txtName.Text.Trim().Length == 0 || (!m_bEdit && cboApplication.SelectedItem == null))
            {
                MessageBox.Show(this, "Enter a name and choose an application.", Text);
                return;
            }
            // A true result means the trimmed name is already taken, as the message below says;
            // the current SecuritySettingID is passed along with the name.
            if (m_RDA.ValidateSecuritySettings(txtName.Text.Trim(), SecuritySettingID))
            {
                MessageBox.Show(this, "A security setting named " + txtName.Text.Trim() + " already exists.", Text);
                return;
            }
            // Only an edit with changed text is stored here. The caller reads an added setting
            // back from the properties, and an unchanged edit closes without a store.
            if (m_bEdit && IsDirty)
            {
                SecuritySettings setting = new SecuritySettings();
                setting.ApplicationID = ApplicationID;
                setting.SecuritySettingID = SecuritySettingID;
                setting.SecurityName = SecurityName;
                setting.ShortDescription = ShortDescription;
                setting.LongDescription = LongDescription;
                m_RDA.UpdateSecuritySettings(setting, true);
            }
            DialogResult = DialogResult.OK;
        }

        public Guid ApplicationID
        {
            // The selected item's ID wins over the stored one.
            get { return cboApplication.SelectedItem != null ? ((Applications)cboApplication.SelectedItem).ApplicationID : m_gApplicationID; }
            set
            {
                m_gApplicationID = value;
                // Selects the listed application with this ID. With no match, any current
                // selection stays, and the getter keeps returning that selection's ID rather than
                // the value set.
                foreach (Applications application in cboApplication.Items)
                    if (application.ApplicationID == value)
                        cboApplication.SelectedItem = application;
            }
        }

        /// <summary>Guid.Empty for a setting not stored yet.</summary>
        public Guid SecuritySettingID { get; set; }
        /// <summary>
        /// The name is read trimmed, matching the text ok_Click checks; the descriptions are read
        /// as typed.
        /// </summary>
        public string SecurityName { get { return txtName.Text.Trim(); } set { txtName.Text = value; } }
        public string ShortDescription { get { return txtShortDescription.Text; } set { txtShortDescription.Text = value; } }
        public string LongDescription { get { return txtLongDescription.Text; } set { txtLongDescription.Text = value; } }
        /// <summary>
        /// Set by every text change in the three boxes; ok_Click reads it to decide whether an edit
        /// is stored.
        /// </summary>
        public bool IsDirty { get; set; }
    }

    /// <summary>Picks the value given to the selected security settings: 0 to 3, or N/A.</summary>
    public class FormChangeSettings : Form
    {
        private readonly ComboBox cboValue = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };

        public FormChangeSettings(Icon icon)
        {
            Icon = icon;
            Text = "Change Settings";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(240, 80);
            Controls.Add(new Label { Text = "Value", Location = new Point(10, 13), AutoSize = true });
            cboValue.SetBounds(60, 10, 170, 21);
            cboValue.Items.AddRange(new object[] { "N/A", "0", "1", "2", "3" });
            // Index 2 is the item 1, so the dialog opens with 1 chosen.
            cboValue.SelectedIndex = 2;
            Controls.Add(cboValue);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(60, 45, 80, 25);
            cancel.SetBounds(150, 45, 80, 25);
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Returns the chosen item as text, N/A included. A drop-down list cannot be cleared by the
        /// user, so after the preselection there is always a value.
        /// </summary>
        public string Value { get { return (string)cboValue.SelectedItem; } }
    }

    /// <summary>Picks the security group a new group starts as a copy of.</summary>
    public class FormCopyGroupInfo : Form
    {
        /// <summary>
        /// GroupName is shown, and the items are the GroupSecuritys entries themselves, so
        /// SelectedGroup can return them.
        /// </summary>
        private readonly ListBox listGroups = new ListBox { DisplayMember = "GroupName" };

        public FormCopyGroupInfo(ZALDETIA.ApplicationObject.clsApplicationObject AppObj, Icon icon)
        {
            Icon = icon;
            Text = "Copy Group";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(320, 300);
            listGroups.SetBounds(10, 10, 300, 245);
            // Anchored on all sides, so the list grows with the form while the buttons, anchored
            // bottom right, keep their corner.
            listGroups.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            // A null list leaves the box empty, and then OK can never be enabled.
            GroupSecuritysList groups = AppObj.RemoteDataAccessSQL.GetGroupSecuritys();
            if (groups != null)
                foreach (GroupSecuritys group in groups)
                    listGroups.Items.Add(group);
            Controls.Add(listGroups);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(140, 265, 80, 25);
            cancel.SetBounds(230, 265, 80, 25);
            ok.Anchor = cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            // OK follows the selection and starts disabled, so the dialog closes with OK only when
            // a group is chosen, and SelectedGroup then holds it.
            listGroups.SelectedIndexChanged += (s, e) => ok.Enabled = listGroups.SelectedItem != null;
            ok.Enabled = false;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public GroupSecuritys SelectedGroup { get { return (GroupSecuritys)listGroups.SelectedItem; } }
    }
}

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// Edits one user's name, contact details and security group (FormUsersInGroupDetailed opens it for a group's
    /// user); OK stores the user through UserManagementDataAccess.UpdateUser, keeping its client relations.
    /// </summary>
    public class frmUserInfo : Form
    {
        /// <summary>
        /// Passed with the user to UserManagementDataAccess when OK stores the edits.
        /// </summary>
        private readonly ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oConfig;
        private readonly ZALDETIA.User.clsUser m_oUser;
        private readonly WeltaRia.WebCommon.GroupDataList m_oGroupList;
        /// <summary>
        /// The user being edited. ok_Click writes the form's values into this object before storing
        /// it, and SetAllInfo replaces it.
        /// </summary>
        private WeltaRia.WebCommon.UserDataMgt m_oInfoUser;
        /// <summary>
        /// The user name is shown read-only and is never written back.
        /// </summary>
        private readonly TextBox txtUserName = new TextBox { ReadOnly = true }, txtFirstName = new TextBox(), txtLastName = new TextBox(),
            txtEmail = new TextBox(), txtPhone = new TextBox(), txtFax = new TextBox();
        private readonly ComboBox cboGroup = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };

        public frmUserInfo(Form parent, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints, bool isNewUser, bool manufacturer,
            WeltaRia.WebCommon.UserDataMgt currentUser, WeltaRia.WebCommon.GroupDataList groupList, WeltaRia.WebCommon.UserClientDataList clientList,
            ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration config, ZALDETIA.User.clsUser user,
            ZALDETIA.ApplicationObject.clsApplicationObject appObject, WeltaRia.WebCommon.UserDataMgt infoUser, WeltaRia.WebCommon.UserDataMgtList userList)
        {
            m_oConfig = config;
            m_oUser = user;
            m_oGroupList = groupList;
            m_oInfoUser = infoUser;
            if (parent != null)
                Icon = parent.Icon;
            Text = "User";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(380, 265);
            // Rows are 30 pixels apart from y 10, so the seventh row, Group, sits at 190 and the
            // buttons at 230 stay below it.
            int y = 10;
            foreach (var row in new[] { Tuple.Create("User name", (Control)txtUserName), Tuple.Create("First name", (Control)txtFirstName),
                Tuple.Create("Last name", (Control)txtLastName), Tuple.Create("Email", (Control)txtEmail), Tuple.Create("Phone", (Control)txtPhone),
                Tuple.Create("Fax", (Control)txtFax), Tuple.Create("Group", (Control)cboGroup) })
            {
                Controls.Add(new Label { Text = row.Item1, Location = new Point(10, y + 3), AutoSize = true });
                row.Item2.SetBounds(100, y, 270, 21);
                Controls.Add(row.Item2);
                y += 30;
            }
            if (groupList != null)
                foreach (WeltaRia.WebCommon.GroupData group in groupList)
                    cboGroup.Items.Add(group);
            // Only a manufacturer may change the group; SetAllInfo applies the same rule again.
            cboGroup.Enabled = manufacturer;
            Button ok = new Button { Text = "OK" };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(200, 230, 80, 25);
            cancel.SetBounds(290, 230, 80, 25);
            ok.Click += ok_Click;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Fills the boxes from infoUser and makes it the object ok_Click stores. The constructor
        /// only keeps its infoUser without showing it, so this call is what puts values in the
        /// boxes.
        /// </summary>
        public void SetAllInfo(WeltaRia.WebCommon.UserDataMgt infoUser, bool manufacturer, bool isNewUser)
        {
            m_oInfoUser = infoUser;
            txtUserName.Text = infoUser.UserName;
            txtFirstName.Text = infoUser.FirstName;
            txtLastName.Text = infoUser.LastName;
            txtEmail.Text = infoUser.Email;
            txtPhone.Text = infoUser.Phone;
            txtFax.Text = infoUser.Fax;
            // Cleared first, so a GroupID matching no listed group leaves no group chosen rather
            // than the previous one.
            cboGroup.SelectedItem = null;
            foreach (WeltaRia.WebCommon.GroupData group in cboGroup.Items)
                if (group.GroupID == infoUser.GroupID)
                    cboGroup.SelectedItem = group;
            cboGroup.Enabled = manufacturer;
        }

        private void ok_Click(object sender, EventArgs e)
        {
            m_oInfoUser.FirstName = txtFirstName.Text;
            m_oInfoUser.LastName = txtLastName.Text;
            m_oInfoUser.Email = txtEmail.Text;
            m_oInfoUser.Phone = txtPhone.Text;
            m_oInfoUser.Fax = txtFax.Text;
            // Without a chosen group, the user's GroupID and GroupName stay as they were.
            if (cboGroup.SelectedItem != null)
            {
                m_oInfoUser.GroupID = ((WeltaRia.WebCommon.GroupData)cboGroup.SelectedItem).GroupID;
                m_oInfoUser.GroupName = ((WeltaRia.WebCommon.GroupData)cboGroup.SelectedItem).groupName;
            }
            // Any code other than Success is shown and the dialog stays open; the values already
            // written into the user object stay there.
            WeltaRia.WebCommon.ReturnCodes result = new UserManagementDataAccess(m_oConfig, m_oUser).UpdateUser(m_oInfoUser);
            if (result != WeltaRia.WebCommon.ReturnCodes.Success)
            {
                MessageBox.Show(this, "The user could not be saved (" + result + ").", Text);
                return;
            }
            DialogResult = DialogResult.OK;
        }
    }
}
