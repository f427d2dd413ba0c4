/*
 * Shows the users who belong to one security group and lets the operator open a user for editing
 * or export the list to a CSV file. The constructor queries the group's users, and also reads the
 * signed-in user's record, possible groups and clients, which it caches for the edit dialog. Each
 * user becomes a list view row whose Tag carries the user object. Edit reads that Tag, and export
 * walks m_oUserList, the list from the last constructor or RefreshListViewUser load.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using UserManagementResources;

namespace ZALDETIA.UserManagement
{
    public class FormUsersInGroupDetailed : System.Windows.Forms.Form
    {
        // ---------------------------------------------- Fields --------------------------------------------------
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// Supplies configuration, the signed-in user and AppPath, which is used as the export
        /// folder.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// The signed-in user's full record. Its Manufacturer flag and UserID decide which groups
        /// and clients are loaded and how the edit dialog behaves.
        /// </summary>
        private UserDataMgt m_oCurrentUser;
        /// <summary>
        /// Replaced on every refresh. Export and the edit dialog both use whatever list was loaded
        /// last.
        /// </summary>
        private UserDataMgtList m_oUserList;
        private GroupSecuritys m_oGroupSecurity;
        /// <summary>
        /// Loaded once in the constructor and passed to every edit dialog opened from this form.
        /// </summary>
        private GroupDataList m_oGroupList;
        private UserClientDataList m_oClientList;

        // ---------------------------------------------- Controls --------------------------------------------------
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Label lblContainsUsers;
        private System.Windows.Forms.ListView lvUsers;
        private System.Windows.Forms.ColumnHeader colUserName;
        private System.Windows.Forms.ColumnHeader colFullName;
        private System.Windows.Forms.ColumnHeader colCompanyName;
        private System.Windows.Forms.Button btnEditUser;
        private System.Windows.Forms.Button btnExportUserList;
        private Panel pnlLegend;
        /// <summary>
        /// Sit in the legend panel; the inactive label's gray colour matches the colour
        /// AddUserToList gives inactive rows.
        /// </summary>
        private Label lblActive;
        private Label lblInactive;
        private System.ComponentModel.IContainer components;

        // ---------------------------------------------- Methods --------------------------------------------------
        public FormUsersInGroupDetailed(GroupSecuritys GroupSecurity, AProgrammingPoints ProgrammingPoints, clsApplicationObject AppObject, System.Drawing.Icon icon)
        {
            // Must come first, since the next line formats the label text loaded by
            // InitializeComponent.
            InitializeComponent();

            // --Update the label on the form with the name of the current group.
            this.lblContainsUsers.Text = string.Format(this.lblContainsUsers.Text, GroupSecurity.GroupName);

            // --Store references to the current objects.
            this.m_oProgrammingPoints = ProgrammingPoints;
            this.m_oAppObject = AppObject;
            this.Icon = icon;

            // --Store a reference to the group to which the listed users belong.
            this.m_oGroupSecurity = GroupSecurity;

            // --Get a list of all of the users belonging to the designated group.
            UserManagementDataAccess userManagementDataAccess = new UserManagementDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);

            // The three empty strings and the group ID filter by group alone; RefreshListViewUser
            // repeats this exact query.
            this.m_oUserList = userManagementDataAccess.GetUsersCorrespondingTo(this.m_oAppObject.User.UserID, this.m_oAppObject.User.Manufacturer, "", "", "", this.m_oGroupSecurity.GroupID, false);
            // The first entry of the returned list is used as the signed-in user's record.
            this.m_oCurrentUser = (userManagementDataAccess.GetUserInfo(this.m_oAppObject.User.UserID))[0];

            // Both lists depend on the current user, so they are read after m_oCurrentUser is set.
            this.m_oGroupList = userManagementDataAccess.GetPossibleGroupsOf(this.m_oCurrentUser.UserID);
            this.m_oClientList = userManagementDataAccess.GetClientList(this.m_oCurrentUser.UserID, this.m_oCurrentUser.Manufacturer);

            // --Step through the list of users and add their information to the list.
            foreach (UserDataMgt user in m_oUserList)
            {
                this.AddUserToList(user);
            }
        }

        /// <summary>
        /// Refreshes the data in the list view box and selects the first item.
        /// If a user name is specified the list will show that record and it will
        /// be selected.
        /// </summary>
        public void RefreshListViewUser()
        {
            // Passing null skips the name search, so the first row is selected if there are any
            // rows.
            this.RefreshListViewUser(null);
        }

        public void RefreshListViewUser(string UserName)
        {
            // Updates are suspended while the list view is emptied and refilled, so it repaints
            // once.
            this.lvUsers.BeginUpdate();
            this.lvUsers.Items.Clear();

            UserManagementDataAccess userManagementDataAccess = new UserManagementDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);
            // Re-queries the group's members, replacing m_oUserList so export afterwards reflects
            // the refreshed data.
            this.m_oUserList = userManagementDataAccess.GetUsersCorrespondingTo(this.m_oAppObject.User.UserID, this.m_oAppObject.User.Manufacturer, "", "", "", this.m_oGroupSecurity.GroupID, false);

            foreach (UserDataMgt user in m_oUserList)
            {
                this.AddUserToList(user);
            }

            this.lvUsers.EndUpdate();

            if (string.IsNullOrEmpty(UserName) == false)
            {
                foreach (ListViewItem itm in this.lvUsers.Items)
                {
                    // Matches the row text, which AddUserToList sets to UserName. The comparison
                    // is case-sensitive, and only the first match is selected.
                    if (itm.Text == UserName)
                    {
                        itm.Selected = true;
                        lvUsers.EnsureVisible(itm.Index);
                        break;
                    }
                }
            }

            // Falls back to the first row when no name was given or none matched; an empty list
            // leaves nothing selected.
            if (lvUsers.SelectedIndices.Count == 0 && lvUsers.Items.Count > 0)
            {
                lvUsers.Items[0].Selected = true;
                lvUsers.EnsureVisible(0);
            }
        }

        //Description         : Method used to create a list view item when user information is added to the list view.
        //Arguments           : user - contains data about the user to be added.
        //Return Type         : N/A
        private void AddUserToList(UserDataMgt user)
        {
            ListViewItem oListItem = new ListViewItem(user.UserName);
            oListItem.SubItems.Add(user.FirstName + " " + user.LastName);
            oListItem.SubItems.Add(user.CompanyName);
            // Any status other than 0 counts as inactive and is drawn gray italic, matching the
            // legend; export uses the same test.
            if (user.UserStatus != 0)
            {
                oListItem.ForeColor = Color.Gray;
                oListItem.Font = new Font(oListItem.Font, FontStyle.Italic);
            }

            // Edit reads the user back from this Tag, so each row carries its own user object.
            oListItem.Tag = user;
            this.lvUsers.Items.Add(oListItem);
        }

        #region Event Handlers

        /// <summary>
        /// Description     : Method for the Edit user's click event. It opens up another window for user to edit a selected user.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Click_EditUser(object sender, EventArgs e)
        {
            //Ensure that only one item is selected.
            if (this.lvUsers.SelectedItems.Count == 1)
            {
                UserManagementDataAccess userManagementDataAccess = new UserManagementDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);
                UserDataMgt oInfoUser = (UserDataMgt)this.lvUsers.SelectedItems[0].Tag;

                // The dialog is built with the row's cached user and the cached group, client and
                // user lists.
                frmUserInfo oEditUser = new frmUserInfo(this, this.m_oProgrammingPoints, false, this.m_oCurrentUser.Manufacturer, this.m_oCurrentUser, this.m_oGroupList, this.m_oClientList, this.m_oAppObject.AppConfig, this.m_oAppObject.User, this.m_oAppObject, oInfoUser, this.m_oUserList);
                // A fresh record is then read by ID, and this record is what SetAllInfo loads into
                // the dialog's fields.
                oInfoUser = (userManagementDataAccess.GetUserInfo(oInfoUser.UserID))[0];
                oEditUser.SetAllInfo(oInfoUser, this.m_oCurrentUser.Manufacturer, false);

                //Display the form.
                oEditUser.ShowDialog(this);
            }
            else
            {
                MessageBox.Show(Strings.PleaseSelectAUser, Strings.Error, MessageBoxButtons.OK);
            }
        }

        #endregion

        /// <summary>
        ///  export the list of users
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnExportUserList_Click(object sender, EventArgs e)
        {
            // One row per user. For a user "u1" named "F" "L" at company "C", this gives u1,F L,C
            // followed by the status text. First and last name share a single field, separated by
            // a space.
            string line = "{0},{1} {2},{3},{4}" + System.Environment.NewLine;
            // The status resource strings are used as format strings, with string.Empty filling
            // any placeholder they contain.
            string status = string.Format(Strings.Active, string.Empty);
            string status1 = string.Format(Strings.Inactive, string.Empty);

            var builder = new StringBuilder();
            // The file starts with the group name on its own line, not a column header row.
            builder.AppendLine(this.m_oGroupSecurity.GroupName);

            foreach (UserDataMgt info in this.m_oUserList)
            {
                // Uses the same rule as the list view: 0 means active and any other value means
                // inactive.
                if (info.UserStatus == 0)
                    builder.AppendFormat(line, info.UserName, info.FirstName, info.LastName, info.CompanyName, status);
                else
                    builder.AppendFormat(line, info.UserName, info.FirstName, info.LastName, info.CompanyName, status1);
            }

            // Saved in the application folder under the group's name, and File.WriteAllText
            // overwrites an existing file of that name.
            string fileName = Path.Combine(this.m_oAppObject.AppPath, this.m_oGroupSecurity.GroupName + ".csv");

            // Any write error propagates to the caller, so the success message below is shown only
            // after the file is written.
            try
            {
                File.WriteAllText(fileName, builder.ToString());
            }
            catch
            {
                throw;
            }

            MessageBox.Show(string.Format(Strings.UserListSuccessfullyExportedTo, fileName));
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.UserManagement.FormUsersInGroupDetailed));
            this.btnClose = new System.Windows.Forms.Button();
            this.lblContainsUsers = new System.Windows.Forms.Label();
            this.lvUsers = new System.Windows.Forms.ListView();
            this.colUserName = new System.Windows.Forms.ColumnHeader();
            this.colFullName = new System.Windows.Forms.ColumnHeader();
            this.colCompanyName = new System.Windows.Forms.ColumnHeader();
            this.btnEditUser = new System.Windows.Forms.Button();
            this.btnExportUserList = new System.Windows.Forms.Button();
            this.pnlLegend = new System.Windows.Forms.Panel();
            this.lblActive = new System.Windows.Forms.Label();
            this.lblInactive = new System.Windows.Forms.Label();
            this.pnlLegend.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // lblContainsUsers
            // 
            resources.ApplyResources(this.lblContainsUsers, "lblContainsUsers");
            this.lblContainsUsers.Name = "lblContainsUsers";
            // 
            // lvUsers
            // 
            resources.ApplyResources(this.lvUsers, "lvUsers");
            this.lvUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colUserName,
            this.colFullName,
            this.colCompanyName});
            this.lvUsers.FullRowSelect = true;
            this.lvUsers.HideSelection = false;
            this.lvUsers.MultiSelect = false;
            this.lvUsers.Name = "lvUsers";
            this.lvUsers.UseCompatibleStateImageBehavior = false;
            this.lvUsers.View = System.Windows.Forms.View.Details;
            this.lvUsers.DoubleClick += new System.EventHandler(this.Click_EditUser);
            // 
            // colUserName
            // 
            resources.ApplyResources(this.colUserName, "colUserName");
            // 
            // colFullName
            // 
            resources.ApplyResources(this.colFullName, "colFullName");
            // 
            // colCompanyName
            // 
            resources.ApplyResources(this.colCompanyName, "colCompanyName");
            // 
            // btnEditUser
            // 
            resources.ApplyResources(this.btnEditUser, "btnEditUser");
            this.btnEditUser.Name = "btnEditUser";
            this.btnEditUser.UseVisualStyleBackColor = true;
            this.btnEditUser.Click += new System.EventHandler(this.Click_EditUser);
            // 
            // btnExportUserList
            // 
            resources.ApplyResources(this.btnExportUserList, "btnExportUserList");
            this.btnExportUserList.Name = "btnExportUserList";
            this.btnExportUserList.UseVisualStyleBackColor = true;
            this.btnExportUserList.Click += new System.EventHandler(this.btnExportUserList_Click);
            // 
            // pnlLegend
            // 
            resources.ApplyResources(this.pnlLegend, "pnlLegend");
            this.pnlLegend.Controls.Add(this.lblActive);
            this.pnlLegend.Controls.Add(this.lblInactive);
            this.pnlLegend.Name = "pnlLegend";
            // 
            // lblActive
            // 
            resources.ApplyResources(this.lblActive, "lblActive");
            this.lblActive.Name = "lblActive";
            // 
            // lblInactive
            // 
            resources.ApplyResources(this.lblInactive, "lblInactive");
            this.lblInactive.ForeColor = System.Drawing.Color.Gray;
            this.lblInactive.Name = "lblInactive";
            // 
            // FormUsersInGroupDetailed
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlLegend);
            this.Controls.Add(this.btnExportUserList);
            this.Controls.Add(this.btnEditUser);
            this.Controls.Add(this.lvUsers);
            this.Controls.Add(this.lblContainsUsers);
            this.Controls.Add(this.btnClose);
            this.Name = "FormUsersInGroupDetailed";
            this.pnlLegend.ResumeLayout(false);
            this.pnlLegend.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
