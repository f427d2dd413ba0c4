/*
 * Edits security groups: the user picks a group, sees every known security setting as a checkable
 * row with its value, sets the application-access boxes, and saves both through the remote data
 * access object. Groups sit in m_GroupSecuritysList in the same order as the combo items, so the
 * combo's SelectedIndex is used directly as the list index. Each row's Tag holds a
 * SecuritySettings object whose Numbering is its index in m_SecuritySettingsList, and row edits
 * reach the list that the save walks through that index. Selecting a group rebuilds the rows from
 * the group's security XML and the boxes from its application links, and saving writes the checked
 * entries back as XML. The bInitialize flag mutes ItemCheck handling during bulk changes, and
 * m_bIsDirty decides whether closing asks for confirmation.
 */
#pragma warning disable 1591

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// Summary description for FormManageGroupSecurity.
    /// </summary>
    public partial class FormManageGroupSecurity : System.Windows.Forms.Form
    {
        /// <summary>
        /// Gives the form help-button and F1 help; the constructor sets it to open one topic of the
        /// help file.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Group_Security/Manage_Group_Security_Settings_Form.htm";
        /// <summary>
        /// Groups from the data access layer, kept in the same order as the cbochooseGroup items so
        /// that a combo index is also an index here; cmdCreate_Click appends to both, and
        /// cmdDeleteGroup_Click removes from both at the same position.
        /// </summary>
        private ZALDETIA.CommonLibrary.GroupSecuritysList m_GroupSecuritysList;
        /// <summary>
        /// All security settings; each entry's Numbering is set to its position in this list, and
        /// UpdateListView and miChangeSettings_Click use it to find the entry from a row's Tag.
        /// PopulateListView also appends the selected group's custom points here.
        /// </summary>
        private ZALDETIA.CommonLibrary.SecuritySettingsList m_SecuritySettingsList;
        private ZALDETIA.ApplicationObject.clsApplicationObject AppObj = null;
        private ZALDETIA.IDataAccess.ARemoteDataAccessSQL m_RDA = null;
        /// <summary>
        /// While true, lvSecurity_ItemCheck ignores check changes, so code that sets Checked on
        /// many rows does not run UpdateListView for each one and does not overwrite their values.
        /// </summary>
        private bool bInitialize = false;
        /// <summary>
        /// Set by any setting or application-access change and cleared when a group is loaded or
        /// saved; FormManageGroupSecurity_Closing asks before discarding changes only when it is
        /// set.
        /// </summary>
        private bool m_bIsDirty = false;
        /// <summary>
        /// Kept only to be passed to FormUsersInGroupDetailed in btnShowUsersInGroup_Click.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints = null;
        /// <summary>
        /// Attributes parsed from the selected group's XML. PopulateListView removes each matched
        /// attribute, so the ones left over are the custom points; cmdSave_Click clears it and
        /// refills it from the checked settings before writing it back as XML.
        /// </summary>
        private SecurityAttributeList lSecurityAttributes;

        /// <summary>
        /// Row comparer for lvSecurity; lvSecurity_ColumnClick changes its column and direction and
        /// then re-sorts.
        /// </summary>
        private ListViewColumnSorter lvwColumnSorter;

        public FormManageGroupSecurity(ZALDETIA.ApplicationObject.clsApplicationObject oAppObj, Icon oIcon, AProgrammingPoints oProgrammingPoints)
        {
            AppObj = oAppObj;
            // Must be read before Initialize below, which loads groups, settings and applications
            // through it.
            m_RDA = AppObj.RemoteDataAccessSQL;
            m_bIsDirty = false;

            // Creates the controls; the help provider, the sorter and the button states below all
            // need them to exist.
            InitializeComponent();

            //
            // Help Provider
            //
            hpHelpProvider = new HelpProvider();
            // The title-bar help button only appears because minimize and maximize are off for
            // this dialog; the provider opens the configured topic through the Topic navigator.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            lvwColumnSorter = new ListViewColumnSorter();
            // Rows carry their SecuritySettings in Tag, so sorting changes only the display order
            // and not how a row finds its data.
            this.lvSecurity.ListViewItemSorter = lvwColumnSorter;
            
            Initialize();
            this.Icon = oIcon;

            // Group actions stay off until a group is chosen; cbochooseGroup_SelectedIndexChanged
            // turns them on.
            cmdEditGroup.Enabled = false;
            cmdAddSettings.Enabled = false;
            cmdSaveSettings.Enabled = false;
            cmdCancel.Enabled = false;
            cmdDeleteGroup.Enabled = false;
            cmdDeleteSettings.Enabled = false;
            this.btnShowUsersInGroup.Enabled = false;

            // chkEMU visibility is set only here, from configuration; PopulateAppAccess checks
            // this box but never changes its visibility.
            chkEMU.Visible = AppObj.AppConfig.ShowUpgraderInApplicationAccess;

            m_oProgrammingPoints = oProgrammingPoints;
        }

        protected override void Dispose( bool disposing )
        {
            base.Dispose( disposing );
        }

        /// <summary>
        /// First asks for an optional source group to copy, then opens the add form, prefilled from
        /// that source when the copy form returned OK and blank otherwise. On OK the new group is
        /// appended to both the group list and the combo, so their indexes stay aligned: with three
        /// groups, the new one lands at index 3 in both. The user-security cache is then cleared.
        /// </summary>
        private void cmdCreate_Click(object sender, System.EventArgs e)
        {
            // The wait cursor covers only building the form; the default cursor is back before the
            // modal dialog opens.
            this.Cursor = Cursors.WaitCursor;
            FormCopyGroupInfo oFormCopyGroupInfo = new FormCopyGroupInfo(AppObj, this.Icon);
            this.Cursor = Cursors.Default;
            oFormCopyGroupInfo.ShowDialog();

            this.Cursor = Cursors.WaitCursor;
            FormAddEditGroupInfo frmAddEditGroupInfo = new FormAddEditGroupInfo(AppObj, this.Icon, false);
            this.Cursor = Cursors.Default;

            if (oFormCopyGroupInfo.DialogResult == DialogResult.OK)
            {
                GroupSecuritys oGroupSecuritys = oFormCopyGroupInfo.SelectedGroup;
                // The name is trimmed before the prefix is added, so a source named "Admins "
                // becomes "Copy of Admins".
                frmAddEditGroupInfo.GroupName                   = "Copy of "+ oGroupSecuritys.GroupName.ToString().Trim();
                frmAddEditGroupInfo.GroupDescription            = "Copy of "+ oGroupSecuritys.GroupDescription.ToString().Trim();
                frmAddEditGroupInfo.GroupSecurityLevel          = oGroupSecuritys.GroupSecurityLevel;
                frmAddEditGroupInfo.OrderBy                     = oGroupSecuritys.OrderBy;
                // The copy starts without an integration ID but takes the source's level, order,
                // security XML and ID as SourceGroupId.
                frmAddEditGroupInfo.IntegrationID               = string.Empty;
                frmAddEditGroupInfo.GroupSecurityXML            = oGroupSecuritys.GroupSecurityXML;
                frmAddEditGroupInfo.IsDirty                     = false;
                frmAddEditGroupInfo.SourceGroupId = oGroupSecuritys.GroupID;
            }

            frmAddEditGroupInfo.ShowDialog();

            if (frmAddEditGroupInfo.DialogResult == DialogResult.OK)
            {
                GroupSecuritys oGroupSecuritys = new GroupSecuritys();
                oGroupSecuritys.GroupID            = frmAddEditGroupInfo.GroupID;
                oGroupSecuritys.GroupName          = frmAddEditGroupInfo.GroupName;
                oGroupSecuritys.GroupDescription   = frmAddEditGroupInfo.GroupDescription;
                oGroupSecuritys.IntegrationID      = frmAddEditGroupInfo.IntegrationID;
                oGroupSecuritys.GroupSecurityLevel = frmAddEditGroupInfo.GroupSecurityLevel;
                oGroupSecuritys.OrderBy            = frmAddEditGroupInfo.OrderBy;
                oGroupSecuritys.GroupSecurityXML   = frmAddEditGroupInfo.GroupSecurityXML;

                // Appended at the end and not re-sorted, matching the combo item added next.
                m_GroupSecuritysList.Add(oGroupSecuritys);

                cbochooseGroup.Items.Add(oGroupSecuritys.GroupName);

                AppObj.LocalDataAccess.ClearUserSecurityCache();

            }

            // Disposed only after all of its values have been read.
            frmAddEditGroupInfo.Dispose();
            frmAddEditGroupInfo = null;
        }

        /// <summary>
        /// Relies on a selected group; the button is enabled only once one is chosen, and the
        /// SelectedIndex of -1 it would otherwise see is not a valid list index.
        /// </summary>
        private void cmdEdit_Click(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            FormAddEditGroupInfo frmAddEditGroupInfo = new FormAddEditGroupInfo(AppObj, this.Icon, true);
            this.Cursor = Cursors.Default;

            // This object is edited in place, so the values written after OK change
            // m_GroupSecuritysList directly.
            GroupSecuritys oGroupSecuritys = m_GroupSecuritysList[cbochooseGroup.SelectedIndex];
            frmAddEditGroupInfo.GroupID            = oGroupSecuritys.GroupID;
            frmAddEditGroupInfo.GroupName          = oGroupSecuritys.GroupName.ToString();
            frmAddEditGroupInfo.GroupDescription   = oGroupSecuritys.GroupDescription.ToString();
            frmAddEditGroupInfo.GroupSecurityLevel = oGroupSecuritys.GroupSecurityLevel;
            frmAddEditGroupInfo.IntegrationID      = oGroupSecuritys.IntegrationID;
            frmAddEditGroupInfo.OrderBy            = oGroupSecuritys.OrderBy;
            frmAddEditGroupInfo.GroupSecurityXML   = oGroupSecuritys.GroupSecurityXML;
            frmAddEditGroupInfo.IsDirty            = false;

            frmAddEditGroupInfo.ShowDialog();

            if (frmAddEditGroupInfo.DialogResult == DialogResult.OK)
            {
                oGroupSecuritys.GroupID            = frmAddEditGroupInfo.GroupID;
                oGroupSecuritys.GroupName          = frmAddEditGroupInfo.GroupName;
                oGroupSecuritys.GroupDescription   = frmAddEditGroupInfo.GroupDescription;
                oGroupSecuritys.GroupSecurityLevel = frmAddEditGroupInfo.GroupSecurityLevel;
                oGroupSecuritys.IntegrationID      = frmAddEditGroupInfo.IntegrationID;
                oGroupSecuritys.OrderBy            = frmAddEditGroupInfo.OrderBy;

                // The combo is rebuilt so a renamed group shows its new name, which drops the
                // selection; setting Text afterwards reselects the group by name, and that
                // selection change reloads its rows and boxes.
                PopulateComboGroups();
                cbochooseGroup.Text = frmAddEditGroupInfo.GroupName;

                AppObj.LocalDataAccess.ClearUserSecurityCache();
            }

            frmAddEditGroupInfo.Dispose();
            frmAddEditGroupInfo = null;
        }

        /// <summary>
        /// Adds a new setting through FormAddSecuritySettings; on OK it is added unchecked with the
        /// value "N/A". Numbering is the count taken before Add, so it equals the new entry's
        /// index: with 40 settings the new one gets Numbering 40, the 41st slot. Its fourth column
        /// is empty, which makes it deletable by cmdDeleteSettings_Click.
        /// </summary>
        private void cmdAddSecuritySettings_Click(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            FormAddSecuritySettings frmAddSecuritySettings = new FormAddSecuritySettings(AppObj, this.Icon, false);
            this.Cursor = Cursors.Default;
            frmAddSecuritySettings.ShowDialog();

            if (frmAddSecuritySettings.DialogResult == DialogResult.OK)
            {
                SecuritySettings oSecuritySettings = new SecuritySettings();
                oSecuritySettings.ApplicationID      = frmAddSecuritySettings.ApplicationID;
                oSecuritySettings.SecuritySettingID  = frmAddSecuritySettings.SecuritySettingID;
                oSecuritySettings.SecurityName       = frmAddSecuritySettings.SecurityName;
                oSecuritySettings.ShortDescription   = frmAddSecuritySettings.ShortDescription;
                oSecuritySettings.LongDescription    = frmAddSecuritySettings.LongDescription;
                oSecuritySettings.Checked            = false;
                oSecuritySettings.Value              = "N/A";
                oSecuritySettings.Numbering          = m_SecuritySettingsList.Count;

                m_SecuritySettingsList.Add(oSecuritySettings);

                // BeginUpdate and EndUpdate hold repainting until the row is complete.
                this.lvSecurity.BeginUpdate();
                ListViewItem li = new ListViewItem();
                li.Text = oSecuritySettings.SecurityName;
                li.SubItems.Add(oSecuritySettings.ShortDescription);
                li.SubItems.Add("N/A".ToString());
                li.SubItems.Add("");
                li.Tag = oSecuritySettings; //Tag = object.  Store the SecuritySettings object with tag property and retrieve i when crunching dataset.
                li.Checked = false;
                lvSecurity.Items.Add(li);
                this.lvSecurity.EndUpdate();
                this.lvSecurity.Refresh();

                AppObj.LocalDataAccess.ClearUserSecurityCache();
            }

            frmAddSecuritySettings.Dispose();
            frmAddSecuritySettings = null;

        }

        /// <summary>
        /// Applies one value from FormChangeSettings to every selected row. bInitialize is raised
        /// first because setting Checked here would otherwise go through UpdateListView, which
        /// resets the value to "1" and would replace the one just entered.
        /// </summary>
        private void miChangeSettings_Click(object sender, System.EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            FormChangeSettings frmChangeSettings = new FormChangeSettings(this.Icon);
            this.Cursor = Cursors.Default;
            frmChangeSettings.ShowDialog();

            if (frmChangeSettings.DialogResult == DialogResult.OK)
            {
                this.bInitialize = true; //turn event off for now.

                this.lvSecurity.BeginUpdate();
                // Marked dirty before the loop, so an OK with no selected rows still counts as a
                // change.
                this.m_bIsDirty = true;

                for (int i = 0; i < this.lvSecurity.SelectedItems.Count; i++)
                {
                    string strValue = frmChangeSettings.Value;
                    // A row that is unchecked becomes checked only for "0" to "3"; any other value
                    // leaves it unchecked and shows "N/A". A row that is already checked takes the
                    // entered text as it is. For example, an unchecked row with "2" becomes
                    // checked and shows "2", with "7" it stays unchecked and shows "N/A", and a
                    // checked row with "7" shows "7".
                    ListViewItem li = this.lvSecurity.SelectedItems[i];
                    //set checked property to true.
                    if(!li.Checked)
                        if (strValue == "3" || strValue == "2" || strValue == "1" || strValue == "0")
                            li.Checked = true;
                        else
                            strValue = "N/A";

                    //update subitem "Value".
                    li.SubItems[2].Text = strValue;

                    SecuritySettings oSecuritySettings  = (SecuritySettings)this.lvSecurity.SelectedItems[i].Tag;
                    oSecuritySettings.Value   = strValue;

                    // The Tag object and the list entry at Numbering get the same value and check
                    // state, because cmdSave_Click reads m_SecuritySettingsList, not the rows.
                    SecuritySettings oSecuritySettingsObj= m_SecuritySettingsList[oSecuritySettings.Numbering];
                    oSecuritySettingsObj.Value   = strValue;
                    oSecuritySettingsObj.Checked = li.Checked;
                }

                this.lvSecurity.EndUpdate();

                this.lvSecurity.Refresh();
                // Cleared again only after every selected row is done.
                this.bInitialize = false; //turn event back on.

                AppObj.LocalDataAccess.ClearUserSecurityCache();
            }
            frmChangeSettings.Dispose();
            frmChangeSettings = null;
        }

        /// <summary>
        /// Loads groups and settings, fills the combo, and resets every application box to disabled
        /// and unchecked. The CalnoVio box starts hidden and is shown only if an application
        /// named "calnovio" or "scheduler" exists.
        /// </summary>
        private void Initialize()
        {
            InitializeGroups();
            PopulateComboGroups();

            ApplicationsList oApplicationsList = new ApplicationsList();
            oApplicationsList = m_RDA.GetApplications();
            this.chkCenterPoint.Enabled = false;
            this.chkCenterPoint.Checked = false;

            this.chkCalnoVio.Enabled = false;
            this.chkCalnoVio.Checked = false;
            this.chkCalnoVio.Visible = false;

            this.chkPKTools.Enabled = false;
            this.chkPKTools.Checked = false;

            this.chkCreateNewPK.Enabled = false;
            this.chkCreateNewPK.Checked = false;

            this.chkEMU.Enabled = false;
            this.chkEMU.Checked = false;
            
            this.chkCacheManager.Enabled = false;
            this.chkCacheManager.Checked = false;
            
            // This loop only decides whether chkCalnoVio is shown; the other boxes keep the
            // visibility set by the designer and the constructor.
            for (int i = 0; i < oApplicationsList.Count; i++)
            {
                ZALDETIA.CommonLibrary.Applications oApplications = oApplicationsList[i];

                // Names are trimmed and lowercased before comparing, so differences in case and
                // surrounding spaces do not matter. "scheduler" maps to the same box as
                // "calnovio".
                if (oApplications.ApplicationName.Trim().ToLower().CompareTo("calnovio") == 0 || oApplications.ApplicationName.Trim().ToLower().CompareTo("scheduler") == 0)
                    this.chkCalnoVio.Visible = true;
            }

            // Hidden on every load; nothing in this class shows it again.
            btnCleanUpSettings.Visible = false;
        }

        /// <summary>
        /// Reloads groups and settings from the data access layer and replaces both in-memory
        /// lists. This also drops any custom points PopulateListView appended and any unsaved
        /// values held in the old entries. It is called at start-up and after settings are deleted.
        /// </summary>
        private void InitializeGroups()
        {
            m_GroupSecuritysList = new GroupSecuritysList();
            m_GroupSecuritysList = m_RDA.GetGroupSecuritys();

            m_SecuritySettingsList = new SecuritySettingsList();
            m_SecuritySettingsList = m_RDA.GetSecuritySettings();
        }

        /// <summary>
        /// Rebuilds the combo from scratch in list order, so combo item i names
        /// m_GroupSecuritysList[i]. Clearing the items drops the current selection, and callers
        /// that need it reselect by name.
        /// </summary>
        private void PopulateComboGroups()
        {
            cbochooseGroup.BeginUpdate();
            cbochooseGroup.Items.Clear();
            for (int i = 0; i < m_GroupSecuritysList.Count; i++)
            {
                GroupSecuritys oGroupSecuritys = m_GroupSecuritysList[i];
                cbochooseGroup.Items.Add(oGroupSecuritys.GroupName);
            }

            cbochooseGroup.EndUpdate();
        }

        /// <summary>
        /// Checks every row, not only the selected ones, and UpdateListView sets each value to "1";
        /// the flag stops the check change from also entering lvSecurity_ItemCheck.
        /// </summary>
        private void miCheckAll_Click(object sender, System.EventArgs e)
        {
            this.bInitialize = true; //turn event off for now.
            this.lvSecurity.BeginUpdate();
            for (int i = 0; i < this.lvSecurity.Items.Count; i++)
            {
                this.lvSecurity.Items[i].Checked = true;
                UpdateListView(i, true);
            }

            this.lvSecurity.EndUpdate();
            this.lvSecurity.Refresh();
            this.bInitialize = false; //turn event back on.
        }

        /// <summary>
        /// Unchecks every row, and UpdateListView sets each value to "N/A"; the same flag handling
        /// as in miCheckAll_Click applies.
        /// </summary>
        private void miUncheckAll_Click(object sender, System.EventArgs e)
        {
            this.bInitialize = true; //turn event off for now.
            this.lvSecurity.BeginUpdate();
            for (int i = 0; i < this.lvSecurity.Items.Count; i++)
            {
                this.lvSecurity.Items[i].Checked = false;
                UpdateListView(i, false);
            }

            this.lvSecurity.EndUpdate();
            this.lvSecurity.Refresh();
            this.bInitialize = false; //turn event back on.

        }

        /// <summary>
        /// Changes the selection only; check states and values stay as they are. With more than one
        /// row selected, the description label goes blank.
        /// </summary>
        private void miSelectAll_Click(object sender, System.EventArgs e)
        {
            for (int i = 0; i < this.lvSecurity.Items.Count; i++)
            {
                this.lvSecurity.Items[i].Selected = true;
            }
        }

        private void miUnselectAll_Click(object sender, System.EventArgs e)
        {
            for (int i = 0; i < this.lvSecurity.Items.Count; i++)
            {
                this.lvSecurity.Items[i].Selected = false;
            }
        }

        /// <summary>
        /// Runs on every selection change, including a change to -1 after a save or when the combo
        /// is cleared; for -1 both populate methods skip their group part. m_bIsDirty is cleared
        /// last because PopulateAppAccess sets check boxes, which raises
        /// ApplicationAccess_CheckedChanged and marks the form dirty.
        /// </summary>
        private void cbochooseGroup_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            cmdEditGroup.Enabled = true;
            cmdAddSettings.Enabled = true;
            cmdSaveSettings.Enabled = true;
            cmdCancel.Enabled = true;
            cmdDeleteGroup.Enabled = true;
            cmdDeleteSettings.Enabled = true;
            this.btnShowUsersInGroup.Enabled = true;
            // Replaced by the parsed list in PopulateListView whenever a group is selected.
            lSecurityAttributes = new ZALDETIA.User.SecurityAttributeList();
            PopulateListView();

            PopulateAppAccess();

            this.m_bIsDirty = false;
        }

        /// <summary>
        /// Populate list of security setting to show whether or not the group is enabled.
        /// </summary>
        private void PopulateListView()
        {
            if (cbochooseGroup.SelectedIndex != -1)
            {
                // Keeps ItemCheck quiet while rows are created with Checked set.
                this.bInitialize = true;

                ZALDETIA.CommonLibrary.GroupSecuritys oGroupSecuritys = m_GroupSecuritysList[cbochooseGroup.SelectedIndex];
                lSecurityAttributes = UserSecurityParser.ParseSecurityXML(oGroupSecuritys.GroupSecurityXML, true);

                this.lvSecurity.BeginUpdate();
                this.lvSecurity.Items.Clear();

                int iCounter = 0;
                ListViewItem li;
                string strValue;
                bool bChecked;
                // For each known setting, looks for a group attribute with the same name, ignoring
                // case and surrounding spaces. A match checks the row and shows the attribute
                // value as a 16-bit number, so a value of 2 shows "2"; no match leaves the row
                // unchecked with "N/A". Convert.ToInt16 throws for a value it cannot convert.
                for (int i = 0; i < m_SecuritySettingsList.Count; i++)
                {
                    strValue = "N/A";
                    bChecked = false;
                    SecuritySettings oSecuritySettingsObj = m_SecuritySettingsList[i];
                    for (int j = 0; j < lSecurityAttributes.Count; j++)
                    {
                        SecurityAttribute oSecurityAttribute = lSecurityAttributes[j];
                        if (oSecurityAttribute.Name.Trim().ToLower().Equals(oSecuritySettingsObj.SecurityName.Trim().ToLower()))
                        {
                            strValue = Convert.ToInt16(oSecurityAttribute.Value).ToString();                            
                            bChecked = true;
                            // Removing the matched attribute leaves only the unmatched ones for
                            // the custom loop below, and breaking right after RemoveAt avoids
                            // stepping over the next element.
                            lSecurityAttributes.RemoveAt(j); //remove item from list when this item is found.
                            break;
                        }
                    }

                    oSecuritySettingsObj.Checked = bChecked;
                    oSecuritySettingsObj.Value = strValue;
                    // Numbering equals i here, because iCounter starts at 0 and rises once per
                    // entry; the custom loop goes on from the same counter.
                    oSecuritySettingsObj.Numbering = iCounter;
                    iCounter++;
                    
                    li = new ListViewItem();
                    li.Text = oSecuritySettingsObj.SecurityName;
                    li.SubItems.Add(oSecuritySettingsObj.ShortDescription);
                    li.SubItems.Add(strValue.ToString());
                    li.Tag = oSecuritySettingsObj;  //Tag = object.  Store the SecuritySettings object with tag property and retrieve i when crunching dataset.
                    li.Checked = bChecked;
                    // The fourth column shows the version a setting was added in;
                    // cmdDeleteSettings_Click treats an empty value there as a custom setting.
                    li.SubItems.Add(oSecuritySettingsObj.VersionAdded);
                    lvSecurity.Items.Add(li);
                }

                //Custom Security Points (that are NOT in the tblSecuritySettings).
                for (int i = 0; i < lSecurityAttributes.Count; i++)
                {
                    strValue = "N/A";                    
                    SecurityAttribute oSecurityAttribute = lSecurityAttributes[i];
                    strValue = Convert.ToInt16(oSecurityAttribute.Value).ToString();
                    // A custom point becomes a SecuritySettings with empty IDs, checked, and with
                    // its name in every text field. cmdSave_Click gives any entry with an empty ID
                    // a new Guid and sends it as a new setting.
                    SecuritySettings oSecuritySettingsObj = new SecuritySettings();

                    oSecuritySettingsObj.ApplicationID = Guid.Empty;
                    oSecuritySettingsObj.SecuritySettingID = System.Guid.Empty;
                    oSecuritySettingsObj.SecurityName = oSecurityAttribute.Name.Trim();
                    oSecuritySettingsObj.ShortDescription = oSecurityAttribute.Name.Trim();
                    oSecuritySettingsObj.LongDescription = oSecurityAttribute.Name.Trim();
                    oSecuritySettingsObj.Checked = true;
                    oSecuritySettingsObj.Value = strValue;
                    oSecuritySettingsObj.Numbering = iCounter;
                    // Appended to the shared list, so Numbering from iCounter matches its new
                    // index: with 40 known settings the first custom point sits at index 40.
                    m_SecuritySettingsList.Add(oSecuritySettingsObj);

                    li = new ListViewItem();
                    li.Text = oSecuritySettingsObj.SecurityName;
                    li.SubItems.Add(oSecurityAttribute.Name.Trim());
                    li.SubItems.Add(strValue.ToString());
                    li.SubItems.Add("");
                    li.Tag = oSecuritySettingsObj;  //Tag = object.  Store the SecuritySettings object with tag property and retrieve i when crunching dataset.
                    li.Checked = true;
                    lvSecurity.Items.Add(li);
                    iCounter++;
                }

                this.lvSecurity.EndUpdate();
                this.lvSecurity.Refresh();
                this.bInitialize = false; //turn event back on.
            }
        }

        /// <summary>
        /// Resets all six boxes, then, for a selected group, enables them and checks each
        /// application linked to the group; names are trimmed and lowercased first, so "
        /// CacheManager" matches "cachemanager", and unknown names are ignored. Last, each
        /// application flagged AllUsers == 1 forces its box checked and disabled, and because
        /// cmdSave_Click counts only enabled boxes, such an application is saved as not linked.
        /// </summary>
        private void PopulateAppAccess()
        {
            this.chkCenterPoint.Checked = false;
            this.chkCalnoVio.Checked = false;
            this.chkPKTools.Checked = false;
            this.chkCreateNewPK.Checked = false;
            this.chkEMU.Checked = false;
            this.chkCacheManager.Checked = false;

            this.chkCenterPoint.Enabled = false;
            this.chkCalnoVio.Enabled = false;
            this.chkPKTools.Enabled = false;
            this.chkCreateNewPK.Enabled = false;
            this.chkEMU.Enabled = false;
            this.chkCacheManager.Enabled = false;
            
            if (cbochooseGroup.SelectedIndex != -1)
            {
                this.chkCenterPoint.Enabled = true;
                this.chkCalnoVio.Enabled = true;
                this.chkPKTools.Enabled = true;
                this.chkCreateNewPK.Enabled = true;
                this.chkEMU.Enabled = true;
                this.chkCacheManager.Enabled = true;

                ZALDETIA.CommonLibrary.GroupSecuritys oGroupSecuritys = this.m_GroupSecuritysList[cbochooseGroup.SelectedIndex];
                Guid oGroupID = oGroupSecuritys.GroupID;

                List<string> oGroupsToAppsList = new List<string>();
                // The empty list is replaced by the call's result.
                oGroupsToAppsList = m_RDA.GetGroupsToApps(oGroupID);
                for (int i = 0; i < oGroupsToAppsList.Count; i++)
                {
                    string strAppName = ((string)oGroupsToAppsList[i]).Trim().ToLower();

                    switch (strAppName)
                    {
                        case "centerpoint":
                            this.chkCenterPoint.Checked = true;
                            this.chkCenterPoint.Visible = true;
                            break;

                        case "calnovio":
                            this.chkCalnoVio.Checked = true;
                            this.chkCalnoVio.Visible = true;
                            break;

                        // "scheduler" shares the CalnoVio box, so either link checks it.
                        case "scheduler":
                            this.chkCalnoVio.Checked = true;
                            this.chkCalnoVio.Visible = true;
                            break;

                        case "pktools":
                            this.chkPKTools.Checked = true;
                            this.chkPKTools.Visible = true;
                            break;

                        case "createnewpk":
                            this.chkCreateNewPK.Checked = true;
                            this.chkCreateNewPK.Visible = true;
                            break;

                        // The emu and cachemanager cases only check their boxes; their visibility
                        // stays as already set.
                        case "emu":
                            this.chkEMU.Checked = true;
                            break;

                        case "cachemanager":
                            this.chkCacheManager.Checked = true;
                            break;
                    }
                }

                ApplicationsList oApplicationsList = new ApplicationsList();
                // Read again on each group selection, so this sees the current application list,
                // not the one Initialize read.
                oApplicationsList = m_RDA.GetApplications();
                for (int i = 0; i < oApplicationsList.Count; i++)
                {
                    ZALDETIA.CommonLibrary.Applications oApplications = oApplicationsList[i];

                    // The else-if chain means each application matches at most one branch.
                    if (oApplications.ApplicationName.Trim().ToLower().CompareTo("centerpoint") == 0 && oApplications.AllUsers==1)
                    {
                        this.chkCenterPoint.Enabled = false;
                        this.chkCenterPoint.Checked = true;
                    }
                    else if ((oApplications.ApplicationName.Trim().ToLower().CompareTo("calnovio") == 0 || oApplications.ApplicationName.Trim().ToLower().CompareTo("scheduler") == 0) && oApplications.AllUsers==1)
                    {
                        this.chkCalnoVio.Enabled = false;
                        this.chkCalnoVio.Checked = true;                
                    }
                    else if (oApplications.ApplicationName.Trim().ToLower().CompareTo("pktools") == 0 && oApplications.AllUsers == 1)
                    {
                        this.chkPKTools.Enabled = false;
                        this.chkPKTools.Checked = true;
                    }
                    else if (oApplications.ApplicationName.Trim().ToLower().CompareTo("createnewpk") == 0 && oApplications.AllUsers == 1)
                    {
                        this.chkCreateNewPK.Enabled = false;
                        this.chkCreateNewPK.Checked = true;
                    }
                    else if (oApplications.ApplicationName.Trim().ToLower().CompareTo("emu") == 0 && oApplications.AllUsers == 1)
                    {
                        this.chkEMU.Enabled = false;
                        this.chkEMU.Checked = true;
                    }
                    else if (oApplications.ApplicationName.Trim().ToLower().CompareTo("cachemanager") == 0 && oApplications.AllUsers == 1)
                    {
                        this.chkCacheManager.Enabled = false;
                        this.chkCacheManager.Checked = true;
                    }
                }
            }
        }

        /// <summary>
        /// Exactly one selected row shows its long description, no selection shows the explanation
        /// text, and two or more show nothing. With the count fixed at 1, the loop runs once.
        /// </summary>
        private void lvSecurity_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            if (this.lvSecurity.SelectedItems.Count == 1)
            {
                for (int i = 0; i < this.lvSecurity.SelectedItems.Count; i++)
                {
                    SecuritySettings oSecuritySettings = (SecuritySettings)this.lvSecurity.SelectedItems[i].Tag;
                    lblLongDescription.Text = oSecuritySettings.LongDescription;
                    
                }
            }
            else
            {
                lblLongDescription.Text = string.Empty;
                if (this.lvSecurity.SelectedItems.Count == 0)
                {
                    lblLongDescription.Text = UserManagementResources.Strings.SecuritySettingDescriptionExplanation;
                }
            }
            Cursor.Current = Cursors.Default;

        }

        /// <summary>
        /// Saves in two steps: first the application links from the boxes, then the group's
        /// security XML with its new and assigned settings. At least one checked row is required.
        /// Any exception inside the block is caught and reported in a message box, and the form
        /// then keeps its selection and rows.
        /// </summary>
        private void cmdSave_Click(object sender, System.EventArgs e)
        {
            try
            {
                //This is for when the 'Checked' checkbox is cleared for 'everything'.
                if (this.lvSecurity.CheckedItems.Count <= 0)
                {
                    ZALDETIABox.Show(UserManagementResources.Strings.YouMustAssignAtLeastOneSecuritySettingToTheGroup, UserManagementResources.Strings.AssignSetting, MessageBoxButtons.OK);
                    return;
                }

                ZALDETIA.CommonLibrary.GroupSecuritys oGroupSecuritys = m_GroupSecuritysList[cbochooseGroup.SelectedIndex];

                bool bHasCenterPointAccess = false;
                bool bHasCalnoVioAccess = false;
                bool bHasPKToolsAccess = false;
                bool bHasCreatePKAccess = false;
                bool bHasEMUAccess = false;
                bool bHasCacheManagerAccess = false;
                
                // A box counts only when it is enabled and checked, so the boxes forced on for
                // AllUsers applications are sent as false.
                if (this.chkCenterPoint.Enabled && this.chkCenterPoint.Checked)
                    bHasCenterPointAccess = true;

                if (this.chkCalnoVio.Enabled && this.chkCalnoVio.Checked)
                    bHasCalnoVioAccess = true;

                if (this.chkPKTools.Enabled && this.chkPKTools.Checked)
                    bHasPKToolsAccess = true;

                if (this.chkCreateNewPK.Enabled && this.chkCreateNewPK.Checked)
                    bHasCreatePKAccess = true;

                if (this.chkEMU.Enabled && this.chkEMU.Checked)
                    bHasEMUAccess = true;
                
                if(this.chkCacheManager.Enabled && this.chkCacheManager.Checked)                    
                    bHasCacheManagerAccess = true;

                m_RDA.SaveGroupsToApps(
                    oGroupSecuritys.GroupID,
                    bHasCenterPointAccess,
                    bHasCalnoVioAccess,
                    bHasPKToolsAccess,
                    bHasCreatePKAccess,
                    bHasEMUAccess,
                    bHasCacheManagerAccess);

                SecuritySettingsList oSecuritySettingsList = new SecuritySettingsList();            //SecuritySettings objects to be added to datatable.
                SecuritySettingsList oAssignedSecuritySettingsList = new SecuritySettingsList();    //SecuritySettings objects (only ones checked) that will be updated to the dataset.
                // Rebuilt from scratch, so the XML holds only the entries now checked in
                // m_SecuritySettingsList.
                lSecurityAttributes.Clear();
                for (int i = 0; i < m_SecuritySettingsList.Count; i++)
                {
                    SecuritySettings oSecuritySettingsObj = m_SecuritySettingsList[i];

                    if (oSecuritySettingsObj.Checked)
                    {
                        short iIndex;
                        // TryParse leaves iIndex at 0 when Value is not a number, so "3" is stored
                        // as 3 and a checked entry still holding "N/A" is stored as 0.
                        short.TryParse(oSecuritySettingsObj.Value, out iIndex);
                        SecurityAttribute oSecurityAttribute = new SecurityAttribute(oSecuritySettingsObj.SecurityName, iIndex);
                        lSecurityAttributes.Add(oSecurityAttribute);
                    }

                    // An empty ID marks an entry that is not yet in the settings store, such as a
                    // custom point from PopulateListView; it gets a new Guid and joins the list of
                    // settings to insert. Comparing the strings gives the same result as comparing
                    // the Guids.
                    if (oSecuritySettingsObj.SecuritySettingID.ToString() == System.Guid.Empty.ToString())
                    {
                        oSecuritySettingsObj.SecuritySettingID = System.Guid.NewGuid();
                        oSecuritySettingsList.Add(oSecuritySettingsObj);
                    }

                    //Only accumulate what is Checked/Enabled in the dataset.
                    if (oSecuritySettingsObj.Checked)
                        oAssignedSecuritySettingsList.Add(oSecuritySettingsObj);
                }

                // Written into the in-memory group as well, so reselecting it shows the saved
                // values without a reload.
                oGroupSecuritys.GroupSecurityXML = UserSecurityParser.CreateSecurityXML(lSecurityAttributes);

                m_RDA.UpdateGroupSecurityAndSecurityPermissions(oGroupSecuritys, oSecuritySettingsList, oAssignedSecuritySettingsList);

                // Clearing the selection raises cbochooseGroup_SelectedIndexChanged, which
                // switches the buttons back on and disables the application boxes but leaves the
                // rows; the lines below clear the rows and switch the buttons off again.
                cbochooseGroup.SelectedIndex = -1;
                this.lvSecurity.BeginUpdate();
                this.lvSecurity.Items.Clear();
                this.lvSecurity.EndUpdate();
                this.lvSecurity.Refresh();
                lblLongDescription.Text = UserManagementResources.Strings.SecuritySettingDescriptionExplanation;

                cmdEditGroup.Enabled = false;
                cmdAddSettings.Enabled = false;
                cmdSaveSettings.Enabled = false;
                cmdCancel.Enabled = false;
                cmdDeleteGroup.Enabled = false;
                cmdDeleteSettings.Enabled = false;
                this.btnShowUsersInGroup.Enabled = false;
                // Cleared so that closing right after a save does not ask.
                this.m_bIsDirty = false;
            }
            catch
            {
                ZALDETIABox.Show(UserManagementResources.Strings.ThisGroupSSecuritySettingsCouldNotBeSavedPleaseCheckToBeSureThatTheChosenSettingsAreValid, UserManagementResources.Strings.Failure, MessageBoxButtons.OK);

            }
        }

        /// <summary>
        /// ItemCheck fires before the check state changes, so NewValue is the state about to apply:
        /// CheckState.Checked gives true, and Unchecked or Indeterminate give false. Bulk code sets
        /// bInitialize to skip this.
        /// </summary>
        private void lvSecurity_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (!this.bInitialize)
            {
                UpdateListView(e.Index, e.NewValue.ToString() == "Checked" ? true : false);
            }
        }

        /// <summary>
        /// Toggling a row resets its value to "1" when checked or "N/A" when unchecked, replacing
        /// any value set through miChangeSettings_Click. iIndex is the row's current display
        /// position, which can differ from Numbering after sorting; the Tag object and the list
        /// entry at Numbering both get the change.
        /// </summary>
        private void UpdateListView(int iIndex, bool bChecked)
        {
            ListViewItem li = this.lvSecurity.Items[iIndex];
            SecuritySettings oSecuritySettings = (SecuritySettings)this.lvSecurity.Items[iIndex].Tag;
            oSecuritySettings.Checked = bChecked;
            oSecuritySettings.Value = bChecked ? "1" : "N/A";

            // Setting Checked raises ItemCheck again, and the flag stops that nested call from
            // running this method a second time.
            this.bInitialize = true; //turn event off for now.
            li.Checked = bChecked;
            this.bInitialize = false; //turn event back on.

            li.SubItems[2].Text = bChecked ? "1" : "N/A";
            this.m_bIsDirty = true;

            SecuritySettings oSecuritySettingsObj = m_SecuritySettingsList[oSecuritySettings.Numbering];
            oSecuritySettingsObj.Checked = bChecked;
            oSecuritySettingsObj.Value = bChecked ? "1" : "N/A";
        }

        /// <summary>
        /// Change Settings needs at least one selected row; Edit Security needs exactly one.
        /// </summary>
        private void contextMenu1_Popup(object sender, System.EventArgs e)
        {
            bool bSelectedItem = false;

            if (lvSecurity.SelectedItems.Count > 0)
                bSelectedItem = true;

            if (bSelectedItem)
                miChangeSettings.Enabled = true;
            else
                miChangeSettings.Enabled = false;

            if (lvSecurity.SelectedItems.Count == 1)
                miEditSecurity.Enabled = true;
            else
                miEditSecurity.Enabled = false;

        }

        /// <summary>
        /// Asks only when a group is selected and changes are unsaved; answering No keeps the form
        /// open. cmdCancel has the Cancel dialog result, so clicking it also closes the form and
        /// comes through here.
        /// </summary>
        private void FormManageGroupSecurity_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (cbochooseGroup.SelectedIndex != -1)
            {
                if (this.m_bIsDirty)
                {
                    if (ZALDETIABox.Show(UserManagementResources.Strings.AreYouSureYouWantToCancelAnyChangesWillNotBeSaved, UserManagementResources.Strings.SaveGroupInformation, MessageBoxButtons.YesNo) == DialogResult.No)
                        e.Cancel = true;
                    else
                        e.Cancel = false;
                }
            }
        }

        /// <summary>
        /// Renames and redescribes the single selected setting through FormAddSecuritySettings in
        /// edit mode. Only the row's Tag object and the visible columns change here; the value and
        /// check state stay as they were.
        /// </summary>
        private void miEditSecurity_Click(object sender, System.EventArgs e)
        {
            if (this.lvSecurity.SelectedItems.Count == 1)
            {
                this.Cursor = Cursors.WaitCursor;
                FormAddSecuritySettings frmAddSecuritySettings = new FormAddSecuritySettings(AppObj, this.Icon, true);
                this.Cursor = Cursors.Default;

                SecuritySettings oSecuritySettings = (SecuritySettings)this.lvSecurity.SelectedItems[0].Tag;
                frmAddSecuritySettings.ApplicationID        = oSecuritySettings.ApplicationID;
                frmAddSecuritySettings.SecuritySettingID    = oSecuritySettings.SecuritySettingID;
                frmAddSecuritySettings.SecurityName         = oSecuritySettings.SecurityName;
                frmAddSecuritySettings.ShortDescription     = oSecuritySettings.ShortDescription;
                frmAddSecuritySettings.LongDescription      = oSecuritySettings.LongDescription;
                frmAddSecuritySettings.IsDirty = false;

                frmAddSecuritySettings.ShowDialog();

                if (frmAddSecuritySettings.DialogResult == DialogResult.OK)
                {
                    SecuritySettings oSecuritySettingsObj = m_SecuritySettingsList[oSecuritySettings.Numbering];
                    oSecuritySettings.SecurityName       = frmAddSecuritySettings.SecurityName;
                    oSecuritySettings.ShortDescription   = frmAddSecuritySettings.ShortDescription;
                    oSecuritySettings.LongDescription    = frmAddSecuritySettings.LongDescription;

                    this.lvSecurity.BeginUpdate();
                    ListViewItem li = this.lvSecurity.SelectedItems[0];
                    // SubItems[0] is the row's own text, so this changes the name shown in the
                    // first column.
                    li.SubItems[0].Text = frmAddSecuritySettings.SecurityName;
                    li.SubItems[1].Text = frmAddSecuritySettings.ShortDescription;

                    this.lvSecurity.EndUpdate();
                    this.lvSecurity.Refresh();

                    lblLongDescription.Text = frmAddSecuritySettings.LongDescription;

                    AppObj.LocalDataAccess.ClearUserSecurityCache();
                }

                frmAddSecuritySettings.Dispose();
                frmAddSecuritySettings = null;
            }

        }

        /// <summary>
        /// A group that still has users is not deleted: their names are shown and the method
        /// returns. Otherwise, after confirmation, the group is deleted in the store and removed
        /// from the list and the combo, and the user-security cache is cleared.
        /// </summary>
        private void cmdDeleteGroup_Click(object sender, System.EventArgs e)
        {
            ZALDETIA.CommonLibrary.GroupSecuritys oGroupSecuritys = m_GroupSecuritysList[cbochooseGroup.SelectedIndex];
            Guid oGroupID = oGroupSecuritys.GroupID;
            System.Collections.Generic.List<string> UsersInGroup = 
                m_RDA.GetUsersInGroup(oGroupID);
            if (UsersInGroup.Count > 0)
            {
                this.Cursor = Cursors.WaitCursor;
                FormUsersInGroup frmUsersInGroup = new FormUsersInGroup(UsersInGroup);
                this.Cursor = Cursors.Default;
                frmUsersInGroup.ShowDialog();
                return;
            }
            if (ZALDETIABox.Show(UserManagementResources.Strings.AreYouSureYouWantToDeleteGroup + oGroupSecuritys.GroupName + "?", UserManagementResources.Strings.DeleteGroup, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                m_RDA.DeleteGroup(oGroupID);
                // The list entry is removed before the combo item, because removing the combo item
                // first would change SelectedIndex and this removal would then hit a different
                // group.
                m_GroupSecuritysList.RemoveAt(cbochooseGroup.SelectedIndex);
                cbochooseGroup.Items.RemoveAt(cbochooseGroup.SelectedIndex);
                // Selecting index 0 loads that group through the selection handler; with no groups
                // left there is no selection event, so the buttons are switched off here.
                if (cbochooseGroup.Items.Count > 0)
                    cbochooseGroup.SelectedIndex = 0;
                else
                {
                    cmdEditGroup.Enabled = false;
                    cmdAddSettings.Enabled = false;
                    cmdSaveSettings.Enabled = false;
                    cmdCancel.Enabled = false;
                    cmdDeleteGroup.Enabled = false;
                    cmdDeleteSettings.Enabled = false;
                    this.btnShowUsersInGroup.Enabled = false;
                }
                AppObj.LocalDataAccess.ClearUserSecurityCache();
            }
        }

        /// <summary>
        /// Only rows with an empty fourth column, which holds no version, count as custom and can
        /// be deleted. If none qualify, a message explains this and nothing happens. If only some
        /// qualify, the user is asked whether to go on with those. If all qualify, the user
        /// confirms first. Settings are deleted in the store by name.
        /// </summary>
        private void cmdDeleteSettings_Click(object sender, System.EventArgs e)
        {
            if (this.lvSecurity.SelectedItems.Count == 0)
                return;

            List<ListViewItem> toDelete = new List<ListViewItem>();
            foreach (ListViewItem li in lvSecurity.SelectedItems)
            {
                if ("" == li.SubItems[3].Text)
                {
                    toDelete.Add(li);
                }
            }

            if (toDelete.Count == 0)
            {
                ZALDETIABox.Show(UserManagementResources.Strings.TheSelectedSecuritySettingsAreReleasedByFENMEROAndCannotBeDeletedOnlyCustomSecuritySettingsMayBeDeleted, UserManagementResources.Strings.DeleteSecuritySettings);
                return;
            }
            else if (toDelete.Count < lvSecurity.SelectedItems.Count)
            {
                if (ZALDETIABox.Show(UserManagementResources.Strings.SomeOfTheSelectedSecuritySettingsAreReleasedByFENMEROAndCannotBeDeletedOnlyCustomSecuritySettingsMayBeDeletedWouldYouLikeToContinueDeletingTheSelectedCustomSecurityPoints, UserManagementResources.Strings.DeleteSecuritySettings, MessageBoxButtons.YesNo) == DialogResult.No)
                    return;
            }
            else
            {
                if (ZALDETIABox.Show(UserManagementResources.Strings.AreYouSureYouWantToDeleteAllOfTheSelectedSecuritySettingsThisWillRemoveTheSecurityPointsFromAllUsersAndGroupsThatContainItYouWillNotBeAbleToReAssignThisSecuritySettingUnlessItIsManuallyReAdded, UserManagementResources.Strings.DeleteSecuritySettings, MessageBoxButtons.YesNo) == DialogResult.No)
                    return;
            }

            // All store deletions run before any row is removed, so each row's Tag is still read
            // from a list that has not changed.
            foreach (ListViewItem li in toDelete)
            {
                SecuritySettings oSecuritySettings = (SecuritySettings)li.Tag;
                m_RDA.DeleteSecuritySettings(oSecuritySettings.SecurityName);
            }

            foreach (ListViewItem li in toDelete)
            {
                this.lvSecurity.Items.Remove(li);
            }

            // The group's name is kept so it can be reselected after InitializeGroups replaces
            // both lists; reselecting it raises the selection handler, which rebuilds the rows
            // from the reloaded data.
            string group = (string)cbochooseGroup.SelectedItem;
            InitializeGroups();
            PopulateComboGroups();
            cbochooseGroup.SelectedItem = group;

            AppObj.LocalDataAccess.ClearUserSecurityCache();
        }

        /// <summary>
        /// Clicking the sorted column again flips the direction, and a new column starts ascending;
        /// for example, clicking column 2 twice sorts it ascending and then descending.
        /// </summary>
        private void lvSecurity_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            // Determine if clicked column is already the column that is being sorted.
            if (e.Column == lvwColumnSorter.SortColumn)
            {
                // Reverse the current sort direction for this column.
                if (lvwColumnSorter.Order == SortOrder.Ascending)
                {
                    lvwColumnSorter.Order = SortOrder.Descending;
                }
                else
                {
                    lvwColumnSorter.Order = SortOrder.Ascending;
                }
            }
            else
            {
                // Set the column number that is to be sorted; default to ascending.
                lvwColumnSorter.SortColumn = e.Column;
                lvwColumnSorter.Order = SortOrder.Ascending;
            }
            // Perform the sort with these new sort options.
            this.lvSecurity.Sort();
        }

        /// <summary>
        /// Shows a notice and then runs the store-side cleanup; Initialize keeps this button
        /// hidden.
        /// </summary>
        private void btnCleanUpSettings_Click(object sender, System.EventArgs e)
        {
            ZALDETIA.CommonLibrary.ZALDETIABox.Show("Cleaning up settings", "Setting cleanup");
            m_RDA.CleanUpDuplicateSecuritySettings();
        }

        /// <summary>
        /// Wired to chkCenterPoint, chkCalnoVio, chkPKTools, chkCreateNewPK and chkEMU;
        /// chkCacheManager has no handler, so toggling only that box does not mark the form dirty.
        /// </summary>
        private void ApplicationAccess_CheckedChanged(object sender, System.EventArgs e)
        {
            this.m_bIsDirty = true;
        }

        /// <summary>
        /// Opens the detailed user list for the selected group; the button is enabled only while a
        /// group is selected.
        /// </summary>
        private void btnShowUsersInGroup_Click(object sender, EventArgs e)
        {
            new UserManagementDataAccess(
                AppObj.AppConfig, AppObj.User);
            ZALDETIA.CommonLibrary.GroupSecuritys oGroup = m_GroupSecuritysList[cbochooseGroup.SelectedIndex];
            FormUsersInGroupDetailed frmUsersInGroup = null;
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                frmUsersInGroup = new FormUsersInGroupDetailed(
                    oGroup, m_oProgrammingPoints, AppObj, this.Icon);
            }
            finally
            {
                // Restored in finally, so the cursor goes back to normal even when building the
                // form throws.
                Cursor.Current = Cursors.Default;
            }
            frmUsersInGroup.ShowDialog(this);
        }
    }


}
// Disabled Warning 1591 - XML Comments
#pragma warning restore
