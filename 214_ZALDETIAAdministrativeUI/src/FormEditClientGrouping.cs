/*
 * Lets the user add or edit a client grouping: its name, type, vendor-export flag, two integration
 * IDs, its hierarchy, and the child groupings and clients assigned to it. The constructor stores
 * the caller's context and callbacks, decides whether the hierarchy may be modified, fills the
 * type list and, when editing outside PK mode, the version list. It then calls SetupGrid, which
 * loads the group and checks its assignments in the hierarchy control. In PK mode, loading, type
 * listing, duplicate checks and saving go through the delegates passed in. Otherwise they go
 * through RemoteDataAccessSQL, with versioned memberships and a change history built by comparing
 * against the values captured at load.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using System.Linq;
using System.Text.RegularExpressions;

using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;


namespace ZALDETIA.AdministrativeUI
{
    public partial class FormEditClientGrouping : Form
    {
        /// <summary>
        /// Supplies configuration, the current user, and the RemoteDataAccessSQL data layer used
        /// for every non-PK read and write.
        /// </summary>
        private clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// Add or Edit, chosen by the caller. It decides whether the name box is filled at load,
        /// how the hierarchy is selected, whether SaveChanges generates a new ID, and whether
        /// history is written.
        /// </summary>
        private CtrlClientGroupingManagement.FormActions m_oCurrentFormAction;        
        /// <summary>
        /// Guid.Empty means there is no group to load, so SetupGrid skips loading and only prepares
        /// the hierarchy control.
        /// </summary>
        private Guid m_oSelectedGroupID;
        /// <summary>
        /// The group as loaded by the most recent SetupGrid call. It is replaced whenever another
        /// version is picked, and UpdateClientGroupingHistory treats it as the before-state.
        /// </summary>
        private ClientGroupingForAdmin m_oSelectedGroup;
        /// <summary>
        /// These four hold the trimmed values shown right after loading. They stay empty when
        /// nothing is loaded, as in Add. SaveChanges compares the name and type against them to
        /// decide whether to run the uniqueness check, and history compares them to detect name and
        /// type changes.
        /// </summary>
        private string m_sEditGroupName = string.Empty;
        private string m_sEditGroupType = string.Empty;
        private string m_sEditIntegrationID = string.Empty;
        private string m_sEditIntegrationID2 = string.Empty;
        /// <summary>
        /// The position in cboVersion of the blank entry that stands for live data. It is null when
        /// live data matches the latest saved version.
        /// </summary>
        private int? m_currentDataIndex = null;
        /// <summary>
        /// The position of the latest saved version: 1 when a live-data entry sits above it, 0 when
        /// not, and null when the group has no versions.
        /// </summary>
        private int? m_currentVersionIndex = null;
        /// <summary>
        /// Gray is used for the italic placeholder prompt in cboType, and black for text the user
        /// types.
        /// </summary>
        private Color m_colorComboBoxTypeDefaultText = Color.Gray;
        private Color m_colorComboBoxTypeText = Color.Black;
        /// <summary>
        /// When true, all loading and saving goes through the four delegates below instead of
        /// RemoteDataAccessSQL. Versions, integration IDs and vendor export are not shown in this
        /// mode.
        /// </summary>
        private bool m_bForPK = false;

        /// <summary>
        /// These callbacks are supplied by the caller and invoked only when m_bForPK is true.
        /// </summary>
        private CtrlClientGroupingManagement.GetAllPKClientGroupingTypesHandler GetAllPKClientGroupingTypes = null;
        private CtrlClientGroupingManagement.GetPKClientGroupingHandler GetPKClientGrouping = null;
        private CtrlClientGroupingManagement.SavePKClientGroupingHandler SavePKClientGrouping = null;
        private CtrlClientGroupingManagement.DoesPKClientGroupingExistHandler DoesPKClientGroupingExist = null;
        private AProgrammingPoints _oProgrammingPoints;
        /// <summary>
        /// Shown over the hierarchy control at the end of SetupGrid whenever a group has been
        /// loaded.
        /// </summary>
        private ToolTip buttonToolTip = new ToolTip();

        public AProgrammingPoints ProgrammingPoints
        {
            get { return _oProgrammingPoints; }
            set { _oProgrammingPoints = value; }
        }

        /// <summary>
        /// The fields are assigned before the rest of setup because the version combo's
        /// SelectedIndexChanged handler, wired in InitializeComponent, runs SetupGrid. SetupGrid
        /// reads the selected ID and the PK flag.
        /// </summary>
        public FormEditClientGrouping(clsApplicationObject appObj, Guid SelectedGroupID, CtrlClientGroupingManagement.FormActions FormAction, bool forPK, CtrlClientGroupingManagement.GetAllPKClientGroupingTypesHandler typesHandler, CtrlClientGroupingManagement.GetPKClientGroupingHandler loadHandler, CtrlClientGroupingManagement.SavePKClientGroupingHandler saveHandler, CtrlClientGroupingManagement.DoesPKClientGroupingExistHandler PKClientGroupingExist, bool bFromCMT, AProgrammingPoints oProgrammingPoints)
        {
            this._oProgrammingPoints = oProgrammingPoints;

            m_oAppObject = appObj;
            m_oCurrentFormAction = FormAction;
            m_oSelectedGroupID = SelectedGroupID;
            m_bForPK = forPK;

            InitializeComponent();
            // Help opens a topic page, not a search, using the help file and topic named by the
            // class constants.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);


            SavePKClientGrouping = saveHandler;
            GetAllPKClientGroupingTypes = typesHandler;
            GetPKClientGrouping = loadHandler;
            DoesPKClientGroupingExist = PKClientGroupingExist;

            // Editing the hierarchy needs three things: full client control in the configuration,
            // a manufacturer user, and the ModifyClientRecord right. Even then, PK mode and
            // bFromCMT turn it off.
            bool blnModifyGroupHierarchy = true;
            if (!m_oAppObject.AppConfig.FullClientControl || !m_oAppObject.User.Manufacturer || !m_oAppObject.User.ValidateSecurity("ModifyClientRecord"))
            {
                blnModifyGroupHierarchy = false;
            }
            // PK mode has no versions, vendor export or integration IDs. Those controls are
            // hidden, and the version combo is disabled with a tooltip that explains why.
            if (forPK)
            {
                blnModifyGroupHierarchy = false;
                chkVendor.Visible = false;
                //disable version combo box when accessing via PK
                ToolTip toolt = new ToolTip();
                toolt.SetToolTip(cboVersion, Strings.DisabledVersionCombo);
                toolt.Active = true;
                toolt.ShowAlways = true;
                cboVersion.Enabled = false;

                txtIntegrationID.Visible = false;
                txtIntegrationID2.Visible = false;
                lblIntegrationID.Visible = false;
                lblIntegrationID2.Visible = false;
            }
            if (bFromCMT)
            {
                blnModifyGroupHierarchy = false;
            }
            // This must run before PopulateCboVersions. Selecting the first version raises
            // SelectedIndexChanged, which calls SetupGrid, and SetupGrid needs the initialized
            // control.
            ctrlCGHierarchy.Initialize(appObj, false, forPK, blnModifyGroupHierarchy, false, true, true, true);
            // Outside PK mode, the grid is limited to the Client filter. In PK mode, the ShowAll
            // filter set by the designer remains.
            if (forPK == false)
            {
                this.ctrlCGHierarchy.ClientFilter = CommonLibrary.ClientFilter.Client;
            }

            // The hierarchy control's toolbar Edit Client button is routed to this form, which
            // offers to save before opening the client editor.
            ctrlCGHierarchy.toolStripButtonEditClient.Click += new EventHandler(toolStripButtonEditClient_Click);
            btnAccept.Update(); btnCancel.Update();
            // Without a distributor name for client export, the vendor-export option has no
            // meaning here, so it is hidden.
            if (String.IsNullOrEmpty(m_oAppObject.AppConfig.DistributorNameForClientExport))
            {
                chkVendor.Visible = false;
            }

            // The designer adds no type items, so at construction the list is always fetched once.
            if (this.cboType.Items.Count == 0)
            {
                RefreshGroupTypeComboList();
            }

            // The default is to include the group in vendor export. SetupGrid overwrites this from
            // ExcludeFromVendorExport when a group is loaded.
            chkVendor.Checked = true;
            // A new group has no versions to choose from. The type box shows a gray italic prompt,
            // which cboType_Enter and cboType_Leave remove and restore. SaveChanges treats the
            // prompt text as no type.
            if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Add)
            {
                cboVersion.Enabled = false;
                cboType.ForeColor = m_colorComboBoxTypeDefaultText;
                cboType.Text = Strings.SelectFromDropdownOrEnterANewType;
                cboType.Font = new Font(cboType.Font, FontStyle.Italic);
            }
            else
            {
                if(forPK == false)
                {
                    // Filling the list selects index 0, which raises SelectedIndexChanged and runs
                    // SetupGrid(true) before the SetupGrid(false) call below.
                    PopulateCboVersions();
                }
            }

            // Resetting the dirty flag means the checks applied while loading do not count as user
            // edits. SaveChanges relies on IsDirty to skip writing a new version when memberships
            // are untouched.
            SetupGrid(false);
            ctrlCGHierarchy.ResetIsDirty();
        }

        /// <summary>
        /// Owner-draws each version entry. Index -1 means there is no item to paint. Example: with
        /// versions v3 and v2 and live data that differs, the items are "", v3, v2. Index 0 is
        /// drawn as the live-data caption, index 1 as "v3" in bold with the current-version suffix,
        /// and index 2 as plain "v2".
        /// </summary>
        private void cboVersion_DrawItem(object sender, DrawItemEventArgs e)
        {
            int index = e.Index;
            if (index != -1)
            {
                using (SolidBrush brush = new SolidBrush(e.ForeColor))
                {
                    e.DrawBackground();

                    Font f = e.Font;
                    string text = (m_currentDataIndex != null && index == m_currentDataIndex.Value) ? Strings.ClientGroupingCurrentData : cboVersion.Items[index].ToString();
                    if (m_currentVersionIndex != null && m_currentVersionIndex.Value == index)
                    {
                        f = new Font(f, FontStyle.Bold);
                        text += " " + Strings.ClientGroupingCurrentVersion;
                    }

                    e.Graphics.DrawString(text, f, brush, e.Bounds);
                    e.DrawFocusRectangle();
                }
            }
        }

        private bool LoadVersions()
        {
            return true;
        }

        /// <summary>
        /// Returns true only when the client's ID, its integration-ID pair and its first
        /// integration ID are all absent from the three sets. In that case the client has no row in
        /// the grid yet. Example: ID X with pair "A#B", when the sets hold only Y and "C#D", gives
        /// true.
        /// </summary>
        private bool ClientsExists(Guid clientID, string integrationIDPair, string integrationID1, HashSet<Guid> clientIDList, HashSet<string> integrationIDPairList, HashSet<string> integrationID1List)
        {
            bool result = false;
            if(!clientIDList.Contains(clientID) && !integrationIDPairList.Contains(integrationIDPair) && !integrationID1List.Contains(integrationID1))
            {
                result = true;
            }

            return result;
        }

        /// <summary>
        /// Loads the selected group, fills the detail fields and the edit baseline, and selects the
        /// hierarchy. It rebuilds the grid when asked, then prepends red rows for clients and child
        /// groupings that the chosen version holds but the grid lacks. Finally it checks the
        /// assigned rows and shows the message panel if any red rows were added.
        /// </summary>
        private void SetupGrid(bool RebuildHierarchy)
        {
            // If the user is editing then we need to pre-select the rows that are assigned to this
            // group.
            ClientGroupingList lstAssignedGroup = null;
            ClientGroupingList lstAssignedClient = null;
            int selectedHierarchyID = -1;

            if (m_oSelectedGroupID != Guid.Empty)
            {
                if (m_bForPK)
                {
                    // In PK mode, the delegate returns the group and fills both assignment lists.
                    m_oSelectedGroup = GetPKClientGrouping(m_oSelectedGroupID, out lstAssignedGroup, out lstAssignedClient);
                    if (m_oSelectedGroup != null)
                    {
                        // The hierarchy comes from the first assigned child grouping, using
                        // HierarchyID when it is positive and GroupHierarchyID otherwise. Example:
                        // HierarchyID 0 and GroupHierarchyID 7 give 7.
                        if (lstAssignedGroup.Count > 0)
                        {
                            ClientGroupingForAdmin cg = m_oAppObject.RemoteDataAccessSQL.GetClientGrouping(lstAssignedGroup[0].ClientGroupingID, false, false);
                            if (cg != null)
                            {
                                selectedHierarchyID = (cg.HierarchyID <= 0) ? cg.GroupHierarchyID : cg.HierarchyID;
                            }
                            else
                            {
                                // When the first child cannot be fetched by ID, every grouping is
                                // scanned. Each one's ID and both integration IDs are passed to
                                // lstAssignedGroup.Contains, and the last grouping it accepts
                                // decides the hierarchy.
                                ClientGroupingForAdminList hierarchyGroups = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings(false, false, false, 0);
                                foreach (ClientGroupingForAdmin group in hierarchyGroups)
                                {
                                    if (lstAssignedGroup.Contains(group.ClientGroupingID, group.IntegrationID, group.IntegrationID2))
                                    {
                                        selectedHierarchyID = (group.HierarchyID <= 0) ? group.GroupHierarchyID : group.HierarchyID;
                                    }
                                }
                            }
                        }                        
                    }
                }
                else
                {
                    // The selected entry decides what to load. The live-data entry loads live
                    // data, and the latest-version entry passes a null version number. Any other
                    // entry passes that item's VersionID. Example: with items "", v3, v2, index 2
                    // loads v2's VersionID.
                    int? iVersionNumber = null;
                    bool dataVersion = false;
                    if (m_currentDataIndex != null && cboVersion.SelectedIndex == m_currentDataIndex.Value)
                    {
                        dataVersion = true;
                    }
                    else if (m_currentVersionIndex != null && cboVersion.SelectedIndex == m_currentVersionIndex.Value)
                    {
                        iVersionNumber = null;
                    }
                    else if (cboVersion.SelectedItem != null)
                    {
                        iVersionNumber = ((ClientGroupingVersion)cboVersion.SelectedItem).VersionID;
                    }

                    m_oSelectedGroup = m_oAppObject.RemoteDataAccessSQL.GetClientGrouping(m_oSelectedGroupID, true, true, iVersionNumber, dataVersion);
                    if (m_oSelectedGroup != null)
                    {
                        // The assignment lists carry IDs only. Client IDs are also stored in
                        // ClientGroupingID, which is the form SetAssignments receives here.
                        lstAssignedGroup = new ClientGroupingList();
                        foreach (Guid chilGroupId in m_oSelectedGroup.ChildGroupingIDs)
                        {
                            ClientGrouping oGroup = new ClientGrouping();
                            oGroup.ClientGroupingID = chilGroupId;
                            lstAssignedGroup.Add(oGroup);
                        }

                        lstAssignedClient = new ClientGroupingList();
                        foreach(Guid clientId in m_oSelectedGroup.ClientIDs)
                        {
                            ClientGrouping oClient = new ClientGrouping();
                            oClient.ClientGroupingID = clientId;
                            lstAssignedClient.Add(oClient);
                        }

                        // A hierarchy ID of zero or less is ignored, so selectedHierarchyID stays
                        // -1.
                        if (m_oSelectedGroup.GroupHierarchyID > 0)
                        {
                            selectedHierarchyID = m_oSelectedGroup.GroupHierarchyID;
                        }
                    }
                }

                if (m_oSelectedGroup != null)
                {
                    if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit)
                    {
                        // The name is copied only when editing. Under any other action, the name
                        // box keeps its current text, and that text becomes the baseline name.
                        this.txtName.Text = m_oSelectedGroup.GroupBackendName;
                    }
                    this.cboType.Text = m_oSelectedGroup.GroupType ?? string.Empty;
                    this.chkVendor.Checked = (m_oSelectedGroup.ExcludeFromVendorExport) ? false : true;
                    this.txtIntegrationID.Text = m_oSelectedGroup.IntegrationID ?? string.Empty;
                    this.txtIntegrationID2.Text = m_oSelectedGroup.IntegrationID2 ?? string.Empty;

                    // The baseline is trimmed in the same way SaveChanges trims its input, so
                    // values the user did not change compare equal.
                    m_sEditGroupName = this.txtName.Text.Trim();
                    m_sEditGroupType = this.cboType.Text.Trim();
                    m_sEditIntegrationID = this.txtIntegrationID.Text.Trim();
                    m_sEditIntegrationID2 = this.txtIntegrationID2.Text.Trim();
                }
            }

            //hierarchy grid set up
            if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Add)
            {
                ctrlCGHierarchy.SetHierarchyIndex(0);
            } else
            {
                ctrlCGHierarchy.SetSelectedHierarchy(selectedHierarchyID);
            }

            // The grid is rebuilt only when a different version is picked. The constructor passes
            // false.
            if (RebuildHierarchy)
            {
                ctrlCGHierarchy.BuildHierarchy();
            }

            ctrlCGHierarchy.CollapseAllRows();

            //populate hierarchy
            if (m_oSelectedGroup != null)
            {
                // Walks the grid from the bottom and records every client that is not marked
                // deleted. The integration key is "ID1#ID2" when both IDs are set, or ID1 alone
                // when only ID1 is set. Example: IDs "A" and "B" give "A#B". Clients without ID1
                // add only their ClientID.
                HashSet<Guid> clientIDList = new HashSet<Guid>();
                HashSet<string> integrationIDPairList = new HashSet<string>();
                HashSet<string> integrationID1List = new HashSet<string>();
                for (int i = ctrlCGHierarchy.iGridMembership.Rows.Count - 1; i >= 0; i--)
                {
                    Clients client = ctrlCGHierarchy.iGridMembership.Rows[i].Tag as Clients;
                    if (client != null && client.Status != StatusTypes.Deleted)
                    {
                        string integrationIDPair = client.IntegrationID + '#' + client.IntegrationID2;
                        if(clientIDList.Contains(client.ClientID) == false)
                        {
                            clientIDList.Add(client.ClientID);
                        }

                        if(!string.IsNullOrEmpty(client.IntegrationID))
                        {
                            if (!string.IsNullOrEmpty(client.IntegrationID2))
                            {
                                integrationIDPairList.Add(integrationIDPair);
                            }
                            else
                            {
                                integrationIDPairList.Add(client.IntegrationID);
                            }
                        }
                    }
                }

                List<Clients> deletedClients = new List<Clients>();
                // Only for entries after the latest-version position, that is, older versions. A
                // client belonging to the loaded version but not to the live grouping is collected
                // when ClientsExists reports it has no row. These become red rows.
                if (m_oSelectedGroup.ClientInformations != null && m_currentVersionIndex != null && cboVersion.SelectedIndex > m_currentVersionIndex.Value)
                { 
                    ClientGroupingForAdmin currentClientGrouping = m_oAppObject.RemoteDataAccessSQL.GetClientGrouping(m_oSelectedGroupID, true, true);
                    foreach (Clients deletedClient in m_oSelectedGroup.ClientInformations.Values)
                    {
                        if (false == currentClientGrouping.ClientIDs.Contains(deletedClient.ClientID))
                        {
                            string integrationIDPair = deletedClient.IntegrationID + '#' + deletedClient.IntegrationID2;
                            if (ClientsExists(deletedClient.ClientID, integrationIDPair, deletedClient.IntegrationID, clientIDList, integrationIDPairList, integrationID1List) && deletedClient != null)
                            {
                                deletedClients.Add(deletedClient);
                            }
                        }
                    }
                }
                
                // Deleted clients are inserted at the top in red. The list may be empty.
                ctrlCGHierarchy.AddClientRowsToHierarchyGrid(deletedClients, Color.Red, 0, CtrlClientGroupingHierarchy.InsertPosition.Begin);

                // Each child grouping of the loaded version is fetched, and the non-null ones not
                // already in the grid are collected.
                ClientGroupingForAdminList deletedClientHierarchies = new ClientGroupingForAdminList();
                foreach (Guid groupid in m_oSelectedGroup.ChildGroupingIDs)
                {
                    ClientGroupingForAdmin group = m_oAppObject.RemoteDataAccessSQL.GetClientGrouping(groupid, false, false);
                    if (!ctrlCGHierarchy.ClientGroupExistsInGrid(group) && group != null)
                    {
                        deletedClientHierarchies.Add(group);
                    }
                }

                // Empty dictionaries are passed, so only the groupings themselves are added as red
                // rows at the top.
                ctrlCGHierarchy.AddRowsToHierarchyGrid(deletedClientHierarchies, new Dictionary<Guid, ClientGroupingForAdmin>(), new Dictionary<Guid, Clients>(), Color.Red, CtrlClientGroupingHierarchy.InsertPosition.Begin);

                // Assignments are applied after the red rows exist, so those rows can be checked
                // as well.
                ctrlCGHierarchy.SetAssignments(lstAssignedGroup, lstAssignedClient);
                ctrlCGHierarchy.ExpandTopLevelRows();

                buttonToolTip.Show("", ctrlCGHierarchy, 300, 75, 10);

                // The red message panel is shown only when at least one red row was added, and is
                // hidden otherwise.
                if (deletedClientHierarchies.Count > 0 || deletedClients.Count > 0)
                {
                    pnlMessage.Visible = true;
                }
                else
                {
                    pnlMessage.Visible = false;
                }
            }
        }

        /// <summary>
        /// Builds the version list and the two index fields that DrawItem and SetupGrid rely on.
        /// When versions exist, the first one returned is treated as the latest and its records are
        /// compared with live data. If they differ, live data takes index 0 and the latest version
        /// index 1. If they match, there is no live-data entry and the latest version is index 0.
        /// With no versions, only the live-data entry exists.
        /// </summary>
        private void PopulateCboVersions()
        {
            ClientGroupingVersionList clientVersion = m_oAppObject.RemoteDataAccessSQL.GetAllClientVersions(m_oSelectedGroupID);
            if(clientVersion.Count > 0)
            {
                ClientGroupingForAdmin currentVersion = m_oAppObject.RemoteDataAccessSQL.GetClientGrouping(m_oSelectedGroupID, true, true, clientVersion[0].VersionID, false);
                ClientGroupingForAdmin currentData = m_oAppObject.RemoteDataAccessSQL.GetClientGrouping(m_oSelectedGroupID, true, true, null, true);

                m_currentDataIndex = !(ClientGroupingForAdmin.HaveSameAssociatedRecords(currentVersion, currentData)) ? 0 : (int?)null;
                m_currentVersionIndex = (m_currentDataIndex != null) ? 1 : 0;
            }
            else
            {
                m_currentDataIndex = 0;
                m_currentVersionIndex = null;
            }

            cboVersion.Items.Clear();
            if (m_currentDataIndex != null)
            {
                // A blank string is the placeholder item for live data. DrawItem replaces it with
                // the live-data caption.
                cboVersion.Items.Add(string.Empty);
            }
            foreach (ClientGroupingVersion clientGroupVersion in clientVersion)
            {
                cboVersion.Items.Add(clientGroupVersion);
            }

            // Selecting the first entry raises SelectedIndexChanged, which reloads the grid for
            // that entry.
            cboVersion.SelectedIndex = 0;
        }

        /// <summary>
        /// Fills cboType with the known group types. PK mode uses the delegate's list in the order
        /// returned. Otherwise, the distinct non-empty types of all groupings are collected and
        /// sorted. Entries differing only in case are both kept, because the HashSet compares
        /// case-sensitively.
        /// </summary>
        private void RefreshGroupTypeComboList()
        {
            List<string> groupTypeList;           
            if (m_bForPK)
            {
                groupTypeList = new List<string>(GetAllPKClientGroupingTypes());
            }
            else
            {
                ClientGroupingForAdminList oClientGroupFor = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings(false, false, false, -1);
                HashSet<string> groupTypeHash = new HashSet<string>();
                foreach (ClientGroupingForAdmin oClient in oClientGroupFor)
                {
                    if (!String.IsNullOrEmpty(oClient.GroupType))
                    {
                        groupTypeHash.Add(oClient.GroupType);
                    }
                }
                groupTypeList = groupTypeHash.ToList();
                groupTypeList.Sort();
            }

            // BeginUpdate and EndUpdate suppress repainting while the items are replaced.
            this.cboType.BeginUpdate();
            this.cboType.Items.Clear();
            this.cboType.Items.AddRange(groupTypeList.ToArray());
            this.cboType.EndUpdate();
        }

        /// <summary>
        /// Saves the changes done to the client grouping name, association, and backend hierarchy
        /// This should be invoked when the user clicks on the save button
        /// </summary>
        /// <returns></returns>
        private bool SaveChanges()
        {
            // Returns false after showing a message when a check fails, and true after saving. The
            // checks run in this order: integration ID length, a typed type that duplicates an
            // existing one, name and type present, and at least one assignment. Only then is
            // anything written.
            bool success = true;
            string sNewGroupName = txtName.Text.Trim();
            string sNewGroupType = cboType.Text.Trim();

            string sNewIntegrationID = txtIntegrationID.Text.Trim();
            string sNewIntegrationID2 = txtIntegrationID2.Text.Trim();

            // The hierarchy selected in the control is used for both inserting and updating the
            // group values.
            int iBackendSelectHierarchyID = ctrlCGHierarchy.GetSelectedHierarchy().ID;
            // Each integration ID may hold at most 50 characters after trimming. A 51-character ID
            // stops the save.
            if (sNewIntegrationID.Length > 50 || sNewIntegrationID2.Length > 50)
            {
                string sCaption = Strings.IntegrationIdTooLong;
                MessageBox.Show(Strings.YourIntegrationIdCannotBeMoreThan50Characters, sCaption, MessageBoxButtons.OK);
                return false;
            }
            //no type is selected from combobox dropdown and there is not type in combobox
            if (cboType.SelectedIndex == -1)
            {
                foreach (string existingType in cboType.Items)
                {
                    if (sNewGroupType.Equals(existingType, StringComparison.CurrentCultureIgnoreCase))
                    {
                        string messageCaption = String.Format(Strings.GroupingTypeAlreadyExists, m_oAppObject.AppConfig.SystemNameClientSingular);
                        string message = String.Format(Strings.InvalidNewGroupingType, m_oAppObject.AppConfig.SystemNameClientSingular);

                        // Translation configuration replaces the default caption and text when it
                        // provides non-empty strings.
                        if (m_oAppObject.TranslationConfig != null)
                        {
                            if (!String.IsNullOrEmpty(m_oAppObject.TranslationConfig.InvalidNewClientGroupingType))
                            {
                                messageCaption = m_oAppObject.TranslationConfig.InvalidNewClientGroupingType;
                            }
                            if (!String.IsNullOrEmpty(m_oAppObject.TranslationConfig.AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList))
                            {
                                message = m_oAppObject.TranslationConfig.AClientGroupTypeWithTheSameNameAlreadyExistsPleaseRenameTheGroupTypeOrSelectAnExistingTypeFromTheList;
                            }
                        }

                        MessageBox.Show(messageCaption, message, MessageBoxButtons.OK);
                        return false;
                    }
                }
            }

            //save changes to database
            if (sNewGroupName.Length > 0 && sNewGroupType.Length > 0 && sNewGroupType != Strings.SelectFromDropdownOrEnterANewType)
            {
                ClientGroupingForAdminList lstAssignedGroups = new ClientGroupingForAdminList();
                List<Clients> lstAssignedClients = new List<Clients>();
                List<Guid> lstAssignedClientID = new List<Guid>();
                List<Guid> lstAssignedClientGroupingID = new List<Guid>();
                // The Tag of every grid row is captured so that history can look up the names of
                // added and removed groupings and clients.
                List<object> lRowData = new List<object>();
                foreach (iGRow row in ctrlCGHierarchy.GetIGridRows())
                {
                    lRowData.Add(row.Tag);
                }
                // The control fills both lists, and the ID lists below are projected from them.
                ctrlCGHierarchy.GetAssociatedGroupsAndClients(lstAssignedGroups, lstAssignedClients);
                if (lstAssignedGroups.Count > 0 || lstAssignedClients.Count > 0)
                {
                    lstAssignedClientID = lstAssignedClients.Select(item => item.ClientID).ToList();
                    lstAssignedClientGroupingID = lstAssignedGroups.Select(item => item.ClientGroupingID).ToList();

                    if (m_bForPK == false)
                    {
                        // The uniqueness check runs only when the name or type differs from the
                        // baseline. For Add the baseline is empty, so it always runs there. Edit
                        // excludes its own ID so the group does not collide with itself.
                        if (m_sEditGroupName != sNewGroupName || m_sEditGroupType != sNewGroupType)
                        {
                            Guid oExcludeGroupID = m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit ? m_oSelectedGroupID : Guid.Empty;

                            // check to see if the name is already taken by another clientgroup w/in the Group type
                            if (m_oAppObject.RemoteDataAccessSQL.DoesClientGroupingNameExist(sNewGroupName, sNewGroupType, oExcludeGroupID))
                            {
                                MessageBox.Show(Strings.CannotSaveGroupExists, this.Text, MessageBoxButtons.OK);
                                return success = false;
                            }
                        }

                        // if editing then capture the existing guid, otherwise generate a new one.
                        Guid clientGroupingID = Guid.NewGuid();

                        bool excludeFromVendorExport = !this.chkVendor.Checked;
                        bool bIsUsed = false;
                        List<Guid> oGroupingClientIDs = null;

                        #region save groupings                    
                        if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit)
                        {
                            if (m_oSelectedGroupID != Guid.Empty)
                            {
                                clientGroupingID = m_oSelectedGroupID;
                                // For groupings used in brand filtering, the client IDs are
                                // captured before anything is changed. That lets brand records be
                                // regenerated afterwards for exactly the clients that changed.
                                bIsUsed = m_oAppObject.RemoteDataAccessSQL.IsClientGroupingUsedForBrandFiltering(clientGroupingID);
                                if (bIsUsed)
                                {
                                    oGroupingClientIDs = m_oAppObject.RemoteDataAccessSQL.GetClientsForClientGrouping(clientGroupingID);
                                }

                                m_oAppObject.RemoteDataAccessSQL.UpdateUserLastUpdatedForClientGrouping(clientGroupingID);
                                m_oAppObject.RemoteDataAccessSQL.UpdateClientGroupValues(clientGroupingID, sNewGroupName, sNewGroupType, excludeFromVendorExport, iBackendSelectHierarchyID, sNewIntegrationID, sNewIntegrationID2);
                                
                                // If live data matches the latest version, the latest version is
                                // selected, and the grid is not dirty, memberships are unchanged.
                                // Only history is written, with -1 meaning no new version, and no
                                // version is created.
                                if (m_currentDataIndex == null && m_currentVersionIndex != null && cboVersion.SelectedIndex == m_currentVersionIndex.Value && ctrlCGHierarchy.IsDirty() == false)
                                {
                                    if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit)
                                    {
                                        UpdateClientGroupingHistory(sNewGroupName, sNewGroupType, lstAssignedClientGroupingID, lstAssignedClientID, clientGroupingID, excludeFromVendorExport, -1, lRowData);
                                    }
                                    return true;
                                }

                                // Otherwise the existing memberships are removed and re-added
                                // below under a newly created version number.
                                m_oAppObject.RemoteDataAccessSQL.DeleteClientGroupingToCustomGroup(clientGroupingID);
                                m_oAppObject.RemoteDataAccessSQL.DeleteClientToCustomGroup(clientGroupingID);


                            }
                        }
                        else
                        {
                            // A failed insert is reported with the same message as a duplicate
                            // name.
                            if (!m_oAppObject.RemoteDataAccessSQL.AddCustomGroupToClientGroupings(clientGroupingID, sNewGroupName, sNewGroupType, excludeFromVendorExport, iBackendSelectHierarchyID, sNewIntegrationID, sNewIntegrationID2))
                            {
                                MessageBox.Show(Strings.CannotSaveGroupExists, this.Text, MessageBoxButtons.OK);
                                success = false;
                                return success;
                            }
                        }

                        // Every membership written below is tagged with this new version number.
                        int iVersionNumber = m_oAppObject.RemoteDataAccessSQL.AddNewClientGroupVersion(clientGroupingID);

                        if (lstAssignedClientGroupingID.Count > 0)
                        {
                            m_oAppObject.RemoteDataAccessSQL.AddClientGroupingToCustomGroup(lstAssignedClientGroupingID, clientGroupingID, iVersionNumber);
                        }
                        if (lstAssignedClientID.Count > 0)
                        {
                            m_oAppObject.RemoteDataAccessSQL.AddClientToCustomGroup(lstAssignedClientID, clientGroupingID, iVersionNumber);
                        }

                        // The symmetric difference of the before and after client lists is
                        // regenerated. Example: before A, B and after B, C give C and A.
                        if(bIsUsed)
                        {
                            List<Guid> oGroupingClientIDsChanges = m_oAppObject.RemoteDataAccessSQL.GetClientsForClientGrouping(m_oSelectedGroup.ClientGroupingID);

                            List<Guid> oUpdateGroupingClientIDs = oGroupingClientIDsChanges.Except(oGroupingClientIDs).ToList().Union(oGroupingClientIDs.Except(oGroupingClientIDsChanges).ToList()).ToList();
                            if (oUpdateGroupingClientIDs.Count !=  0)
                            {
                                m_oAppObject.RemoteDataAccessSQL.GenerateClientsToBrandRecords(oUpdateGroupingClientIDs);
                            }
                        }

                        m_oAppObject.RemoteDataAccessSQL.UpdateUserLastUpdatedForClientGrouping(clientGroupingID);
                        #endregion

                        #region save history
                        // History is written only for edits, because an Add has no baseline to
                        // compare against.
                        if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit)
                        {                            
                            UpdateClientGroupingHistory(sNewGroupName, sNewGroupType, lstAssignedClientGroupingID, lstAssignedClientID, clientGroupingID, excludeFromVendorExport, iVersionNumber, lRowData);
                        }
                        #endregion
                    }
                    else
                    {
                        // PK mode saves only the ID, name, type and the assigned lists through the
                        // delegate. Guid.Empty marks a new grouping.
                        ClientGroupingForAdmin cg = new ClientGroupingForAdmin();
                        if (m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit)
                        {
                            cg.ClientGroupingID = m_oSelectedGroupID;
                        }
                        else
                        {
                            cg.ClientGroupingID = Guid.Empty;
                        }
                        cg.GroupBackendName = sNewGroupName;
                        cg.GroupType = sNewGroupType;
                        if (m_sEditGroupName != sNewGroupName || m_sEditGroupType != sNewGroupType)
                        {
                            Guid oExcludeGroupID = m_oCurrentFormAction == CtrlClientGroupingManagement.FormActions.Edit ? m_oSelectedGroupID : Guid.Empty;

                            // check to see if the name is already taken by another clientgroup w/in the Group type
                            if (DoesPKClientGroupingExist(sNewGroupName, sNewGroupType, oExcludeGroupID))
                            {
                                MessageBox.Show(Strings.CannotSaveGroupExists, this.Text, MessageBoxButtons.OK);
                                return success = false;
                            }
                        }
                        SavePKClientGrouping(cg, lstAssignedGroups, lstAssignedClients);
                    }
                    // The dirty flag is reset after a save, so a later save is not treated as a
                    // membership change.
                    ctrlCGHierarchy.ResetIsDirty();
                }
                else
                {
                    MessageBox.Show(Strings.CannotSaveMissingAssociation, this.Text, MessageBoxButtons.OK);
                    success = false;
                }
            }
            else
            {
                MessageBox.Show(Strings.CannotSaveMissingNameOrType, this.Text, MessageBoxButtons.OK);
                success = false;
            }

            return success;
        }

        /// <summary>
        /// Builds a change log by comparing the new values with the m_sEdit baseline and
        /// m_oSelectedGroup. It ORs one flag into the action type for each kind of change found,
        /// and saves the log only when at least one change was found.
        /// </summary>
        private void UpdateClientGroupingHistory(string sGroupName, string sGroupType, List<Guid> lstAssociatedGroups, List<Guid> lstAssociatedClients, Guid oCustomGroupID, bool bExcludeFromVendorExport, int iVersionNumber, List<object> lRowData)
        {
            ClientGroupingChangeLog clientGroupingChangeLog = new ClientGroupingChangeLog();
            bool bChanges = false;

            List<ClientGroupingForAdmin> oClientGroupingForAdmins = new List<ClientGroupingForAdmin>();
            List<Clients> oClientGroupingClients = new List<Clients>();
            // Row tags are split into groupings and clients, which are used only to look up
            // display names for the IDs below.
            foreach(object rowData in lRowData)
            {
                ClientGroupingForAdmin oClientGroup = rowData as ClientGroupingForAdmin;
                if(oClientGroup != null)
                {
                    oClientGroupingForAdmins.Add(oClientGroup);
                } 
                else
                {
                    Clients oClient = rowData as Clients;
                    if(oClient != null)
                    {
                        oClientGroupingClients.Add(oClient);
                    }
                }
            }

            clientGroupingChangeLog.GroupName = sGroupName;
            clientGroupingChangeLog.GroupID = oCustomGroupID;

            ClientGroupingChangeUserDetails clientGroupingChangeUserDetails = new ClientGroupingChangeUserDetails();
            clientGroupingChangeUserDetails.UserID = m_oAppObject.User.UserID;
            // The full name is used unless it is empty or only whitespace, in which case the login
            // name is used. Example: a full name of "  " gives UserName.
            clientGroupingChangeUserDetails.UserName = !string.IsNullOrEmpty(Regex.Replace(m_oAppObject.User.UserFullName, @"\s+", "")) ? m_oAppObject.User.UserFullName : m_oAppObject.User.UserName;

            clientGroupingChangeLog.User = clientGroupingChangeUserDetails;
            if (m_sEditGroupName != sGroupName)
            {
                // PreviousGroupName holds both names on two lines, new first and old second.
                clientGroupingChangeLog.PreviousGroupName = string.Format("New Group Name: {0}{1}Old Group Name: {2}", sGroupName, Environment.NewLine, m_sEditGroupName);
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.NameChanged;
                bChanges = true;
            }

            if (m_sEditGroupType != sGroupType)
            {
                clientGroupingChangeLog.OldType = m_sEditGroupType;
                clientGroupingChangeLog.NewType = sGroupType;
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.TypeChanged;
                bChanges = true;
            }

            // -1, passed by the no-version shortcut in SaveChanges, means no version entry is
            // logged.
            if (iVersionNumber > -1)
            {
                // A group loaded without a version is logged with "n/a" as its old version.
                if (m_oSelectedGroup.Version == null)
                {
                    clientGroupingChangeLog.OldVersion = "n/a";
                    clientGroupingChangeLog.NewVersion = m_oAppObject.RemoteDataAccessSQL.GetClientVersion(iVersionNumber).ToString();
                    clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.VersionChanged;
                    bChanges = true;
                }
                else if (!m_oSelectedGroup.Version.ToString().Equals(iVersionNumber))
                {
                    clientGroupingChangeLog.OldVersion = m_oSelectedGroup.Version.ToString();
                    clientGroupingChangeLog.NewVersion = m_oAppObject.RemoteDataAccessSQL.GetClientVersion(iVersionNumber).ToString();
                    clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.VersionChanged;
                    bChanges = true;
                }
            }

            // Enabled is logged when the group becomes excluded from vendor export, and Disabled
            // when the exclusion is lifted. An unchanged flag logs nothing.
            if (m_oSelectedGroup.ExcludeFromVendorExport == false && bExcludeFromVendorExport == true)
            {
                clientGroupingChangeLog.ExcludeFromVendorExportChangedType = ExcludeFromVendorExportChangedType.Enabled;
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.ExcluedFromVendorExport;
                bChanges = true;

            }
            else if (m_oSelectedGroup.ExcludeFromVendorExport == true && bExcludeFromVendorExport == false)
            {
                clientGroupingChangeLog.ExcludeFromVendorExportChangedType = ExcludeFromVendorExportChangedType.Disabled;
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.ExcluedFromVendorExport;
                bChanges = true;

            }

            // Removed items are existing minus new, and added items are new minus existing.
            // Example: existing G1, G2 and new G2, G3 log G1 as removed and G3 as added. Names
            // come from the captured rows, and an ID with no matching row gets a null name.
            List<Guid> oExistingAssociatedGroups = m_oSelectedGroup.ChildGroupingIDs.ToList();
            List<Guid> oDeletedGroupIDs = oExistingAssociatedGroups.Except(lstAssociatedGroups).ToList();
            if (oDeletedGroupIDs.Count() > 0)
            {
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.RemoveClientGroupHierarchy;

                if (clientGroupingChangeLog.DeletedHierarchyDetails == null)
                {
                    clientGroupingChangeLog.DeletedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList();
                }
                
                foreach(Guid gClientGroupingID in oDeletedGroupIDs)
                {
                    clientGroupingChangeLog.DeletedHierarchyDetails.Add(new ClientGroupingChangeHierarchyDetails()
                    {
                        HierarchyID = gClientGroupingID,
                        HierarchyName = oClientGroupingForAdmins.Where(obj => obj.ClientGroupingID.Equals(gClientGroupingID)).Select(obj => obj.GroupBackendName).FirstOrDefault()
                    });

                }
                bChanges = true;

            }

            List<Guid> oExistingAssociatedClients = m_oSelectedGroup.ClientIDs.ToList();

            List<Guid> oDeletedClientIDs = oExistingAssociatedClients.Except(lstAssociatedClients).ToList();
            if (oDeletedClientIDs.Count() > 0)
            {
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.RemoveStoreGroup;
                if (clientGroupingChangeLog.DeletedStores == null)
                {
                    clientGroupingChangeLog.DeletedStores = new ClientGroupingChangeStoreDetailsList();
                }
                foreach (Guid gClientID in oDeletedClientIDs)
                {
                    clientGroupingChangeLog.DeletedStores.Add(new ClientGroupingChangeStoreDetails()
                    {
                        StoreID = gClientID,
                        StoreName = oClientGroupingClients.Where(obj => obj.ClientID.Equals(gClientID)).Select(obj => obj.ClientName).FirstOrDefault()
                    });
                }
                bChanges = true;
            }

            List<Guid> oAddedGroupIDs = lstAssociatedGroups.Except(oExistingAssociatedGroups).ToList();
            if (oAddedGroupIDs.Count() > 0)
            {
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.AddClientGroupHierarchy;
                if(clientGroupingChangeLog.AddedHierarchyDetails == null)
                {
                    clientGroupingChangeLog.AddedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList();
                }
                foreach (Guid gClientGroupingID in oAddedGroupIDs)
                {
                    clientGroupingChangeLog.AddedHierarchyDetails.Add(new ClientGroupingChangeHierarchyDetails()
                    {
                        HierarchyID = gClientGroupingID,
                        HierarchyName = oClientGroupingForAdmins.Where(obj => obj.ClientGroupingID.Equals(gClientGroupingID)).Select(obj => obj.GroupBackendName).FirstOrDefault()
                    });
                }
                bChanges = true;
            }

            List<Guid> oAddedClientIDs = lstAssociatedClients.Except(oExistingAssociatedClients).ToList();
            if (oAddedClientIDs.Count() > 0)
            {
                clientGroupingChangeLog.ClientGroupChangeActionType = clientGroupingChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.AddStoreGroup;
                if(clientGroupingChangeLog.AddedStores == null)
                {
                    clientGroupingChangeLog.AddedStores = new ClientGroupingChangeStoreDetailsList();
                }
                foreach (Guid gClientID in oAddedClientIDs)
                {
                    clientGroupingChangeLog.AddedStores.Add(new ClientGroupingChangeStoreDetails()
                    {
                        StoreID = gClientID,
                        StoreName = oClientGroupingClients.Where(obj => obj.ClientID.Equals(gClientID)).Select(obj => obj.ClientName).FirstOrDefault()
                    });
                }
                bChanges = true;
            }

            // The log is saved only if at least one difference was found.
            if(bChanges)
            {
                m_oAppObject.RemoteDataAccessSQL.SaveClientGroupingChangeLog(clientGroupingChangeLog, ChangeActionBy.None);
            }
        }

        /// <summary>
        /// The form closes only when the save succeeds, so after a failed check the user can
        /// correct the input.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            //save changes to database
            if (SaveChanges())
            {
                Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Acts only when the current row is a client. Yes saves and continues only if the save
        /// succeeds. No continues without saving, and Cancel stops. This form is then closed and
        /// hidden, and the client editor is shown modally, owned by this form, with that client's
        /// data.
        /// </summary>
        private void toolStripButtonEditClient_Click(object sender, EventArgs e)
        {
            Clients oClient = ctrlCGHierarchy.GetCurrentRowClient();
            if (oClient != null)
            {
                DialogResult dResult = MessageBox.Show(Strings.EditClientSaveAndContinue, this.Text, MessageBoxButtons.YesNoCancel);
                bool bSave = false;
                if (dResult == System.Windows.Forms.DialogResult.Yes)
                {
                    bSave = SaveChanges();
                }
                else if (dResult == DialogResult.No)
                {
                    bSave = true;
                }
                else
                {
                    bSave = false;
                }

                if (bSave)
                {
                    using (formNewClient newClient = new formNewClient(false, m_oAppObject.AppConfig, m_oAppObject.User, m_oAppObject.RemoteDataAccessSQL, this.Icon, m_oAppObject, _oProgrammingPoints))
                    {
                        newClient.SetAllInfo(m_oAppObject.RemoteDataAccessSQL.GetClientData(oClient.ClientID));
                        this.Close();
                        this.Visible = false;
                        newClient.ShowDialog(this);
                    }
                }                
            }
        }

        /// <summary>
        /// Reloads the grid for the chosen version and clears the dirty flag, since loading is not
        /// an edit. The control's hide-unchecked and select-all options are reapplied so the
        /// rebuilt rows follow their checkbox states.
        /// </summary>
        private void cboVersion_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.Cursor = Cursors.AppStarting;
            SetupGrid(true);
            ctrlCGHierarchy.ResetIsDirty();
            this.Cursor = Cursors.Default;
            if (ctrlCGHierarchy.chkHideChk.Checked)
                ctrlCGHierarchy.HideUnchecked();
            if (ctrlCGHierarchy.chkSelectAll.Checked)
                ctrlCGHierarchy.SelectAllClient();
        }

        private void FormEditClientGrouping_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Removes the gray italic prompt when the type box gains focus, so the user starts with an
        /// empty box.
        /// </summary>
        private void cboType_Enter(object sender, EventArgs e)
        {
            if (cboType.Text == Strings.SelectFromDropdownOrEnterANewType)
            {
                cboType.Text = string.Empty;
                cboType.ForeColor = m_colorComboBoxTypeText;
                cboType.Font = new Font(cboType.Font, FontStyle.Regular);
            }
        }

        /// <summary>
        /// Restores the prompt when the box is left empty. SaveChanges then treats the box as
        /// having no type.
        /// </summary>
        private void cboType_Leave(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(cboType.Text))
            {
                cboType.Text = Strings.SelectFromDropdownOrEnterANewType;
                cboType.ForeColor = m_colorComboBoxTypeDefaultText;
                cboType.Font = new Font(cboType.Font, FontStyle.Italic);
            }
        }


    }
}
