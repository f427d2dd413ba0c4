/*
 * Lets an operator apply one bulk change to many users at once: add permissions, remove
 * permissions, or move them to another group. The constructor shows a thread box while
 * LoadDataThreaded fills the group combo, the user grid and the permission grid from the security
 * XML of every group and user. Checkbox clicks and the select-all/none menu items change what is
 * ticked, and each change calls UpdateSavingWillDoSomething to enable or disable btnSave for the
 * current mode. ApplyCurrentChanges then switches on m_oActionType, which
 * UpdateFormForNewActionType sets. It changes each ticked user through the business logic and
 * saves it with m_oConn.UpdateUser. The mouse-down handlers record the selection that the click
 * handlers read back afterwards.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
#endregion
namespace ZALDETIA.UserManagement
{
  public partial class FormGlobalPermissionChange : Form
  {
    #region Private Members

    #region Declarations
    /// <summary>
    /// The three bulk operations. The radio buttons choose one, and both
    /// UpdateSavingWillDoSomething and ApplyCurrentChanges switch on it.
    /// </summary>
    private enum ActionTypes
    {
      AddPermissions,
      RemovePermissions,
      ChangeGroup
    }

    /// <summary>
    /// These delegates let ApplyCurrentChanges and UpdateFormForNewActionType repost themselves
    /// onto the UI thread through BeginInvoke.
    /// </summary>
    private delegate void ApplyCurrentChangesDelegate();
    private delegate void UpdateFormForNewActionTypeDelegate(ActionTypes actionType);
    #endregion

    #region Attributes
    private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
    private GroupDataList m_lGroups;                                        // full list of groups referenced in users
    private List<UserDataMgt> m_lUsers;                                     // full list of users
    private int m_iUserCheckBoxColumn;                                      // the column index for the user checkboxes
    private int m_iPermissionCheckBoxColumn;                                // the column index for the permission checkboxes       
    private UserDataMgt m_oUser;                                            // the current user
    private SecuritySettingsList m_lSecuritySettings;                       // The currently selected user's security settings

    // variables to keep track of which cells were originally selected before a mouse click
    private ActionTypes m_oActionType;
    /// <summary>
    /// Row indexes that were selected when the mouse went down on a checkbox cell. The click
    /// handler needs them because the click itself can shrink the selection to a single row.
    /// </summary>
    private List<int> m_lPreviousSelectedUsers;
    private List<int> m_lPreviousSelectedPermissions;

    private IUserManagementDataAccess m_oConn;                              // The data access object (through which all DB functions are proxied)
    /// <summary>
    /// True only when at least one user is ticked and, depending on the mode, a permission is
    /// ticked or a group is chosen. btnOK skips applying when it is false.
    /// </summary>
    private bool m_bSavingWillDoSomething;                                  // indicator to see which save button to update
    #endregion Attributes

    #endregion Private Members

    #region Controls
    private HelpProvider hpHelpProvider;                                    // the help provider
    private const string HELP_FILE_NAME = "CenterPoint.chm";                // the help file name
    private const string HELP_FILE_TOPIC = @"CenterPoint/User_Management/Changing_Global_Security_Settings.htm";  // the help file topic  
    /// <summary>
    /// Index of the group column in dgvUsers. LoadDataThreaded sets it and
    /// UpdateGroupColumnForUsers uses it to refresh group names.
    /// </summary>
    private int m_iUserGroupColumn;
    #endregion
    #region Constructor

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="appObject">ApplicationObject</param>
    /// <param name="currentUser">the current user</param>
    /// <param name="users">A list of users</param>
    /// <param name="groups">A list of groups</param>
    public FormGlobalPermissionChange(clsApplicationObject appObject, UserDataMgt currentUser, List<UserDataMgt> users, GroupDataList groups)
    {
      // Must run first, because the loading below adds rows to the grids and items to the combo
      // that the designer creates.
      InitializeComponent();
      // initialize help
      this.hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      this.hpHelpProvider.HelpNamespace = FormGlobalPermissionChange.HELP_FILE_NAME;
      // The keyword is a topic path inside the help file, and the Topic navigator opens that page
      // directly when help is requested.
      this.hpHelpProvider.SetHelpKeyword(this, FormGlobalPermissionChange.HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);

      // set values to variables
      m_oAppObject = appObject;
      m_oUser = currentUser;
      m_lUsers = users;
      m_lGroups = groups;
      m_lPreviousSelectedUsers = new List<int>();
      m_lPreviousSelectedPermissions = new List<int>();
      this.m_bSavingWillDoSomething = false;

      // set the form icon
      if (m_oAppObject.AppConfig.ApplicationIconActual != null)
      {
        // Icon choice in order: the already loaded icon, then the icon file path if the file
        // exists, otherwise no icon is shown.
        Icon = m_oAppObject.AppConfig.ApplicationIconActual;
      }
      else if (File.Exists(m_oAppObject.AppConfig.ApplicationIcon))
      {
        Icon = new Icon(m_oAppObject.AppConfig.ApplicationIcon);
      }
      else
      { // hide the icon
        this.ShowIcon = false;
      }

      // create the thread box to load the necessary data
      ZALDETIAThreadBox2 oThreadBox = new ZALDETIAThreadBox2(UserManagementResources.Strings.Loading, UserManagementResources.Strings.GlobalSecuritySettings);
      // LoadDataThreaded runs on a pool thread while ShowDialog blocks the constructor until the
      // thread box closes, so loading ends before the mode is set below.
      ThreadPool.QueueUserWorkItem(LoadDataThreaded, oThreadBox);
      oThreadBox.ShowDialog();
      oThreadBox.Dispose();
      oThreadBox = null;

      // Starts in AddPermissions mode. No box is ticked yet, so the following call leaves btnSave
      // disabled.
      UpdateFormForNewActionType(ActionTypes.AddPermissions);
      UpdateSavingWillDoSomething();
      // The data access object is created only after loading. Only ApplyCurrentChanges uses it,
      // and that can run only after construction.
      m_oConn = ClassLibrary.CreateDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);
    }
    #endregion

    #region Methods

    #region Public Methods

    #endregion Public Methods

    #region Private Methods

    #region Data Loading methods
    /// <summary>
    /// Runs on a thread-pool thread with the thread box as its state. It fills the controls and
    /// then asks the box to shut down through RunDelegateOnThreadedUI.
    /// </summary>
    private void LoadDataThreaded(object o)
    {
      ZALDETIAThreadBox2 oThreadBox = o as ZALDETIAThreadBox2;
      ZALDETIAThreadBox2 oThreadBoxDelegate = (ZALDETIAThreadBox2)oThreadBox;
      ZALDETIAThreadBox2.NoParameterDelegate dlgInit = oThreadBoxDelegate.InitializeByDelegateOnly;
      ZALDETIAThreadBox2.NoParameterDelegate dlgShutdown = oThreadBoxDelegate.TerminateByDelegateOnly;
      // Polls at most 20 times with 100 ms sleeps, so it waits about two seconds for the box's UI.
      // If the UI still isn't up, RunDelegateOnThreadedUI skips the init call.
      for (int iLoop = 0; iLoop < 20; ++iLoop)
      {
        if (oThreadBox.UICreated)
        {
          break;
        }
        Thread.Sleep(100);
        Application.DoEvents();
      }
      RunDelegateOnThreadedUI(oThreadBoxDelegate, dlgInit, null);

      // Names seen so far, so each setting name enters m_lSecuritySettings once across all groups
      // and users. The first occurrence, with its value, wins.
      List<string> lExisitingSettings = new List<string>();
      m_lSecuritySettings = new SecuritySettingsList();

      // An empty GroupData sits among the real groups. ApplyCurrentChanges rejects it because its
      // name or ID is empty.
      cboGroups.Items.Add(new GroupData());

      foreach (GroupData oGroup in m_lGroups)
      {
        cboGroups.Items.Add(oGroup);
        BuildSecuritySettingsList(oGroup.SecurityXML, lExisitingSettings);
      }

      foreach (UserDataMgt oUser in m_lUsers)
      {
        string sFullName = (oUser.FullName != null && oUser.FullName.Length > 0) ? oUser.FullName : oUser.FullName + " " + oUser.LastName;
        // Values follow the column order: checkbox, user name, full name, company, group. Every
        // row starts unticked, and the Tag keeps the user object so applying can map a row back to
        // its user.
        dgvUsers.Rows.Add(new object[] { false, oUser.UserName, sFullName, oUser.CompanyName, oUser.GroupName });
        dgvUsers.Rows[dgvUsers.Rows.Count - 1].Tag = oUser;

        BuildSecuritySettingsList(oUser.SecurityXML, lExisitingSettings);
      }

      // Sorted before filtering, so permission rows appear in the list's sort order.
      m_lSecuritySettings.Sort();
      foreach (SecuritySettings oSecSettings in m_lSecuritySettings)
      {//Checks for unique list and removes configurator security settings
        // A setting is not offered if it is a configurator security or if its value is "2" or "3".
        // The value checked is the one from the first group or user that had the setting.
        if (!UserManagementBusinessLogic.IsConfiguratorSecurity(oSecSettings.SecurityName)
            && (oSecSettings.Value != "2") && (oSecSettings.Value != "3"))
        {
          dgvPermissions.Rows.Add(new object[] { false, oSecSettings.SecurityName, oSecSettings.LongDescription });
          dgvPermissions.Rows[dgvPermissions.Rows.Count - 1].Tag = oSecSettings;
        }
      }

      // Checkbox and group column indexes are looked up by column object after loading. Every
      // handler and the apply code read cells through them.
      m_iUserCheckBoxColumn = dgvUsers.Columns.IndexOf(colChecked);
      m_iPermissionCheckBoxColumn = dgvPermissions.Columns.IndexOf(colSettingChecked);
      m_iUserGroupColumn = dgvUsers.Columns.IndexOf(colGroup);

      RunDelegateOnThreadedUI(oThreadBoxDelegate, dlgShutdown, null);
    }

    /// <summary>
    /// Parses one XML string through the business logic and appends each setting whose name is not
    /// yet in existingSettings, keeping that list and m_lSecuritySettings in step. Example: a group
    /// with X and Y, then a user with Y and Z, gives X, Y, Z, with Y taken from the group.
    /// </summary>
    private void BuildSecuritySettingsList(string securityXML, List<string> existingSettings)
    {
      foreach (SecuritySettings oSetting in UserManagementBusinessLogic.GetSecuritySettingsListForUserSecurityXML(securityXML))
      {
        if (!existingSettings.Contains(oSetting.SecurityName))
        {
          existingSettings.Add(oSetting.SecurityName);
          m_lSecuritySettings.Add(oSetting);
        }
      }
    }
    #endregion

    /// <summary>
    /// Runs the delegate on the thread box's thread through Invoke, which waits until it has run.
    /// It does nothing if the box has no UI yet or was cancelled. A null options array means a call
    /// with no arguments.
    /// </summary>
    private void RunDelegateOnThreadedUI(ZALDETIAThreadBox2 threadedDialog, Delegate inputDelegate, Object[] options)
    {
      if (threadedDialog.UICreated && !threadedDialog.Canceled)
      {
        if (options != null)
        {
          threadedDialog.Invoke(inputDelegate, options);
          return;
        }
        threadedDialog.Invoke(inputDelegate);
      }
    }
    #endregion

    #region Event Handlers

    #region Form Control Events
    /// <summary>
    /// CheckedChanged also fires on the button being unchecked, so each handler acts only for the
    /// button that became checked. Otherwise a switch would be handled twice.
    /// </summary>
    private void radAddPermissions_CheckedChanged(object sender, EventArgs e)
    {
      if (this.radAddPermissions.Checked)
      {
        this.UpdateFormForNewActionType(ActionTypes.AddPermissions);
        this.UpdateSavingWillDoSomething();
      }
    }

    private void radRemovePermissions_CheckedChanged(object sender, EventArgs e)
    {
      if (this.radRemovePermissions.Checked)
      {
        this.UpdateFormForNewActionType(ActionTypes.RemovePermissions);
        this.UpdateSavingWillDoSomething();
      }
    }

    private void radChangeGroup_CheckedChanged(object sender, EventArgs e)
    {
      if (this.radChangeGroup.Checked)
      {
        this.UpdateFormForNewActionType(ActionTypes.ChangeGroup);
        this.UpdateSavingWillDoSomething();
      }
    }

    private void btnCancel_Click(object sender, EventArgs e)
    {
      this.Close();
    }

    /// <summary>
    /// OK applies only when there is something to apply and the user answers Yes, and it closes the
    /// form either way.
    /// </summary>
    private void btnOK_Click(object sender, EventArgs e)
    {
      if (this.m_bSavingWillDoSomething && this.VerifyApplyChanges())
      {
        this.ApplyCurrentChanges();
      }

      this.Close();
    }

    /// <summary>
    /// Apply needs no flag check because btnSave is enabled only when the flag is true. The form
    /// stays open for more changes.
    /// </summary>
    private void btnApply_Click(object sender, EventArgs e)
    {
      if (this.VerifyApplyChanges())
      {
        this.ApplyCurrentChanges();
      }
    }

    /// <summary>
    /// Setting Value in code raises no content click, so the save state is recomputed here.
    /// </summary>
    private void mnuItemSelectAllUsers_Click(object sender, EventArgs e)
    {
      foreach (DataGridViewRow oRow in this.dgvUsers.Rows)
      {
        oRow.Cells[this.m_iUserCheckBoxColumn].Value = true;
      }
      this.UpdateSavingWillDoSomething();
    }

    private void mnuItemSelectNoneUsers_Click(object sender, EventArgs e)
    {
      foreach (DataGridViewRow oRow in this.dgvUsers.Rows)
      {
        oRow.Cells[this.m_iUserCheckBoxColumn].Value = false;
      }
      this.UpdateSavingWillDoSomething();
    }

    /// <summary>
    /// The checkbox cells are read-only, so this handler flips the value itself. The stored bools
    /// give "True" or "False" from ToString, which bool.TryParse accepts.
    /// </summary>
    private void dgvUsers_CellContentClick(object sender, DataGridViewCellEventArgs e)
    {
      if (e.ColumnIndex == this.m_iUserCheckBoxColumn)
      {
        DataGridViewCell oToggledCell = this.dgvUsers[e.ColumnIndex, e.RowIndex];
        bool bIsSelected = false;

        if (bool.TryParse(oToggledCell.Value.ToString(), out bIsSelected))
        {
          bIsSelected = !bIsSelected;

          // When more than one cell is selected, we toggle all
          if (this.dgvUsers.SelectedRows.Count > 1 || !this.m_lPreviousSelectedUsers.Contains(e.RowIndex))
          {
            foreach (DataGridViewRow oRow in this.dgvUsers.SelectedRows)
            {
              oRow.Cells[e.ColumnIndex].Value = bIsSelected;
            }
          }
          else
          {//if single row was selected then we set values based on old selection
            foreach (int iRow in this.m_lPreviousSelectedUsers)
            {
              this.dgvUsers[e.ColumnIndex, iRow].Value = bIsSelected;
              this.dgvUsers[e.ColumnIndex, iRow].Selected = true;
            }

          }

          this.UpdateSavingWillDoSomething();
        }
      }
    }

    /// <summary>
    /// Runs before the click changes the selection, capturing the selected rows that
    /// dgvUsers_CellContentClick may reapply.
    /// </summary>
    private void dgvUsers_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
    {
      if (e.ColumnIndex == this.m_iUserCheckBoxColumn)
      {
        m_lPreviousSelectedUsers.Clear();
        foreach (DataGridViewRow row in dgvUsers.SelectedRows)
        {
          m_lPreviousSelectedUsers.Add(row.Index);
        }

      }
    }

    /// <summary>
    /// Same toggle rules as dgvUsers_CellContentClick, applied to the permission grid with its own
    /// saved selection.
    /// </summary>
    private void dgvPermissions_CellContentClick(object sender, DataGridViewCellEventArgs e)
    {
      if (e.ColumnIndex == this.m_iPermissionCheckBoxColumn)
      {
        DataGridViewCell oToggledCell = this.dgvPermissions[e.ColumnIndex, e.RowIndex];
        bool bIsSelected = false;

        if (bool.TryParse(oToggledCell.Value.ToString(), out bIsSelected))
        {
          bIsSelected = !bIsSelected;

          if (this.dgvPermissions.SelectedRows.Count > 1 || !this.m_lPreviousSelectedPermissions.Contains(e.RowIndex))
          {
            foreach (DataGridViewRow oRow in this.dgvPermissions.SelectedRows)
            {
              oRow.Cells[e.ColumnIndex].Value = bIsSelected;
            }
          }
          else
          {//if single row was selected then we set values based on old selection
            foreach (int iRow in this.m_lPreviousSelectedPermissions)
            {
              this.dgvPermissions[e.ColumnIndex, iRow].Value = bIsSelected;
              this.dgvPermissions[e.ColumnIndex, iRow].Selected = true;
            }

          }

          this.UpdateSavingWillDoSomething();
        }
      }
    }

    private void dgvPermissions_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
    {
      if (e.ColumnIndex == this.m_iPermissionCheckBoxColumn)
      {
        m_lPreviousSelectedPermissions.Clear();
        foreach (DataGridViewRow row in dgvPermissions.SelectedRows)
        {
          m_lPreviousSelectedPermissions.Add(row.Index);
        }

      }
    }
    /// <summary>
    /// In ChangeGroup mode, choosing a group changes whether saving is possible.
    /// </summary>
    private void cboGroups_SelectedIndexChanged(object sender, EventArgs e)
    {
      this.UpdateSavingWillDoSomething();
    }
    #endregion

    #region Methods to handle changes
    /// <summary>
    /// Method that is run in a threaded UI.
    /// </summary>
    private void ApplyCurrentChanges()
    {
      // Off the UI thread it reposts itself with BeginInvoke and returns at once, so the work
      // later runs on the UI thread.
      if (this.InvokeRequired)
      {
        this.BeginInvoke(new ApplyCurrentChangesDelegate(ApplyCurrentChanges));
        return;
      }

      switch (this.m_oActionType)
      {
        case ActionTypes.AddPermissions:
          // Collects the setting objects from the Tags of ticked permission rows.
          SecuritySettingsList lSelectedSecuritySettingsToAdd = new SecuritySettingsList();
          foreach (DataGridViewRow oSelectedPermissionsRow in this.dgvPermissions.Rows)
          {
            if (Convert.ToBoolean(oSelectedPermissionsRow.Cells[m_iPermissionCheckBoxColumn].Value))
            {
              SecuritySettings oSecuritySetting = (SecuritySettings)oSelectedPermissionsRow.Tag;
              lSelectedSecuritySettingsToAdd.Add(oSecuritySetting);
            }
          }
          // With no permission ticked, nothing is changed and no message appears.
          if (lSelectedSecuritySettingsToAdd.Count != 0)
          {
            foreach (DataGridViewRow oSelectedUsersRow in this.dgvUsers.Rows)
            {
              if (Convert.ToBoolean(oSelectedUsersRow.Cells[this.m_iUserCheckBoxColumn].Value))
              {
                UserDataMgt oSelectedUser = (UserDataMgt)oSelectedUsersRow.Tag;
                // Changes the user object in place, then saves users one by one. An exception from
                // UpdateUser ends the loop with earlier users already sent.
                UserManagementBusinessLogic.ActivatePermissionsForUser(oSelectedUser, lSelectedSecuritySettingsToAdd);    
                m_oConn.UpdateUser(oSelectedUser);
              } 
            }
            DisplayConfirmationMessage();
          }
          break;
        case ActionTypes.RemovePermissions:
          SecuritySettingsList lSelectedSecuritySettingsToRemove = new SecuritySettingsList();
          foreach (DataGridViewRow oSelectedPermissionsRow in this.dgvPermissions.Rows)
          {
            if (Convert.ToBoolean(oSelectedPermissionsRow.Cells[m_iPermissionCheckBoxColumn].Value))
            {
              SecuritySettings oSecuritySetting = (SecuritySettings)oSelectedPermissionsRow.Tag;
              lSelectedSecuritySettingsToRemove.Add(oSecuritySetting);
            }
          }
          if (lSelectedSecuritySettingsToRemove.Count != 0)
          {
            foreach (DataGridViewRow oSelectedUsersRow in this.dgvUsers.Rows)
            {
              if (Convert.ToBoolean(oSelectedUsersRow.Cells[this.m_iUserCheckBoxColumn].Value))
              {
                UserDataMgt oSelectedUser = (UserDataMgt)oSelectedUsersRow.Tag;
                UserManagementBusinessLogic.DeactivatePermissionsForUser(oSelectedUser, lSelectedSecuritySettingsToRemove);
                m_oConn.UpdateUser(oSelectedUser);
              }
            }
            DisplayConfirmationMessage();
          }
          break;
        case ActionTypes.ChangeGroup:
          if (this.AGroupIsSet())
          {
            GroupData oSelectedGroup = (GroupData)this.cboGroups.SelectedItem;
            // Only a group with a non-empty name and ID is applied, so the empty combo entry is
            // rejected here.
            if (!string.IsNullOrEmpty(oSelectedGroup.groupName) && oSelectedGroup.GroupID != Guid.Empty)
            {
              foreach (DataGridViewRow oSelectedUsersRow in this.dgvUsers.Rows)
              {
                if (Convert.ToBoolean(oSelectedUsersRow.Cells[this.m_iUserCheckBoxColumn].Value))
                {
                  UserDataMgt oSelectedUser = (UserDataMgt)oSelectedUsersRow.Tag;
                  GroupData oCurrentGroup = this.GetGroupDataFromGroupList(oSelectedUser.GroupID);
                  // Removes the user's current group part from the combined XML to get the user's
                  // own XML, then combines that with the new group's XML.
                  string sUserXML = UserManagementBusinessLogic.GetUserXMLFromCombinedXML(oSelectedUser, oCurrentGroup);
                  GroupData oNewGroup = this.GetGroupDataFromGroupList(oSelectedGroup.GroupID);
                  oSelectedUser.SecurityXML = UserManagementBusinessLogic.GetCombinedXML(sUserXML, oNewGroup.SecurityXML);
                  UserManagementBusinessLogic.AssignGroupToUser(oSelectedUser, oSelectedGroup as GroupData);
                  m_oConn.UpdateUser(oSelectedUser);
                }
              }
              // Reads each user's GroupName back into the grid after the assignments, so the group
              // column matches the new groups.
              this.UpdateGroupColumnForUsers();
              this.DisplayConfirmationMessage();
            }
          }
          break;
      }
    }
    #endregion

    #region Methods to determine form changes
    /// <summary>
    /// Recomputes the flag for the current mode and enables btnSave to match.
    /// </summary>
    private void UpdateSavingWillDoSomething()
    {
      // update the 'savingWillDoSomething' indicator
      switch (this.m_oActionType)
      {
        case ActionTypes.AddPermissions:
        case ActionTypes.RemovePermissions:
          this.m_bSavingWillDoSomething = this.AUserIsSelected() && this.APermissionIsSelected();
          break;
        case ActionTypes.ChangeGroup:
          this.m_bSavingWillDoSomething = this.AUserIsSelected() && this.AGroupIsSet();
          break;
      }
      this.btnSave.Enabled = this.m_bSavingWillDoSomething;
    }

    /// <summary>
    /// Returns true at the first ticked row. Cells that don't parse as a bool count as unticked,
    /// and an empty grid gives false.
    /// </summary>
    private bool AUserIsSelected()
    {
      bool bIsSelected = false;

      foreach (DataGridViewRow oUserRow in this.dgvUsers.Rows)
      {
        bool bTest = false;

        if (bool.TryParse(oUserRow.Cells[this.m_iUserCheckBoxColumn].Value.ToString(), out bTest))
        {
          if (bTest)
          {
            bIsSelected = true;
            break;
          }
        }
      }

      return bIsSelected;
    }

    private bool APermissionIsSelected()
    {
      bool bIsSelected = false;

      foreach (DataGridViewRow oPermissionRow in this.dgvPermissions.Rows)
      {
        bool bTest = false;

        if (bool.TryParse(oPermissionRow.Cells[this.m_iPermissionCheckBoxColumn].Value.ToString(), out bTest))
        {
          if (bTest)
          {
            bIsSelected = true;
            break;
          }
        }
      }

      return bIsSelected;
    }

    /// <summary>
    /// SelectedIndex is -1 when nothing is chosen. Both -1 and index 0 count as no group.
    /// </summary>
    private bool AGroupIsSet()
    { 
      return this.cboGroups.SelectedIndex > 0;
    }

    /// <summary>
    /// Finds the group with the given ID in the list of groups.
    /// </summary>
    /// <param name="groupID">the ID of the group to find</param>
    /// <returns>the matching group, or null if none matches</returns>
    private GroupData GetGroupDataFromGroupList(Guid groupID)
    {
      // Linear search over m_lGroups that returns the first match, or null when no group has the
      // ID.
      GroupData oGroupData = null;

      foreach (GroupData oGroup in this.m_lGroups)
      {
        if (oGroup.GroupID == groupID)
        {
          oGroupData = oGroup;
          break;
        }
      }

      return oGroupData;
    }

    /// <summary>
    /// Updates the form's controls based on what action will be performed.
    /// </summary>
    /// <param name="actionType"></param>
    private void UpdateFormForNewActionType(ActionTypes actionType)
    {
      if (this.InvokeRequired)
      {
        this.BeginInvoke(new UpdateFormForNewActionTypeDelegate(UpdateFormForNewActionType), 
          new object[] { actionType });
        return;
      }

      // Stored before the panels change, so later saves and save checks use the new mode.
      this.m_oActionType = actionType;

      switch (this.m_oActionType)
      {
        case ActionTypes.AddPermissions:
        case ActionTypes.RemovePermissions:
          this.pnlGroups.Visible = false;
          this.pnlPermissions.Visible = true;
          // These captions are set in code and replace any resource text the group box had.
          this.gbxGroupsAndPermissions.Text = "Available permissions to update";
          break;
        case ActionTypes.ChangeGroup:
          this.pnlGroups.Visible = true;
          this.pnlPermissions.Visible = false;
          this.gbxGroupsAndPermissions.Text = "Groups";
          break;
      }
    }

    private void UpdateGroupColumnForUsers()
    {
      foreach (DataGridViewRow oRow in this.dgvUsers.Rows)
      {
        // Only rows whose Tag holds a user are refreshed.
        if (oRow.Tag is UserDataMgt)
        {
          UserDataMgt oUser = (UserDataMgt)oRow.Tag;
          oRow.Cells[this.m_iUserGroupColumn].Value = oUser.GroupName;
        }
      }
    }
    #endregion

    #region General Methods
    private bool VerifyApplyChanges()
    {
      bool bApply = false;

      // Only a Yes answer applies; closing the box counts as No.
      bApply = MessageBox.Show("Are you sure you want to apply all current changes?",
        "Global Security Settings",
        MessageBoxButtons.YesNo) == DialogResult.Yes;

      return bApply;
    }

    private void DisplayConfirmationMessage()
    {
      MessageBox.Show("Your changes have been applied",
        "Global Security Settings");
    }
    #endregion
    #endregion

    #endregion
  } //end of FormGlobalPermissionChange
}//end of ZALDETIA.UserManagement
