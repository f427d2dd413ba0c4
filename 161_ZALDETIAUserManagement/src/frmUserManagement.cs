/*
 * Builds a WinForms dialog that loads, once in the constructor, the users managed by the given
 * user, that user's own record and the groups that user may hand out. It lists the users one row
 * each, keeping each record in its row's Tag. The two action buttons read the selected rows back
 * through ChosenUsers and open a modal form for them, passing the shared application object, the
 * current user's record and, for permissions, the group list. The list keeps what was loaded at
 * construction. The Close button ends the dialog with OK and also answers Escape.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using UserManagementResources;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// Tools > User management: lists the users the signed-in user manages, as the server associates them with it, and opens
    /// for the users chosen the global permission change and the data cache options, which save them through their own code.
    /// </summary>
    public class frmUserManagement : System.Windows.Forms.Form
    {
        // ---------------------------------------------- Fields --------------------------------------------------
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// The signed-in user's record, taken as the first entry GetUserInfo returns; both child
        /// forms receive it.
        /// </summary>
        private UserDataMgt m_oCurrentUser;
        /// <summary>
        /// Fetched once; each row's Tag refers to one of its entries.
        /// </summary>
        private UserDataMgtList m_oUserList;
        /// <summary>
        /// Fetched for the current record's UserID and handed only to the global permission form.
        /// </summary>
        private GroupDataList m_oGroupList;

        // ---------------------------------------------- Controls --------------------------------------------------
        private System.Windows.Forms.Label lblUsers;
        private System.Windows.Forms.ListView lvUsers;
        private System.Windows.Forms.ColumnHeader colUserName;
        private System.Windows.Forms.ColumnHeader colFullName;
        private System.Windows.Forms.ColumnHeader colCompanyName;
        private System.Windows.Forms.ColumnHeader colGroup;
        private System.Windows.Forms.Button btnGlobalPermissions;
        private System.Windows.Forms.Button btnCacheOptions;
        private System.Windows.Forms.Button btnClose;

        // ---------------------------------------------- Methods --------------------------------------------------
        public frmUserManagement(Guid userID, clsApplicationConfiguration appConfig, ZALDETIA.User.clsUser user, clsApplicationObject appObject,
            Icon icon, AProgrammingPoints programmingPoints)
        {
            // Must run first: it creates lvUsers, which the loop below fills.
            InitializeComponent();
            this.m_oAppObject = appObject;
            this.Icon = icon;

            // --The users this user manages, the user's own record, and the groups they may be given.
            UserManagementDataAccess userManagementDataAccess = new UserManagementDataAccess(appConfig, user);
            this.m_oUserList = userManagementDataAccess.GetUsersCorrespondingTo(userID, user.Manufacturer, "", "", "", Guid.Empty, false);
            this.m_oCurrentUser = (userManagementDataAccess.GetUserInfo(userID))[0];
            // Uses the loaded record's UserID rather than the userID argument.
            this.m_oGroupList = userManagementDataAccess.GetPossibleGroupsOf(this.m_oCurrentUser.UserID);

            // One row per user, in the column order user name, full name, company, group; a first
            // name "Ann" and last name "Lee" give "Ann Lee".
            foreach (UserDataMgt oUser in this.m_oUserList)
            {
                ListViewItem oListItem = new ListViewItem(oUser.UserName);
                oListItem.SubItems.Add(oUser.FirstName + " " + oUser.LastName);
                oListItem.SubItems.Add(oUser.CompanyName);
                oListItem.SubItems.Add(oUser.GroupName);
                // Keeping the record on the row lets ChosenUsers recover it with a cast instead of
                // a lookup.
                oListItem.Tag = oUser;
                this.lvUsers.Items.Add(oListItem);
            }
        }

        /// <summary>The users selected in the list; none selected is told to the user and gives null.</summary>
        private List<UserDataMgt> ChosenUsers()
        {
            List<UserDataMgt> lUsers = new List<UserDataMgt>();
            // Several rows can be selected, since a ListView allows multiple selection by default.
            foreach (ListViewItem oItem in this.lvUsers.SelectedItems)
            {
                lUsers.Add((UserDataMgt)oItem.Tag);
            }
            // With nothing selected the user is told here, so callers only need to test for null.
            if (lUsers.Count == 0)
            {
                MessageBox.Show(Strings.PleaseSelectAUser, Strings.Error, MessageBoxButtons.OK);
                return null;
            }
            return lUsers;
        }

        #region Event Handlers

        private void btnGlobalPermissions_Click(object sender, EventArgs e)
        {
            List<UserDataMgt> lUsers = this.ChosenUsers();
            // Null means the message has already been shown, so no form opens.
            if (lUsers != null)
            {
                // A form shown with ShowDialog is hidden, not disposed, when it closes, so the
                // using block disposes it; passing this makes this dialog its owner.
                using (FormGlobalPermissionChange oForm = new FormGlobalPermissionChange(this.m_oAppObject, this.m_oCurrentUser, lUsers, this.m_oGroupList))
                {
                    oForm.ShowDialog(this);
                }
            }
        }

        private void btnCacheOptions_Click(object sender, EventArgs e)
        {
            List<UserDataMgt> lUsers = this.ChosenUsers();
            if (lUsers != null)
            {
                // Saved on Submit, for the users checked among those chosen.
                using (EditDataCacheOptions oForm = new EditDataCacheOptions(this.m_oAppObject, this.m_oCurrentUser, true, true, lUsers))
                {
                    // Modal with this dialog as owner and disposed by the using block, as for the
                    // permission form.
                    oForm.ShowDialog(this);
                }
            }
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Texts, sizes and positions come from the form's resources; HideSelection is off so the
        /// chosen rows stay marked while a button has focus, and btnClose closes with OK and is
        /// also the Escape button.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.UserManagement.frmUserManagement));
            this.lblUsers = new System.Windows.Forms.Label();
            this.lvUsers = new System.Windows.Forms.ListView();
            this.colUserName = new System.Windows.Forms.ColumnHeader();
            this.colFullName = new System.Windows.Forms.ColumnHeader();
            this.colCompanyName = new System.Windows.Forms.ColumnHeader();
            this.colGroup = new System.Windows.Forms.ColumnHeader();
            this.btnGlobalPermissions = new System.Windows.Forms.Button();
            this.btnCacheOptions = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblUsers
            // 
            resources.ApplyResources(this.lblUsers, "lblUsers");
            this.lblUsers.Name = "lblUsers";
            // 
            // lvUsers
            // 
            resources.ApplyResources(this.lvUsers, "lvUsers");
            this.lvUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colUserName,
            this.colFullName,
            this.colCompanyName,
            this.colGroup});
            this.lvUsers.FullRowSelect = true;
            this.lvUsers.HideSelection = false;
            this.lvUsers.Name = "lvUsers";
            this.lvUsers.UseCompatibleStateImageBehavior = false;
            this.lvUsers.View = System.Windows.Forms.View.Details;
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
            // colGroup
            // 
            resources.ApplyResources(this.colGroup, "colGroup");
            // 
            // btnGlobalPermissions
            // 
            resources.ApplyResources(this.btnGlobalPermissions, "btnGlobalPermissions");
            this.btnGlobalPermissions.Name = "btnGlobalPermissions";
            this.btnGlobalPermissions.UseVisualStyleBackColor = true;
            this.btnGlobalPermissions.Click += new System.EventHandler(this.btnGlobalPermissions_Click);
            // 
            // btnCacheOptions
            // 
            resources.ApplyResources(this.btnCacheOptions, "btnCacheOptions");
            this.btnCacheOptions.Name = "btnCacheOptions";
            this.btnCacheOptions.UseVisualStyleBackColor = true;
            this.btnCacheOptions.Click += new System.EventHandler(this.btnCacheOptions_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // frmUserManagement
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.lblUsers);
            this.Controls.Add(this.lvUsers);
            this.Controls.Add(this.btnGlobalPermissions);
            this.Controls.Add(this.btnCacheOptions);
            this.Controls.Add(this.btnClose);
            this.Name = "frmUserManagement";
            this.ResumeLayout(false);

        }

        #endregion
    }
}
