/*
 * Shows clients and client groupings as a tree in an iGrid with an optional assign check column,
 * lets the user pick a grouping hierarchy from a combo box, and reads the ticked rows back as
 * client and grouping IDs. Initialize fills the combo and selects its first item, whose
 * SelectedIndexChanged handler runs RecreateGrid and then BuildHierarchy. SetAssignments or
 * LoadRuleIntoForm then tick rows, and Save, GetAssociatedGroupsAndClients or IsDirty read them.
 * Each row's Tag holds a Clients or ClientGroupingForAdmin object and its Level gives its depth.
 * Rows are laid out depth first, each parent directly before its descendants, and the row walks
 * rely on that order.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.IDataAccess;
using TenTec.Windows.iGridLib;

#endregion

namespace ZALDETIA.AdministrativeUI
{
    public partial class CtrlClientGroupingHierarchy : UserControl
    {
        /// <summary>
        /// Raised with a client's ID and its new tick state, both for a checkbox click on a client
        /// row and for each client row reached when a group's tick cascades to its descendants.
        /// </summary>
        public delegate void CheckChangedEventHandler(object sender, Guid clientID, bool checkValue);

        /// <summary>
        /// Raised once by SetSelectClients after a bulk tick or untick; per-client CheckChanged
        /// events are not raised in that case.
        /// </summary>
        public delegate void CheckChangedAllEventHandler(object sender, bool selected);

        /// <summary>
        /// Current appends rows with the normal row patterns. Begin and End insert at a fixed index
        /// with the "missing" patterns and lock the assign cell as ticked and disabled.
        /// </summary>
        public enum InsertPosition
        {
            Begin = 0,
            Current = 1,
            End = 2
        }

        #region Member Variables

        /// <summary>
        /// Column keys used to address cells; COLKEY_ASSIGNED is the check column that holds true,
        /// false, null or CheckState.Indeterminate.
        /// </summary>
        public const string COLKEY_NAME = "NAME";
        public const string COLKEY_ID = "ID";
        public const string COLKEY_ASSIGNED = "AS";
        /// <summary>
        /// ID of the synthetic "None" combo entry. AddClientRowsToHierarchyGrid also reads -1 as
        /// the level meaning "one level below the last row".
        /// </summary>
        public const int NONE_HIERARCHY_ID = -1;
        public const string NONE_HIERARCHY_NAME = "None";
        /// <summary>
        /// Combo index chosen by Initialize when nothing is selected yet; "None" is added last, so
        /// index 0 is the first real hierarchy when one exists.
        /// </summary>
        public const int DEFAULT_HIERARCHY_INDEX = 0;

        /// <summary>
        /// Row templates rebuilt by InitializeIGrid on every grid rebuild; the custom group pattern
        /// exists only when custom groups are shown.
        /// </summary>
        private iGRowPattern m_oHierarchyGroupRowPattern;
        private iGRowPattern m_oClientRowPattern;
        private iGRowPattern m_oMissingClientRowPattern;
        private iGRowPattern m_oCustomGroupRowPattern;
        private iGRowPattern m_oMissingCustomGroupRowPattern;

        /// <summary>
        /// Set by Initialize and needed by BuildHierarchy, Save and the description helpers, so
        /// Initialize must run before any of them.
        /// </summary>
        private clsApplicationConfiguration m_oAppConfig;
        private ARemoteDataAccessSQL m_oRDASQL;
        /// <summary>
        /// Initial value for the "apply to all" box; when true, LoadRuleIntoForm skips ticking rows
        /// from the rule.
        /// </summary>
        private bool m_bAllClients;      
        /// <summary>
        /// Set only by SetControlReadOnly; rows added later take read-only, disabled styling from
        /// it, and HideUnchecked keeps them read-only.
        /// </summary>
        private bool m_bReadOnly;
        private bool m_bShowCustomGroups;
        private bool m_bShowEditClientBtn;
        private bool m_bShowApplyAllStoresChkbx;
        private bool m_bShowSelectAll;
        private bool m_bShowHideUncheckedChkbx;
        /// <summary>
        /// Tab-key state: whether focus is inside the grid, the cell seen on the last Tab, and
        /// whether the bottom-right cell has already absorbed one Tab.
        /// </summary>
        private bool m_bIsIniGridZone;
        private bool m_bLastCellSelected;
        private iGCell m_oIGridCurrentCell;
        private bool m_bShowAssignmentColumn = true;

        /// <summary>
        /// Filled by HandleCellSelection. In row-selection mode (assign column hidden) it holds the
        /// selected row's client or grouping ID and the Tag's type; the ID is null when the cell is
        /// not selected and Guid.Empty after any checkbox-mode click.
        /// </summary>
        public Guid? CellSelectionModeSelectedID;
        public Type CellSelectionModeSelectedType;
        /// <summary>
        /// Passed to GetAllClients in BuildHierarchy, so it decides which clients can appear as
        /// rows; group members outside the filter are dropped.
        /// </summary>
        ClientFilter m_clientfilter = ClientFilter.AssociatedOnly;
        [Browsable(true)]
        public ClientFilter ClientFilter
        {
            get { return m_clientfilter; }
            set{ m_clientfilter = value; }
        }
        /// <summary>
        /// ID of the hierarchy the grid was last built for. RecreateGrid rebuilds only when the
        /// selected ID differs from it, so clearing it forces a rebuild on the next selection
        /// change.
        /// </summary>
        public int? CurrentHierarchy;
        /// <summary>
        /// Baseline captured by ResetIsDirty; while null, IsDirty always reports true.
        /// </summary>
        private HashSet<Guid> m_oOldIDsForDirtyChecks;
        private int? m_iOldHierarchyForDirtyChecks;
        public event CheckChangedAllEventHandler CheckChangedAll;
        public event CheckChangedEventHandler CheckChanged;
        /// <summary>
        /// Raised with null event args at the end of a rebuild in RecreateGrid.
        /// </summary>
        public event EventHandler SelectedHierarchyChanged;
        
        /// <summary>
        /// Lists passed to the last SetAssignments call. RecreateGrid reapplies them after a
        /// hierarchy switch when the old grid had nothing ticked.
        /// </summary>
        private ClientGroupingList m_oClientChildGroupList;
        private ClientGroupingList m_oClientChildClientList;
        private ClientGroupingList m_oIndeterminateClientList;
        /// <summary>
        /// Rebuilt by every BuildHierarchy call and keyed by ClientID. Dictionary.Add throws if the
        /// data source returns the same ClientID twice.
        /// </summary>
        private Dictionary<Guid, Clients> m_dClients;

        #endregion Member Variables

        public CtrlClientGroupingHierarchy()
        {
            InitializeComponent();

            // CurRowChanged is hooked here instead of in the designer; it keeps the edit-client
            // button enabled only on client rows.
            this.iGridMembership.CurRowChanged += IGridMembership_CurRowChanged;
        }

        /// <summary>
        /// Null until BuildHierarchy has run; afterwards it holds every client returned by the
        /// filter, including clients that no group row lists.
        /// </summary>
        public Dictionary<Guid,Clients> Clients
        {
            get { return m_dClients; }
        }

        #region Initialize Methods

        /// <summary>
        /// Convenience overloads that take configuration and data access from the application
        /// object or pass them straight through, always with showSelectAllOnToolbar false.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, bool allClients, bool showCustomGroups, bool showEditClientBtn, 
            bool showApplyAllStoresChkbx, bool showSelectAll, bool showHideUncheckedChkbx, bool showAssignmentColumn)
        {
            Initialize(appObject.AppConfig, appObject.RemoteDataAccessSQL, allClients, showCustomGroups, showEditClientBtn, 
                showApplyAllStoresChkbx, showSelectAll, showHideUncheckedChkbx, showAssignmentColumn, false);            
        }

        public void Initialize(clsApplicationConfiguration appConfig, ARemoteDataAccessSQL rdaSQL, bool allClients, 
            bool showCustomGroups, bool showEditClientBtn, bool showApplyAllStoresChkbx, bool showSelectAll, bool showHideUncheckedChkbx, bool showAssignmentColumn)
        {
            Initialize(appConfig, rdaSQL, allClients, showCustomGroups, showEditClientBtn,
                showApplyAllStoresChkbx, showSelectAll, showHideUncheckedChkbx, showAssignmentColumn, false);
        }

        /// <summary>
        /// Stores the options, shows or hides toolbar and panel controls to match them, fills the
        /// hierarchy combo, and selects its first item, which builds the grid. It appends to the
        /// combo without clearing it, so it is meant to run once per control.
        /// </summary>
        public void Initialize(clsApplicationConfiguration appConfig, ARemoteDataAccessSQL rdaSQL, bool allClients, 
            bool showCustomGroups, bool showEditClientBtn, bool showApplyAllStoresChkbx, bool showSelectAll, bool showHideUncheckedChkbx, bool showAssignmentColumn, bool showSelectAllOnToolbar)
        {
            m_oAppConfig = appConfig;
            m_oRDASQL = rdaSQL;
            m_bAllClients = allClients;            
            m_bShowCustomGroups = showCustomGroups;
            m_bShowEditClientBtn = showEditClientBtn;
            this.toolStripButtonEditClient.Visible = m_bShowEditClientBtn;
            this.toolStripButtonEditClient.Enabled = m_bShowEditClientBtn;

            // The button caption is a resource format string filled with the configured singular
            // client name.
            if (m_bShowEditClientBtn)
                this.toolStripButtonEditClient.Text = string.Format(AdministrativeUIresources.Strings.EditClient, m_oAppConfig.SystemNameClientSingular);
            
            m_bShowApplyAllStoresChkbx = showApplyAllStoresChkbx;
            this.chbAllClients.Visible = m_bShowApplyAllStoresChkbx;
            this.chbAllClients.Enabled = m_bShowApplyAllStoresChkbx;

            m_bShowSelectAll = showSelectAll;

            // Select-all appears in one of three forms: toolbar buttons with the panel checkbox
            // hidden, the panel checkbox with the toolbar items hidden, or neither. The single &
            // on two bools evaluates like &&.
            if (m_bShowSelectAll & showSelectAllOnToolbar)
            {
                this.chkSelectAll.Visible = false;
                this.chkSelectAll.Enabled = false;
            }
            else if (m_bShowSelectAll && !showSelectAllOnToolbar)
            {
                this.tssSelectSeperator.Visible = false;

                this.tsbSelectAll.Visible = this.tsbSelectAll.Enabled = false;
                this.tsbSelectNone.Visible = this.tsbSelectNone.Enabled = false;
                this.tslSelect.Visible = false;
            }
            else
            {
                this.chkSelectAll.Visible = false;
                this.chkSelectAll.Enabled = false;

                this.tssSelectSeperator.Visible = false;
                this.tsbSelectAll.Visible = this.tsbSelectAll.Enabled = false;
                this.tsbSelectNone.Visible = this.tsbSelectNone.Enabled = false;
                this.tslSelect.Visible = false;
            }
            
            m_bShowHideUncheckedChkbx = showHideUncheckedChkbx;
            this.chkHideChk.Visible = m_bShowHideUncheckedChkbx;
            this.chkHideChk.Enabled = m_bShowHideUncheckedChkbx;

            // The options panel is hidden and undocked when none of its three checkboxes would be
            // shown, so it takes no space in the group box.
            if (!showApplyAllStoresChkbx && (!showSelectAll || showSelectAllOnToolbar) && !showHideUncheckedChkbx)
            {
                this.pnlOptions.Visible = false;
                this.pnlOptions.Dock = DockStyle.None;
            }
            
            m_bShowAssignmentColumn = showAssignmentColumn;

            // The separator before the edit-client button is shown only when some toolbar item
            // other than the expand and collapse buttons reports Visible; the loop stops at the
            // first such item.
            toolStripSeparatorEditClient.Visible = false;
            for (int index = 0; index < tlsGroupings.Items.Count && !toolStripSeparatorEditClient.Visible; index++)
            {
                if(tlsGroupings.Items[index].Name != "tsbExpandAll" && tlsGroupings.Items[index].Name != "tsbContractAll" && tlsGroupings.Items[index].Visible)
                {
                    toolStripSeparatorEditClient.Visible = true;
                }
            }
            
            // Group box caption and "apply to all" label take the configured plural client name
            // from the configuration.
            gbxMembers.Text = m_oAppConfig.SystemNameClientPlural; 
            chbAllClients.Text = string.Format(AdministrativeUIresources.Strings.ApplyToAllClients, m_oAppConfig.SystemNameClientPlural.ToLower());
            
            // Each hierarchy object is added to the combo directly. Later code casts every item
            // back to ClientGroupingHierarchy, so only such objects may be added.
            var clientGroupingHierarchies = m_oRDASQL.GetAllClientGroupingHierarchies(); 
            foreach (ClientGroupingHierarchy cgh in clientGroupingHierarchies) {
                cboHierarchy.Items.Add(cgh);
            }
            
            
            // The "None" entry is built locally with ID -1 and appended after the real
            // hierarchies. Choosing it shows a flat list of clients.
            ClientGroupingHierarchy noHierarchy = new ClientGroupingHierarchy()
            {
                Name = NONE_HIERARCHY_NAME,
                ID = NONE_HIERARCHY_ID
            };
            cboHierarchy.Items.Add(noHierarchy);
            
            // Selecting the first item moves the index from -1 to 0, which raises
            // SelectedIndexChanged and builds the grid through RecreateGrid. A second call finds
            // an item already selected and skips this.
            if (cboHierarchy.SelectedItem == null && cboHierarchy.Items.Count > 0)
                cboHierarchy.SelectedItem = cboHierarchy.Items[DEFAULT_HIERARCHY_INDEX];
            
            // Setting Checked raises chbAllClients_CheckedChanged when the value changes, which
            // disables the grid if the "apply to all" box is shown.
            this.chbAllClients.Checked = m_bAllClients;   
        }

        #endregion

        #region Client message grid building Methods

        /// <summary>
        /// Clears and rebuilds the columns and rows for the selected hierarchy. It loads all
        /// clients, nests them under that hierarchy's groups (or lists them flat), appends custom
        /// groups if enabled, and sizes the columns. Ticks are not kept; RecreateGrid captures and
        /// reapplies them around this call.
        /// </summary>
        public void BuildHierarchy()
        {            
            // The grid is reset before the selection check, so with no hierarchy selected the
            // result is an empty grid with fresh columns.
            InitializeIGrid();
            if (cboHierarchy.SelectedItem == null)
            {
                return;
            }

            // The selected item's ID decides the whole layout: -1 gives a flat client list, any
            // other value loads that hierarchy's groups.
            int hierarchyID = ((ClientGroupingHierarchy)(cboHierarchy.SelectedItem)).ID;

            List<Clients> clients;

			// The data set's first table must have ClientID, ClientName, IntegrationID and
			// IntegrationID2 columns. DBNull values leave the matching Clients property at its
			// default.
			using(DataSet oClientsDS = m_oRDASQL.GetAllClients(true, m_clientfilter, false))
			{
                clients = new List<Clients>(oClientsDS.Tables[0].Rows.Count);
                m_dClients = new Dictionary<Guid, Clients>(oClientsDS.Tables[0].Rows.Count);

				foreach (DataRow dr in oClientsDS.Tables[0].Rows)
				{
					var c = new Clients();
					c.ClientID = (Guid) dr["ClientID"];
                    var drValue = dr["ClientName"];
                    if (drValue != DBNull.Value)
                        c.ClientName = (string) drValue;
                    drValue = dr["IntegrationID"];
                    if (drValue != DBNull.Value)
                        c.IntegrationID = (string) drValue;
                    drValue = dr["IntegrationID2"];
                    if (drValue != DBNull.Value)
                        c.IntegrationID2 = (string)drValue;

                    clients.Add(c);
                    // Every client goes into both the list used for the flat layout and the
                    // dictionary used to resolve group members by ID.
                    m_dClients.Add(c.ClientID, c);
                } 
            }

            // For "None" the grid is still empty here, so the computed level is 0 and every client
            // becomes a top-level row.
            if (hierarchyID == NONE_HIERARCHY_ID)
            {
                AddClientRowsToHierarchyGrid(clients, this.iGridMembership.ForeColor, NONE_HIERARCHY_ID, InsertPosition.Current);
            }
            else
            {
                // Add Hierarchy Groups. Not Custom Groups.
                List<ClientGroupingForAdmin> allClientGroupings = m_oRDASQL.GetAllClientGroupings(false, true, true, hierarchyID);
                // Groups are indexed by ID so child group and member lookups during recursion are
                // direct. Only HierarchyLevel 0 groups become roots; deeper ones are reached
                // through their parents' ChildGroupingIDs.
                var groupsDictionary = new Dictionary<Guid, ClientGroupingForAdmin>(allClientGroupings.Count);
                var topLevelGroups = new ClientGroupingForAdminList();

                foreach (var group in allClientGroupings)
                {
                    groupsDictionary.Add(group.ClientGroupingID, group);

                    if (group.HierarchyLevel == 0)
                        topLevelGroups.Add(group);
                }
                
                // A hierarchy with no top-level groups falls back to the flat client list.
                // Otherwise only clients listed as members of a reachable group appear.
                if (topLevelGroups.Count == 0)
                    AddClientRowsToHierarchyGrid(clients, this.iGridMembership.ForeColor, NONE_HIERARCHY_ID, InsertPosition.Current);
                else
                    AddRowsToHierarchyGrid(topLevelGroups, groupsDictionary, m_dClients, this.iGridMembership.ForeColor, InsertPosition.Current);
            }

            // Add Custom Groups.
            if (m_bShowCustomGroups)
            {
                // Custom groups are kept only when their GroupHierarchyID equals the selected
                // hierarchy, with "None" compared as 0. Example: "None" selected keeps groups with
                // GroupHierarchyID 0.
                ClientGroupingForAdminList customGroupings = m_oRDASQL.GetAllClientGroupings(false, false, true, 0);

                // Walking backwards keeps Remove from shifting items that have not been checked
                // yet.
                for (int i = customGroupings.Count - 1; i >= 0; i--)
                {
                    int hierarchyForCompareParam = hierarchyID;
                    if (hierarchyForCompareParam == NONE_HIERARCHY_ID)
                        hierarchyForCompareParam = 0;

                    if (customGroupings[i].GroupHierarchyID != hierarchyForCompareParam)
                        customGroupings.Remove(customGroupings[i]);
                }

                // Null dictionaries make AddRowsToHierarchyGrid add only the custom group rows
                // themselves, without member or child rows, after all hierarchy rows.
                AddRowsToHierarchyGrid(customGroupings, null, null, this.iGridMembership.ForeColor, InsertPosition.Current);
            }

            // Columns are sized only after all rows exist, so the widths fit the longest ID and
            // name within the 20 to 1000 limits set in InitializeIGrid.
            this.iGridMembership.Cols[COLKEY_ID].AutoWidth();
            this.iGridMembership.Cols[COLKEY_NAME].AutoWidth();

            // ID and name cells are locked, so only the assign column can be edited.
            foreach (iGRow row in this.iGridMembership.Rows)
            {
                row.Cells[COLKEY_ID].ReadOnly = iGBool.True;
                row.Cells[COLKEY_NAME].ReadOnly = iGBool.True;
            }
        }
        
        /// <summary>
        /// Clears rows and columns, then defines the ID, name and check columns and the row
        /// patterns. BuildHierarchy calls it first on every rebuild.
        /// </summary>
        private void InitializeIGrid()
        {
            this.iGridMembership.Rows.Clear();
            this.iGridMembership.Cols.Clear();

            this.iGridMembership.DefaultCol.AllowGrouping = false;
            this.iGridMembership.DefaultCol.AllowMoving = true;
            this.iGridMembership.DefaultCol.AllowSizing = true;
            this.iGridMembership.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            this.iGridMembership.DefaultCol.CellStyle.SingleClickEdit = iGBool.False;
            this.iGridMembership.DefaultCol.CellStyle.EmptyStringAs = iGEmptyStringAs.Null;

            // The check column's style is cloned from the default column style. Ticking by single
            // click is enabled only on that column; the ID and name columns keep single-click
            // editing off.
            iGCellStyle cellStyle = this.iGridMembership.DefaultCol.CellStyle.Clone();
            cellStyle.Type = iGCellType.Check;
            cellStyle.SingleClickEdit = iGBool.True;
            cellStyle.ValueType = typeof (bool);
            cellStyle.Type = iGCellType.Check;

            iGColPattern checkBoxColumnPattern = this.iGridMembership.DefaultCol.Clone();
            checkBoxColumnPattern.CellStyle = cellStyle.Clone();
            checkBoxColumnPattern.CellStyle.ImageAlign = iGContentAlignment.MiddleCenter;
            checkBoxColumnPattern.CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            // Columns are added by key so every other method can address them through the COLKEY_
            // constants, whatever their order on screen.
            iGCol iGridColumnID = this.iGridMembership.Cols.Add(COLKEY_ID, AdministrativeUIresources.Strings.ID);
            iGridColumnID.MinWidth = 20;            
            iGridColumnID.MaxWidth = 1000;            

            iGCol iGridColumnName = this.iGridMembership.Cols.Add(COLKEY_NAME, AdministrativeUIresources.Strings.Name);
            iGridColumnName.MinWidth = 20;
            iGridColumnName.MaxWidth = 1000;            
            
            // The assign column is always created but hidden when m_bShowAssignmentColumn is
            // false. In that case HandleCellSelection switches to row-selection mode.
            iGCol iGridColumnAssigned = this.iGridMembership.Cols.Add(COLKEY_ASSIGNED, AdministrativeUIresources.Strings.Assign,
                                                             checkBoxColumnPattern);
            iGridColumnAssigned.MinWidth = 20;
            iGridColumnAssigned.MaxWidth = 50;
            iGridColumnAssigned.Visible = m_bShowAssignmentColumn;

            // The ID column draws the tree lines and expand buttons.
            this.iGridMembership.TreeCol = iGridColumnID;

            // Rows from this pattern show a tree button. SelectAllChildCells cascades only from
            // rows whose tree button is visible, so hierarchy groups cascade and client or custom
            // group rows do not.
            this.m_oHierarchyGroupRowPattern = this.iGridMembership.DefaultRow.Clone();
            this.m_oHierarchyGroupRowPattern.CellStyle = new iGCellStyle();
            this.m_oHierarchyGroupRowPattern.TreeButton = iGTreeButtonState.Visible;

            // Created only with custom groups on; AddRowsToHierarchyGrid reads it only in that
            // case.
            if (m_bShowCustomGroups)
            {
                this.m_oCustomGroupRowPattern = this.iGridMembership.DefaultRow.Clone();
                this.m_oCustomGroupRowPattern.CellStyle = new iGCellStyle();
            }

            this.m_oClientRowPattern = this.iGridMembership.DefaultRow.Clone();
            this.m_oClientRowPattern.CellStyle = new iGCellStyle();

            this.m_oMissingClientRowPattern = this.iGridMembership.DefaultRow.Clone();
            this.m_oMissingClientRowPattern.CellStyle = new iGCellStyle();

            this.m_oMissingCustomGroupRowPattern = this.iGridMembership.DefaultRow.Clone();
            this.m_oMissingCustomGroupRowPattern.CellStyle = new iGCellStyle();
        }
        
        /// <summary>
        /// Adds one row per client, sorted by integration ID and then name, at the given level and
        /// position. The list is sorted in place, so the caller's list order changes.
        /// </summary>
        public void AddClientRowsToHierarchyGrid(List<Clients> clients, Color itemColor, int iLevel, InsertPosition position)
        {
            // Level -1 means one deeper than the last row, or 0 in an empty grid. Example: called
            // right after a group row at level 1 was added, the clients get level 2.
            if (iLevel == -1)
            {
                if (this.iGridMembership.Rows.Count != 0)
                    iLevel = this.iGridMembership.Rows[this.iGridMembership.Rows.Count - 1].Level;
                
                if (iLevel < 0)
                    iLevel = 0;
                else
                    iLevel++;
            }

            // string.Compare orders null before any string, so clients without an integration ID
            // sort first.
            clients.Sort(delegate(Clients x, Clients y)
            {
                int result = string.Compare(x.IntegrationID, y.IntegrationID);
                if (result == 0)
                    result = string.Compare(x.ClientName, y.ClientName);
                return result;
            });

            // rowIndex -1 (Current) means append. Begin and End give a concrete insert index.
            int rowIndex = -1;
            switch (position)
            {
                case InsertPosition.End:
                    rowIndex = this.iGridMembership.Rows.Count;
                    break;
                case InsertPosition.Begin:
                    rowIndex = 0;
                    break;
            }

            foreach (Clients client in clients)
            {
                iGRow row = null;
                
                // Appended rows use the normal client pattern. Inserted rows advance rowIndex so
                // the batch keeps its sorted order, and their assign cell is forced to ticked and
                // disabled.
                if (rowIndex == -1)
                {
                    row = this.iGridMembership.Rows.Add(this.m_oClientRowPattern);
                }
                else
                {
                    // A disabled assign cell is skipped by SetAssignments when writing and by
                    // GetAssociatedGroupsAndClients when collecting, and clicks on it do nothing
                    // in HandleCellSelection.
                    row = this.iGridMembership.Rows.Insert(rowIndex++, this.m_oMissingClientRowPattern);

                    row.Cells[COLKEY_ASSIGNED].Value = true;
                    row.Cells[COLKEY_ASSIGNED].Enabled = iGBool.False;                    
                }

                // With the control read-only, new rows are locked as they are created, since
                // SetControlReadOnly only updates rows that already exist.
                if(m_bReadOnly)
                {
                    row.CellStyle.ReadOnly = iGBool.True;
                    row.CellStyle.Enabled = iGBool.False;
                }

                row.CellStyle.ForeColor = itemColor;
                row.Cells[COLKEY_ID].Value = client.IntegrationID;
                row.Cells[COLKEY_NAME].Value = client.ClientName;
                row.Level = iLevel;
                // The Tag holds the client object itself; other methods use the Tag's type to tell
                // client rows from group rows.
                row.Tag = client;
            }
        }
        
        /// <summary>
        /// Adds the given groups in sorted order, each row followed by its member clients and then,
        /// recursively, its child groups, so the grid comes out depth first. ParentGroups is sorted
        /// in place.
        /// </summary>
        public void AddRowsToHierarchyGrid(ClientGroupingForAdminList ParentGroups, Dictionary<Guid, ClientGroupingForAdmin> ClientGroups, Dictionary<Guid, Clients> Clients, Color itemColor, InsertPosition position)
        {
            // When both groups have HierarchyID 0 or below (custom groups) they are ordered by
            // GroupType, otherwise by IntegrationID. Ties are broken by GroupBackendName.
            ParentGroups.Sort(delegate(ClientGroupingForAdmin x, ClientGroupingForAdmin y)
            {
                int result = 0;

                if (x.HierarchyID <= 0 && y.HierarchyID <= 0)
                    result = string.Compare(x.GroupType, y.GroupType);
                else
                    result = string.Compare(x.IntegrationID, y.IntegrationID);

                if (result == 0)
                    result = string.Compare(x.GroupBackendName, y.GroupBackendName);
                return result;
            });

            int rowIndex = -1;
            switch (position)
            {
                case InsertPosition.End:
                    rowIndex = this.iGridMembership.Rows.Count;
                    break;
                case InsertPosition.Begin:
                    rowIndex = 0;
                    break;
            }

            foreach (ClientGroupingForAdmin group in ParentGroups)
            {
                iGRow row = null;
                if (rowIndex == -1)
                {
                    // HierarchyID above 0 selects the hierarchy pattern with a tree button; 0 or
                    // below selects the custom pattern. With custom groups off, every group uses
                    // the hierarchy pattern, since the custom pattern was never created.
                    if (m_bShowCustomGroups)
                    {
                        iGRowPattern selectedPattern = group.HierarchyID > 0 ? this.m_oHierarchyGroupRowPattern : this.m_oCustomGroupRowPattern;
                        row = this.iGridMembership.Rows.Add(selectedPattern);
                    }
                    else
                    {
                        row = this.iGridMembership.Rows.Add(this.m_oHierarchyGroupRowPattern);
                    }
                }
                else 
                {
                    row = this.iGridMembership.Rows.Insert(rowIndex++, this.m_oMissingCustomGroupRowPattern);

                    row.Cells[COLKEY_ASSIGNED].Value = true;
                    row.Cells[COLKEY_ASSIGNED].Enabled = iGBool.False;
                }

                if(m_bReadOnly)
                {
                    row.CellStyle.ReadOnly = iGBool.True;
                    row.CellStyle.Enabled = iGBool.False;
                }

                row.CellStyle.ForeColor = itemColor;
                // Custom groups show a resource prefix plus their GroupType in the ID column.
                // Hierarchy groups show their IntegrationID.
                if (group.HierarchyID <= 0)
                {
                    row.Cells[COLKEY_ID].Value = AdministrativeUIresources.Strings.ClientGroupPrefix + group.GroupType;
                    row.Cells[COLKEY_NAME].Value = group.GroupBackendName;
                }
                else
                {
                    row.Cells[COLKEY_ID].Value = group.IntegrationID;
                    row.Cells[COLKEY_NAME].Value = group.GroupBackendName;
                }

                // The row level comes from the group's own HierarchyLevel, not from the recursion
                // depth. Member clients are then placed one level below this row through level -1.
                row.Level = (int)group.HierarchyLevel;
                row.Tag = group;

                // Member IDs not found in the client dictionary are skipped, for example clients
                // excluded by ClientFilter. Members and nested groups use the grid's fore color,
                // not itemColor.
                if (group.ClientIDs.Count != 0 && Clients != null)
                {
                    List<Clients> childClients = new List<Clients>(group.ClientIDs.Count);
                    foreach (Guid clientId in group.ClientIDs)
                    {
                        Clients curClient;
                        if (Clients.TryGetValue(clientId, out curClient))
                            childClients.Add(curClient);
                    }

                    this.AddClientRowsToHierarchyGrid(childClients, this.iGridMembership.ForeColor, NONE_HIERARCHY_ID,
                                                         InsertPosition.Current);
                }

                // Child IDs missing from the dictionary are skipped. Member clients are added
                // before child groups, so within a group client rows come first.
                if (group.ChildGroupingIDs.Count != 0 && ClientGroups != null)
                {
                    ClientGroupingForAdminList childGroups = new ClientGroupingForAdminList(group.ChildGroupingIDs.Count);
                    foreach (Guid childGroupId in group.ChildGroupingIDs)
                    {
                        ClientGroupingForAdmin curGroup;
                        if (ClientGroups.TryGetValue(childGroupId, out curGroup))
                            childGroups.Add(curGroup);
                    }

                    this.AddRowsToHierarchyGrid(childGroups, ClientGroups, Clients, this.iGridMembership.ForeColor, InsertPosition.Current);
                }
            }
        }

        /// <summary>
        /// Writes the same tick to every descendant of the given row, found as the following rows
        /// with a deeper level, and raises CheckChanged for each client among them. Descendant
        /// cells are written even when disabled, and only rows showing a tree button cascade.
        /// </summary>
        private void SelectAllChildCells(iGCell SelectedCell, bool SelectFromEdit)
        {
            // The value pushed down is the opposite of the cell's current state: null, false or
            // Indeterminate give true, and true gives false.
            bool CheckSelected = ((SelectedCell.Value == null) || (SelectedCell.Value.Equals(false) || SelectedCell.Value.Equals(CheckState.Indeterminate)));
            
            // Callers restoring saved state pass true so descendants are always ticked, whatever
            // the cell currently holds.
            if (SelectFromEdit)
                CheckSelected = true;

            int currentLevel = SelectedCell.Row.Level;
            if (SelectedCell.Row.TreeButton == iGTreeButtonState.Visible)
            {
                // Depth-first order means the subtree ends at the first row whose level is not
                // deeper. Example: a level-0 group at row 3 with rows 4-6 at levels 1-2 and row 7
                // at level 0 updates rows 4-6 and stops at 7.
                for (int childRowIndex = SelectedCell.RowIndex + 1; childRowIndex < this.iGridMembership.Rows.Count; childRowIndex++)
                {
                    if (this.iGridMembership.Rows[childRowIndex].Level <= currentLevel)
                        break;
                    else
                    {
                        // The event fires before the cell changes, so handlers still see the old
                        // value in the grid. Each descendant's expanded state follows its new
                        // tick.
                        if (this.CheckChanged != null && (this.iGridMembership.Rows[childRowIndex].Tag is Clients))
                        {
                            Guid clientID = ((Clients)this.iGridMembership.Rows[childRowIndex].Tag).ClientID;
                            this.CheckChanged(this, clientID, CheckSelected);
                        }
                        this.iGridMembership.Cells[childRowIndex, COLKEY_ASSIGNED].Value = CheckSelected;
                        this.iGridMembership.Cells[childRowIndex, COLKEY_ASSIGNED].Row.Expanded = CheckSelected;
                    }
                    
                }
            }
        }
        
        /// <summary>
        /// Unticks every ancestor of the given row without raising events. Walking upward, each row
        /// shallower than the last one found is the next ancestor. Example: a level-3 row unticks
        /// the nearest rows above it at levels 2, 1 and 0.
        /// </summary>
        private void DeselectParentGroup(iGCell SelectedCell)
        {
            int currentLevel = this.iGridMembership.Rows[SelectedCell.RowIndex].Level;
            // The loop continues to row 0 instead of stopping at level 0, but the level test lets
            // only ancestors through.
            for (int parentRowIndex = SelectedCell.RowIndex - 1; parentRowIndex >= 0; parentRowIndex--)
            {
                if (this.iGridMembership.Rows[parentRowIndex].Level < currentLevel)
                {
                    this.iGridMembership.Rows[parentRowIndex].Cells[COLKEY_ASSIGNED].Value = false;
                    currentLevel = this.iGridMembership.Rows[parentRowIndex].Level;
                }
            }
        }
        
        /// <summary>
        /// Walks the rows bottom-up and sets each row's expanded state so ticked branches stay
        /// folded while unticked groups holding ticked descendants open. expandedLevels records,
        /// per level, the rows below that counted as open, and cachedLevel is the level of the row
        /// just below the current one.
        /// </summary>
        public void ExpandTopLevelRows()
        {          
            Dictionary<int, List<iGRow>> expandedLevels = new Dictionary<int, List<iGRow>>();
            int cachedLevel = this.iGridMembership.Rows[this.iGridMembership.Rows.Count - 1].Level;
            bool ignoreContract = false;

            // Trace: G0 (level 0, unticked), G1 (level 1, ticked), C (level 2, ticked). C is
            // recorded at level 2. G1 is ticked, so C collapses, G1 collapses but is still
            // recorded at level 1. G0 is unticked with a recorded level-1 row, so it opens.
            // Result: G0 open, G1 closed.
            for (int i = this.iGridMembership.Rows.Count - 1; i >= 0; i--)
            {
                iGRow row = this.iGridMembership.Rows[i];

                // Rows start expanded when ticked or Indeterminate and collapsed when null or
                // false; the steps below then adjust parents.
                if (row.Cells[COLKEY_ASSIGNED].Value == null)
                {
                    row.Expanded = false;
                }
                else
                {
                    row.Expanded = !row.Cells[COLKEY_ASSIGNED].Value.Equals(false);
                }

                // A shallower row than the one below is the parent of the rows just recorded at
                // cachedLevel.
                if (row.Level < cachedLevel)
                {
                    // A ticked parent closes its recorded children and itself, then ignoreContract
                    // keeps it recorded, so its own unticked parent still opens to show it.
                    if (row.Expanded)
                    {
                        foreach (iGRow childRow in expandedLevels[cachedLevel])
                        {
                            childRow.Expanded = false;
                        }
                        expandedLevels[cachedLevel].Clear();
                        row.Expanded = false;
                        ignoreContract = true;
                    }
                    else if (expandedLevels.ContainsKey(cachedLevel) && expandedLevels[cachedLevel].Count > 0)
                    {
                        // An unticked parent opens only when at least one of its children at
                        // cachedLevel was recorded as open.
                        row.Expanded = true;
                    }
                }
                else if (row.Level > cachedLevel)
                {
                    // Moving to a deeper level starts a new subtree; records left from a deeper
                    // sibling subtree are cleared so they cannot open an unrelated parent.
                    foreach (KeyValuePair<int, List<iGRow>> kvp in expandedLevels)
                    {
                        if (kvp.Key > cachedLevel)
                        {
                            kvp.Value.Clear();
                        }
                    }
                }

                // ignoreContract records the collapsed ticked group once, then resets so later
                // rows are recorded only by their own expanded state.
                if (row.Expanded || ignoreContract)
                {
                    if (expandedLevels.ContainsKey(row.Level))
                    {
                        expandedLevels[row.Level].Add(row);
                    }
                    else
                    {
                        var rows = new List<iGRow>();
                        rows.Add(row);
                        expandedLevels.Add(row.Level, rows);
                    }
                    ignoreContract = false;
                }

                // The next row up compares its level against this one.
                cachedLevel = row.Level;
            }
        }
        
        public void SetCheckedOnAllRowsInGrid(bool check)
        {
            SetCheckedOnAllRowsInGrid(check, null);
        }

        /// <summary>
        /// Writes the tick to every row except rowNotApplicable, including hidden, disabled and red
        /// rows, and raises no events.
        /// </summary>
        public void SetCheckedOnAllRowsInGrid(bool check, iGRow rowNotApplicable)
        {
            foreach (iGRow row in this.iGridMembership.Rows)
            {
                if (row != rowNotApplicable)
                {
                    row.Cells[COLKEY_ASSIGNED].Value = check;                    
                }
            }
        }

        /// <summary>
        /// Acts only when the "apply to all" box is shown. Ticking it disables the grid and both
        /// option boxes. Unticking enables them again, except that a ticked select-all keeps
        /// hide-unchecked disabled and a ticked hide-unchecked keeps select-all disabled.
        /// </summary>
        private void chbAllClients_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this.m_bShowApplyAllStoresChkbx)
            {
                this.iGridMembership.Enabled = !this.chbAllClients.Checked;
                this.chkSelectAll.Enabled = !this.chbAllClients.Checked;
                this.chkHideChk.Enabled = !this.chbAllClients.Checked;

                if (chkSelectAll.Checked && !this.chbAllClients.Checked) { chkHideChk.Enabled = this.chbAllClients.Checked; };
                if (chkHideChk.Checked && !this.chbAllClients.Checked) { chkSelectAll.Enabled = this.chbAllClients.Checked; };
            }
        }

        /// <summary>
        /// Selects the rule's hierarchy and ticks the rule's groups, with their descendants, and
        /// its clients. Selecting a different combo item rebuilds the grid first through
        /// SelectedIndexChanged, so the rows searched below belong to that hierarchy.
        /// </summary>
        public void LoadRuleIntoForm(int ClientHierarchyID, CentralizedProductFilterRule oRuleToUse)
        {
            // The first matching item is selected. With no match the previous selection stays.
            foreach(object hyItem in this.cboHierarchy.Items)
            {
                if(ClientHierarchyID == ((ClientGroupingHierarchy)hyItem).ID)
                {                        
                    this.cboHierarchy.SelectedItem = hyItem;
                    break;
                }
            }

            // The message appears only when the combo had no selection at all, since a previous
            // selection is kept when no ID matches.
            if (this.cboHierarchy.SelectedItem == null)
                MessageBox.Show(this, AdministrativeUIresources.Strings.ClientHierarchyNoLongerValid);
            
            // When the control was initialized with "apply to all", the rule's lists are not
            // applied to the rows.
            if (!m_bAllClients)
            {
                // A rule with no clients and no groups shows an error message and ticks nothing.
                if (oRuleToUse.ClientIds.Count + oRuleToUse.ClientGroupingIds.Count > 0)
                {
                    // Only the first row tagged with each group ID is ticked. SelectAllChildCells
                    // with SelectFromEdit true then ticks its descendants and raises CheckChanged
                    // for their clients.
                    foreach (Guid groupingID in oRuleToUse.ClientGroupingIds)
                    {
                        foreach (iGRow row in this.iGridMembership.Rows)
                        {
                            if ((row.Tag is ClientGroupingForAdmin) && (((ClientGroupingForAdmin)row.Tag).ClientGroupingID == groupingID))
                            {
                                row.Cells[COLKEY_ASSIGNED].Value = true;
                                SelectAllChildCells(row.Cells[COLKEY_ASSIGNED], true);
                                break;
                            }
                        }
                    }

                    // Client IDs are ticked one row each without raising CheckChanged. Each lookup
                    // scans the grid, so the cost grows with IDs times rows.
                    foreach (Guid clientID in oRuleToUse.ClientIds)
                    {
                        foreach (iGRow row in this.iGridMembership.Rows)
                        {
                            if ((row.Tag is Clients) && (((Clients)row.Tag).ClientID == clientID))
                            {
                                row.Cells[COLKEY_ASSIGNED].Value = true;
                                break;
                            }
                        }
                    }
                }
                else
                    MessageBox.Show(this, AdministrativeUIresources.Strings.ClientGroupingAssociationsNoLongerValid, AdministrativeUIresources.Strings.CatalogManagementTool, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Same steps as the rule overload, taking the hierarchy ID and the two ID lists directly.
        /// </summary>
        public void LoadRuleIntoForm(int ClientHierarchyID, List<Guid> ClientGroupingIds, List<Guid> ClientIds)
        {
            foreach (object hyItem in this.cboHierarchy.Items)
            {
                if (ClientHierarchyID == ((ClientGroupingHierarchy)hyItem).ID)
                {                        
                    this.cboHierarchy.SelectedItem = hyItem;
                    break;
                }
            }

            if (this.cboHierarchy.SelectedItem == null)
                MessageBox.Show(this, AdministrativeUIresources.Strings.ClientHierarchyNoLongerValid);
            
            if (!m_bAllClients)
            {
                if (ClientIds.Count + ClientGroupingIds.Count > 0)
                {
                    foreach (Guid groupingID in ClientGroupingIds)
                    {
                        foreach (iGRow row in this.iGridMembership.Rows)
                        {
                            if ((row.Tag is ClientGroupingForAdmin) && (((ClientGroupingForAdmin)row.Tag).ClientGroupingID == groupingID))
                            {
                                row.Cells[COLKEY_ASSIGNED].Value = true;
                                SelectAllChildCells(row.Cells[COLKEY_ASSIGNED], true);
                                break;
                            }
                        }
                    }

                    foreach (Guid clientID in ClientIds)
                    {
                        foreach (iGRow row in this.iGridMembership.Rows)
                        {
                            if ((row.Tag is Clients) && (((Clients)row.Tag).ClientID == clientID))
                            {
                                row.Cells[COLKEY_ASSIGNED].Value = true;
                                break;
                            }
                        }
                    }
                }
                else
                    MessageBox.Show(this, AdministrativeUIresources.Strings.ClientGroupingAssociationsNoLongerValid, AdministrativeUIresources.Strings.CatalogManagementTool, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Returns false whenever the "apply to all" box is not shown, whatever its Checked state.
        /// Save reads chbAllClients.Checked directly instead.
        /// </summary>
        public bool ApplyToAllClientsChkBxChecked()
        {
            bool result = false;
            if (m_bShowApplyAllStoresChkbx)
                result = chbAllClients.Checked;

            return result;
        }

        public object GetHierarchySelectedItem()
        {
            return this.cboHierarchy.SelectedItem;
        }

        public ComboBox.ObjectCollection GetHierarchyItems()
        {
            return this.cboHierarchy.Items;
        }

        /// <summary>
        /// With the hide-unchecked option only visible rows are collapsed, so rows hidden by the
        /// filter keep their expanded state; otherwise the grid collapses every row at once.
        /// </summary>
        public void CollapseAllRows()
        {
            // if we have the "hide unchecked" option,
            // then after hiding unchecked clients,
             if(m_bShowHideUncheckedChkbx)
             {
                 foreach(iGRow row in this.iGridMembership.Rows)
                 {
                     if (row.Visible)
                         row.Expanded = false;
                 }
             }
            else
            {       
                this.iGridMembership.Rows.CollapseAll();
            }            
        }

        /// <summary>
        /// Ticks rows whose group or client appears in the given lists, cascading each tick to
        /// descendants, and remembers the lists for RecreateGrid. Matching uses the ID plus both
        /// integration IDs through ClientGroupingList.Contains.
        /// </summary>
        public void SetAssignments(ClientGroupingList groups, ClientGroupingList clients, ClientGroupingList indeterminateCheckedClients)
        {
            m_oClientChildGroupList = groups;
            m_oClientChildClientList = clients;
            m_oIndeterminateClientList = indeterminateCheckedClients;

            // Rows are visited bottom-up, so a ticked ancestor's cascade overwrites any value its
            // descendants got from their own lookup.
            for (int i = this.iGridMembership.Rows.Count - 1; i >= 0; i--)
            {
                iGRow currRow = this.iGridMembership.Rows[i];
                object assigned = false;

                // Group rows are matched only against groups and client rows only against clients;
                // rows with any other Tag get false.
                ClientGroupingForAdmin currGroupingForAdmin = currRow.Tag as ClientGroupingForAdmin;
                if (currGroupingForAdmin != null)
                {
                    assigned = groups.Contains(currGroupingForAdmin.ClientGroupingID, currGroupingForAdmin.IntegrationID, currGroupingForAdmin.IntegrationID2);
                }
                else
                {
                    Clients currClients = currRow.Tag as Clients;
                    if (currClients != null)
                    {
                        assigned = clients.Contains(currClients.ClientID, currClients.IntegrationID, currClients.IntegrationID2);

                        // The indeterminate list is consulted only for client rows not already in
                        // the ticked list. Such clients get CheckState.Indeterminate.
                        if (indeterminateCheckedClients != null && assigned.Equals(false) &&
                            indeterminateCheckedClients.Contains(currClients.ClientID, currClients.IntegrationID, currClients.IntegrationID2))
                        {
                            assigned = CheckState.Indeterminate;
                        }                            
                    }
                }

                // Disabled assign cells keep their value, such as the locked ticks of inserted
                // rows.
                if (currRow.Cells[COLKEY_ASSIGNED].Enabled != iGBool.False)
                    //set any checks that must be marked
                    currRow.Cells[COLKEY_ASSIGNED].Value = assigned;

                // Ticked and Indeterminate rows are expanded and unticked rows collapsed.
                currRow.Expanded = !assigned.Equals(false);

                // The cascade runs for both true and Indeterminate, and it runs even when this
                // row's own cell was disabled and left unchanged.
                if (!assigned.Equals(false))
                {
                    //fill in any checks that show up because they are a child of marked heirarchy
                    SelectAllChildCells(currRow.Cells[COLKEY_ASSIGNED], true);
                }
            }
        }

        /// <summary>
        /// Overload without an indeterminate list; no row is set to Indeterminate.
        /// </summary>
        public void SetAssignments(ClientGroupingList groups, ClientGroupingList clients)
        {
            SetAssignments(groups, clients, null);
        }

        /// <summary>
        /// Scans the rows bottom-up for a client row equal to the given client by ID and both
        /// integration IDs through ClientInfo.ClientsAreEqual. Rows whose client Status is Deleted
        /// do not count.
        /// </summary>
        public bool ClientExistsInGrid(Clients client)
        {
            for (int i = this.iGridMembership.Rows.Count - 1; i >= 0; i--)
            {
                Clients currClient = this.iGridMembership.Rows[i].Tag as Clients;
                if (currClient != null && currClient.Status != StatusTypes.Deleted &&
                    ClientInfo.ClientsAreEqual(currClient.ClientID, currClient.IntegrationID, currClient.IntegrationID2,
                                               client.ClientID, client.IntegrationID, client.IntegrationID2))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Uses ClientGroupingForAdmin.Equals, so what counts as the same group is decided by that
        /// type.
        /// </summary>
        public bool ClientGroupExistsInGrid(ClientGroupingForAdmin clientGrouping)
        {
            for (int i = this.iGridMembership.Rows.Count - 1; i >= 0; i--)
            {
                ClientGroupingForAdmin currCgfa = this.iGridMembership.Rows[i].Tag as ClientGroupingForAdmin;
                if (currCgfa != null && currCgfa.Equals(clientGrouping))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Adds ticked client and group IDs to the rule and builds a description. A ticked group's
        /// ticked descendants are left out because the group covers them. Existing entries in the
        /// rule's lists are kept and count toward the description's total.
        /// </summary>
        public void Save(ref ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRule oRule, ref string ClientDescription)
        {
            string sFirstItemName = null;
            bool firstItemIsGroup = false;

            // With "apply to all" ticked, no IDs are added and the description is the all-clients
            // text.
            if (!chbAllClients.Checked)
            {            
                // topSelectedLevel is the level of the last recorded ticked group. Ticked rows
                // deeper than it are skipped as covered by that group.
                int topSelectedLevel = int.MaxValue;
                for (int rowIndex = 0; rowIndex < iGridMembership.Rows.Count; rowIndex++)
                {
                    iGRow currRow = iGridMembership.Rows[rowIndex];
                    // Only a value of exactly true counts. Indeterminate or null cells go to the
                    // else branch and reset the skip level.
                    if (currRow.Cells[COLKEY_ASSIGNED].Value != null && currRow.Cells[COLKEY_ASSIGNED].Value.Equals(true))
                    {
                        // Trace: G (level 0, ticked) is recorded and sets the skip level to 0. Its
                        // ticked children at level 1 are skipped. An unticked row resets the
                        // level, so a later ticked level-1 client is recorded.
                        if (currRow.Level <= topSelectedLevel)
                        {
                            if (currRow.Tag is Clients)
                            {
                                Guid clientId = ((Clients)(currRow.Tag)).ClientID;
                                oRule.ClientIds.Add(clientId);
                                if (sFirstItemName == null)
                                {
                                    sFirstItemName = Convert.ToString(currRow.Cells[COLKEY_ID].Value) + " - " + Convert.ToString(currRow.Cells[COLKEY_NAME].Value);
                                }
                            }
                            else if (currRow.Tag is ClientGroupingForAdmin)
                            {
                                Guid clientGroupingId = ((ClientGroupingForAdmin)(currRow.Tag)).ClientGroupingID;
                                oRule.ClientGroupingIds.Add(clientGroupingId);
                                // The description names the first group when any group is
                                // recorded; a client name is used only if no group follows. The
                                // value is "ID - Name" from the row's cells.
                                if (sFirstItemName == null || !firstItemIsGroup)
                                {
                                    sFirstItemName = currRow.Cells[COLKEY_ID].Value.ToString() + " - " + currRow.Cells[COLKEY_NAME].Value.ToString();
                                    firstItemIsGroup = true;
                                }

                                // Ticked client rows never change the skip level; only groups
                                // cover their subtree.
                                topSelectedLevel = currRow.Level; // no need to iterate into children
                            }
                        }
                    }
                    else
                    {
                        // Any unticked row, even inside a ticked group, ends the skip, so later
                        // ticked siblings in that group are recorded individually.
                        topSelectedLevel = int.MaxValue;
                    }
                }
                // Count 0 leaves ClientDescription as the caller passed it. Counts 1, 2 and more
                // pick different resource formats.
                int iSelectedClientCount = oRule.ClientIds.Count + oRule.ClientGroupingIds.Count;
                if (iSelectedClientCount == 1)
                {
                    if (firstItemIsGroup)
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientGrouping,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), sFirstItemName);
                    else
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClient,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), sFirstItemName);
                }
                else if (iSelectedClientCount == 2)
                {
                    if (firstItemIsGroup)
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientGroupingAndOneMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), sFirstItemName);
                    else
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientAndOneMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), sFirstItemName);
                }
                else if (iSelectedClientCount > 2)
                {
                    // Example: one group plus three clients gives 4, so the group form is used
                    // with "3" as the count of the remaining items.
                    if (firstItemIsGroup)
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientGroupingAndManyMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), sFirstItemName, (iSelectedClientCount - 1).ToString());
                    else
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientAndManyMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), sFirstItemName, (iSelectedClientCount - 1).ToString());
                }
            }
            else
            {
                ClientDescription = string.Format(AdministrativeUIresources.Strings.ForAllClients, m_oAppConfig.SystemNameClientPlural.ToLower());
            }
        }

        /// <summary>
        /// Same selection and description steps as the rule overload, appending to the caller's ID
        /// lists instead of the rule's.
        /// </summary>
        public void Save(ref List<Guid> ClientGroupingIds, ref List<Guid> ClientIds, ref string ClientDescription)
        {
            string firstItemName = null;
            bool firstItemIsGroup = false;

            if (!chbAllClients.Checked)
            {            
                int topSelectedLevel = int.MaxValue;
                for (int rowIndex = 0; rowIndex < iGridMembership.Rows.Count; rowIndex++)
                {
                    iGRow currRow = iGridMembership.Rows[rowIndex];
                    if (currRow.Cells[COLKEY_ASSIGNED].Value != null && currRow.Cells[COLKEY_ASSIGNED].Value.Equals(true))
                    {
                        if (currRow.Level <= topSelectedLevel)
                        {
                            if (currRow.Tag is Clients)
                            {
                                Guid clientId = ((Clients)(currRow.Tag)).ClientID;
                                ClientIds.Add(clientId);
                                if (firstItemName == null)
                                {
                                    firstItemName = Convert.ToString(currRow.Cells[COLKEY_ID].Value) + " - " + Convert.ToString(currRow.Cells[COLKEY_NAME].Value);
                                }
                            }
                            else if (currRow.Tag is ClientGroupingForAdmin)
                            {
                                Guid clientGroupingId = ((ClientGroupingForAdmin)(currRow.Tag)).ClientGroupingID;
                                ClientGroupingIds.Add(clientGroupingId);
                                if (firstItemName == null || !firstItemIsGroup)
                                {
                                    firstItemName = currRow.Cells[COLKEY_ID].Value.ToString() + " - " + currRow.Cells[COLKEY_NAME].Value.ToString();
                                    firstItemIsGroup = true;
                                }

                                topSelectedLevel = currRow.Level; // no need to iterate into children
                            }
                        }
                    }
                    else
                    {
                        topSelectedLevel = int.MaxValue;
                    }
                }
                int iSelectedClientCount = ClientIds.Count + ClientGroupingIds.Count;
                if (iSelectedClientCount == 1)
                {
                    if (firstItemIsGroup)
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientGrouping,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), firstItemName);
                    else
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClient,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), firstItemName);
                }
                else if (iSelectedClientCount == 2)
                {
                    if (firstItemIsGroup)
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientGroupingAndOneMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), firstItemName);
                    else
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientAndOneMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), firstItemName);
                }
                else if (iSelectedClientCount > 2)
                {
                    if (firstItemIsGroup)
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientGroupingAndManyMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), firstItemName, (iSelectedClientCount - 1).ToString());
                    else
                        ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientAndManyMore,
                            m_oAppConfig.SystemNameClientSingular.ToLower(), firstItemName, (iSelectedClientCount - 1).ToString());
                }
            }
            else
            {
                ClientDescription = string.Format(AdministrativeUIresources.Strings.ForAllClients, m_oAppConfig.SystemNameClientPlural.ToLower());
            }
        }

        /// <summary>
        /// Used by HideUnchecked so every row is expanded before rows are hidden.
        /// </summary>
        private void ExpandAll()
        {
            this.iGridMembership.Rows.ExpandAll();
        }

        /// <summary>
        /// Collects ticked or Indeterminate rows whose assign cell is enabled, and skips every row
        /// below a collected group. Unlike Save, Indeterminate counts and disabled cells, such as
        /// inserted locked rows, are left out.
        /// </summary>
        public void GetAssociatedGroupsAndClients(ClientGroupingForAdminList oClientGroupingForAdmin, List<Clients> oChildClients)
        {
            bool ignoreCheckForPossibleChildren = false;
            iGRow ignoreCheckGroupRow = null;

            foreach (iGRow row in this.GetIGridRows())
            {
                // The skip lasts while rows stay deeper than the collected group, whatever their
                // own tick, and ends at the first row at or above its level.
                if (ignoreCheckForPossibleChildren && ignoreCheckGroupRow != null && ignoreCheckGroupRow.Level < row.Level)
                    continue;

                ignoreCheckForPossibleChildren = false;
                ignoreCheckGroupRow = null;
                if (row.Cells[COLKEY_ASSIGNED].Value != null)
                {
                    // A non-group row is cast to Clients, so every non-group row is expected to
                    // carry a client Tag.
                    if ((row.Cells[COLKEY_ASSIGNED].Value.Equals(CheckState.Indeterminate) || row.Cells[COLKEY_ASSIGNED].Value.Equals(true)) &&
                        row.Cells[COLKEY_ASSIGNED].Enabled != iGBool.False)
                    {
                        ClientGroupingForAdmin group = row.Tag as ClientGroupingForAdmin;
                        if (group != null)
                        {
                            oClientGroupingForAdmin.Add(group);
                            ignoreCheckForPossibleChildren = true;
                            ignoreCheckGroupRow = row;
                        }
                        else
                        {
                            Clients client = (Clients)row.Tag;
                            oChildClients.Add(client);
                        }
                    }
                }
            }            
        }

        /// <summary>
        /// One set holds both grouping and client IDs, which is the form IsDirty compares.
        /// </summary>
        private HashSet<Guid> GetAssociatedIDs()
        {
            ClientGroupingForAdminList associatedGroups = new ClientGroupingForAdminList();
            List<Clients> associatedClients = new List<Clients>();

            GetAssociatedGroupsAndClients(associatedGroups, associatedClients);

            HashSet<Guid> ids = new HashSet<Guid>(associatedGroups.Select((item) => { return item.ClientGroupingID; }));
            ids.UnionWith(associatedClients.Select((item) => { return item.ClientID; }));
            return ids;
        }
        #endregion

        #region Control Related Methods

        /// <summary>
        /// Null when no hierarchy is selected, so IsDirty can compare it with the saved nullable
        /// ID.
        /// </summary>
        private int? GetSelectedHierarchyID()
        {
            if (this.cboHierarchy.SelectedItem != null)
                return ((ClientGroupingHierarchy)(this.cboHierarchy.SelectedItem)).ID;

            return null;
        }

        /// <summary>
        /// Reports changes since the last ResetIsDirty: a different hierarchy or a different set of
        /// associated IDs. Order does not matter.
        /// </summary>
        public bool IsDirty()
        {
            // Before any ResetIsDirty call, the control always reports dirty.
            if (m_oOldIDsForDirtyChecks == null)
                return true;

            if (m_iOldHierarchyForDirtyChecks != GetSelectedHierarchyID())
                return true;

            return !m_oOldIDsForDirtyChecks.SetEquals(this.GetAssociatedIDs());
        }

        /// <summary>
        /// Call after loading state to make the current hierarchy and ticks the baseline.
        /// </summary>
        public void ResetIsDirty()
        {
            m_oOldIDsForDirtyChecks = this.GetAssociatedIDs();
            m_iOldHierarchyForDirtyChecks = GetSelectedHierarchyID();
        }

        /// <summary>
        /// Builds the client-only form of the description used by Save. Counts of 0 or below return
        /// an empty string.
        /// </summary>
        public string GetClientDescription(int clientCount, string clientName)
        {
            string ClientDescription = string.Empty;
            if (clientCount == 1)
            {
                ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClient, m_oAppConfig.SystemNameClientSingular.ToLower(), clientName);
            }
            else if (clientCount == 2)
            {
                ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientAndOneMore, m_oAppConfig.SystemNameClientSingular.ToLower(), clientName);
            }
            else if (clientCount > 2)
            {
                ClientDescription = string.Format(AdministrativeUIresources.Strings.ForOneClientAndManyMore, m_oAppConfig.SystemNameClientSingular.ToLower(), clientName, (clientCount - 1).ToString());
            }
            return ClientDescription;
        }

        /// <summary>
        /// Returns the nearest preceding row with a smaller level, which depth-first order makes
        /// the direct parent, or null for a top-level row.
        /// </summary>
        iGRow GetParentRow(iGRow SelectedRow)
        {
            int currentLevel = this.iGridMembership.Rows[SelectedRow.Index].Level;
            iGRow parentRow = null;
            for (int parentRowIndex = SelectedRow.Index - 1; parentRowIndex >= 0; parentRowIndex--)
            {
                if (this.iGridMembership.Rows[parentRowIndex].Level < currentLevel)
                {
                    parentRow = this.iGridMembership.Rows[parentRowIndex];
                    break;
                }
            }
            return parentRow;
        }

        #endregion

        #region Select/HideUnchecked methods
        
        /// <summary>
        /// SetSelectClients ticks or unticks the visible rows not painted red, updates
        /// hide-unchecked and raises CheckChangedAll. The loop that follows also writes visible red
        /// rows.
        /// </summary>
        public void SelectAllClient()
        {
            bool check = this.chkSelectAll.Checked;

            SetSelectClients(check);

            foreach (iGRow row in this.iGridMembership.Rows)
            {
                if (row.Visible)
                {
                    {
                        row.Cells[COLKEY_ASSIGNED].Value = check;
                    }
                }
            }
            // Hide-unchecked is disabled while everything is ticked, since the filter would hide
            // nothing.
            if (m_bShowHideUncheckedChkbx)
            {
                if (check)
                {
                    this.chkHideChk.Enabled = false;
                }
                else
                {
                    this.chkHideChk.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Filters the grid by the hide-unchecked box. When ticked, it hides unticked rows but
        /// keeps each shown row's direct parent visible with its check locked, and blocks
        /// select-all and expand or collapse. When unticked, it shows unticked rows again and
        /// unlocks their checks.
        /// </summary>
        public void HideUnchecked()
        {
            bool check = this.chkHideChk.Checked;
            if (check)
            {
                // Everything is expanded first so shown rows are not left inside collapsed parents
                // while the filter is on.
                this.ExpandAll();
                foreach (iGRow row in this.iGridMembership.Rows)
                {
                        // Null, false or CheckState.Unchecked count as unticked. Indeterminate
                        // rows stay visible.
                        if(row.Cells[COLKEY_ASSIGNED].Value == null 
                            || (row.Cells[COLKEY_ASSIGNED].Value.Equals(CheckState.Unchecked) 
                            || row.Cells[COLKEY_ASSIGNED].Value.Equals(false)))
                            {row.Visible = !check;}
                        else
                            {iGRow parent = GetParentRow(row);
                                // Parents come before children, so a parent hidden earlier is
                                // shown again when a ticked child is reached. Only the direct
                                // parent is restored, not higher ancestors.
                                if (parent != null)
                                    {if(parent.Cells[COLKEY_ASSIGNED].Value == null || parent.Cells[COLKEY_ASSIGNED].Value.Equals(false))
                                        {parent.Visible = true;
                                        parent.Cells[COLKEY_ASSIGNED].Enabled = iGBool.False;}
                                    }
                            }
                }
                this.chkSelectAll.Enabled = false;
                // The handler is detached so unticking select-all here does not run it and clear
                // every visible tick.
                this.chkSelectAll.CheckedChanged -= chkSelectAll_CheckedChanged;
                this.chkSelectAll.CheckState = CheckState.Unchecked;
                this.chkSelectAll.CheckedChanged += chkSelectAll_CheckedChanged;
                tsbContractAll.Enabled = false;
                tsbExpandAll.Enabled = false;
            }
            else
            {
                    // Every unticked row becomes visible and its assign cell is re-enabled. This
                    // also re-enables cells disabled by DisableClient or by the parent locking
                    // above.
                    foreach (iGRow row in this.iGridMembership.Rows)
                    {  
                        if(row.Cells[COLKEY_ASSIGNED].Value == null 
                            || row.Cells[COLKEY_ASSIGNED].Value.Equals(CheckState.Unchecked) 
                            || row.Cells[COLKEY_ASSIGNED].Value.Equals(false))
                            {   row.Visible = true;
                                row.Cells[COLKEY_ASSIGNED].Enabled = iGBool.True;}
                        // In read-only mode rows are kept read-only, and select-all below stays
                        // disabled.
                        if(m_bReadOnly)
                        {
                            row.CellStyle.ReadOnly = iGBool.True;
                        }
                    }
                this.chkSelectAll.Enabled = !m_bReadOnly;                      
                tsbContractAll.Enabled = true;
                tsbExpandAll.Enabled = true;
            }

        }
        #endregion
        #region Control Action handlers

        /// <summary>
        /// Every selection change, including the ones made by Initialize, LoadRuleIntoForm,
        /// SetHierarchyIndex and SetSelectedHierarchy, goes through RecreateGrid.
        /// </summary>
        private void cboHierarchy_SelectedIndexChanged(object sender, EventArgs e)
        {
            RecreateGrid();
        }

        /// <summary>
        /// Rebuilds the grid for a newly selected hierarchy while carrying ticks across. It
        /// captures current ticks as IDs, rebuilds, reapplies them (or the lists from the last
        /// SetAssignments), then resets the filter and select-all boxes and raises
        /// SelectedHierarchyChanged.
        /// </summary>
        private void RecreateGrid()
        {
            this.Cursor = Cursors.WaitCursor;
            bool saveAllSelected = chkSelectAll.Checked;

            if (cboHierarchy.SelectedItem != null)
            {
                // Nothing is rebuilt when the selected ID equals CurrentHierarchy, so reselecting
                // the same hierarchy keeps the grid as it is.
                if (CurrentHierarchy != ((ClientGroupingHierarchy)(cboHierarchy.SelectedItem)).ID)
                {
                    // Ticked clients, ticked groups, and Indeterminate rows of either kind go into
                    // separate lists, each entry carrying only its ID.
                    ClientGroupingList clients = new ClientGroupingList(this.iGridMembership.Rows.Count);
                    ClientGroupingList indeterminateClients = new ClientGroupingList(this.iGridMembership.Rows.Count);
                    ClientGroupingList customGroups = new ClientGroupingList(this.iGridMembership.Rows.Count);
                    // Captured IDs are matched against the new grid's rows by SetAssignments, so
                    // items missing from the new hierarchy are not ticked there.
                    foreach (iGRow row in this.iGridMembership.Rows)
                    {
                        if (row.Cells[COLKEY_ASSIGNED].Value != null)
                        {                        
                            // if cell is a client
                            Clients clientTag = row.Tag as Clients;
                            if (clientTag != null)
                            {
                                // record client assignment status
                                if (row.Cells[COLKEY_ASSIGNED].Value.Equals(true))
                                {
                                    clients.Add(new ClientGrouping { ClientGroupingID =  clientTag.ClientID });                                
                                }
                                else if (row.Cells[COLKEY_ASSIGNED].Value.Equals(CheckState.Indeterminate))
                                {
                                    indeterminateClients.Add(new ClientGrouping { ClientGroupingID = clientTag.ClientID });
                                }
                            }
                            // if cell is a group
                            ClientGroupingForAdmin groupTag = row.Tag as ClientGroupingForAdmin;
                            if (groupTag != null)
                            {
                                // record group assignment status
                                if (row.Cells[COLKEY_ASSIGNED].Value.Equals(true))
                                {
                                    customGroups.Add(new ClientGrouping { ClientGroupingID =  groupTag.ClientGroupingID});                                                                
                                }
                                else if (row.Cells[COLKEY_ASSIGNED].Value.Equals(CheckState.Indeterminate))
                                {
                                    indeterminateClients.Add(new ClientGrouping { ClientGroupingID = groupTag.ClientGroupingID });
                                }
                            }
                        }
                    }

                    // build selected hierarchy
                    this.BuildHierarchy();

                    // select appropriate rows in hierarchy tree
                    if (customGroups.Count != 0 || clients.Count != 0 || indeterminateClients.Count != 0)
                    {
                        // Reapplying through SetAssignments also stores these lists as the
                        // remembered assignments.
                        SetAssignments(customGroups, clients, indeterminateClients);
                        this.ExpandTopLevelRows();
                    }
                    else 
                    {
                        // With nothing ticked in the old grid, the assignments from the last
                        // SetAssignments call are restored instead, and the grid then ends
                        // collapsed.
                        if (m_oClientChildClientList != null || m_oClientChildGroupList != null || m_oIndeterminateClientList != null)
                        {
                            SetAssignments(m_oClientChildGroupList, m_oClientChildClientList, m_oIndeterminateClientList);
                            ExpandTopLevelRows();
                        }
                        this.iGridMembership.Rows.CollapseAll();
                    }
                    // Expand and collapse are disabled when the selected item's text equals the
                    // "None" name, since the flat list has no tree.
                    if (cboHierarchy.SelectedItem.ToString() == NONE_HIERARCHY_NAME)
                    {
                        tsbExpandAll.Enabled = false;
                        tsbContractAll.Enabled = false;
                    }
                    else
                    {
                        tsbExpandAll.Enabled = true;
                        tsbContractAll.Enabled = true;
                    }
                    // Setting these to false raises their handlers when they were ticked.
                    // Unticking select-all runs SetSelectClients(false), which unticks every
                    // visible row not painted red and raises CheckChangedAll.
                    this.chkHideChk.Checked = false;
                    this.chkSelectAll.Checked = false;
                    // This collapse happens only when select-all was ticked before the rebuild.
                    if (saveAllSelected != chkSelectAll.Checked)
                        CollapseAllRows();
                    if(SelectedHierarchyChanged != null)
                        SelectedHierarchyChanged(this, null);
                }
            }
            this.Cursor = Cursors.Default;

            // CurrentHierarchy is updated even when no rebuild happened, so the next change
            // compares against the current selection.
            if (cboHierarchy.SelectedItem != null)
                CurrentHierarchy = ((ClientGroupingHierarchy)(cboHierarchy.SelectedItem)).ID;
        }

        /// <summary>
        /// Expand and collapse affect every row, including rows hidden by the filter; HideUnchecked
        /// disables both buttons while it is active.
        /// </summary>
        private void tsbExpandAll_Click(object sender, EventArgs e)
        {
            iGridMembership.Rows.ExpandAll();
        }

        private void tsbContractAll_Click(object sender, EventArgs e)
        {
            iGridMembership.Rows.CollapseAll();
        }

        private void iGridMembership_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (this.iGridMembership.CurCell != null && this.iGridMembership.CurCell.ColKey == COLKEY_ASSIGNED && this.iGridMembership.CurCell.Enabled != iGBool.False)
            {
                iGCell SelectedCell = this.iGridMembership.SelectedCells[0];

                bool CheckSelected = SelectedCell.Value == null || !SelectedCell.Value.Equals(true);

                SelectAllChildCells(SelectedCell, false);

                if (!CheckSelected)
                {
                    DeselectParentGroup(SelectedCell);                    
                    if (this.chkSelectAll.CheckState == CheckState.Checked)
                    {
                        this.chkSelectAll.CheckedChanged -= this.chkSelectAll_CheckedChanged;
                        this.chkSelectAll.CheckState = CheckState.Unchecked;
                        this.chkSelectAll.CheckedChanged += this.chkSelectAll_CheckedChanged;
                        this.chkHideChk.Enabled = true;
                    }
                }                
            }
        }

        /// <summary>
        /// Clicks are handled only in checkbox mode with the grid and control editable. The clicked
        /// element is passed on so only a click on the checkbox itself cascades.
        /// </summary>
        private void iGridMembership_CellClick(object sender, iGCellClickEventArgs e)
        {
            if (!iGridMembership.ReadOnly && m_bShowAssignmentColumn && !m_bReadOnly)
            {
                HandleCellSelection(e.RowIndex, e.ColIndex, e.ElemControl);
            }
        }
       
        /// <summary>
        /// The panel select-all box ticks or unticks every visible row not painted red through
        /// SetSelectClients. While ticked, hide-unchecked is disabled so the two filters are never
        /// active together.
        /// </summary>
        private void chkSelectAll_CheckedChanged(object sender, EventArgs e)
        {
            bool check = this.chkSelectAll.Checked;

            SetSelectClients(check);

            foreach (iGRow row in this.iGridMembership.Rows)
            {
                if (row.Visible && row.CellStyle.ForeColor != Color.Red)
                {
                    row.Cells[COLKEY_ASSIGNED].Value = check;                    
                }
            }

            if (m_bShowHideUncheckedChkbx)
            {
                if (check)
                {
                    this.chkHideChk.Enabled = false;
                }
                else
                {
                    this.chkHideChk.Enabled = true;
                }
            }
        }

        /// <summary>
        /// The hide-unchecked box's handler, called whenever its Checked state changes, including
        /// the reset done by RecreateGrid.
        /// </summary>
        private void chkHideChk_CheckedChanged(object sender, EventArgs e)
        {
            HideUnchecked();
        }

        /// <summary>
        /// Unlike SetControlReadOnly, this leaves row styles and m_bReadOnly unchanged and can be
        /// undone.
        /// </summary>
        public void SetGridReadonly(bool readOnly)
        {
            this.iGridMembership.ReadOnly = readOnly;
            this.cboHierarchy.Enabled = !readOnly;
            this.chkSelectAll.Enabled = !readOnly;
            this.chbAllClients.Enabled = !readOnly;
        }

        /// <summary>
        /// Locks existing rows and sets m_bReadOnly so rows added by later rebuilds are locked too.
        /// Nothing in the shown code clears it again.
        /// </summary>
        public void SetControlReadOnly()
        {
            m_bReadOnly = true;
            foreach(iGRow row in iGridMembership.Rows)
            {
                row.CellStyle.ReadOnly = iGBool.True;
                row.CellStyle.Enabled = iGBool.False;
            }
            iGridMembership.ReadOnly = true;
            chbAllClients.Enabled = false;
            chkSelectAll.Enabled = false;
        }

        public void SetGridEnabled(bool enabled)
        {
            this.iGridMembership.Enabled = enabled;
            this.chkHideChk.Enabled = enabled;
            // The combo and select-all follow the enabled state only when the grid is not
            // read-only, so enabling does not undo SetGridReadonly.
            if (!iGridMembership.ReadOnly)
            {
                this.cboHierarchy.Enabled = enabled;
                this.chkSelectAll.Enabled = enabled;
            }
        }

        /// <summary>
        /// Changing the index raises SelectedIndexChanged, which rebuilds the grid through
        /// RecreateGrid.
        /// </summary>
        public void SetHierarchyIndex(int indexID)
        {
            this.cboHierarchy.SelectedIndex = indexID;
        }

        public ClientGroupingHierarchy GetSelectedHierarchy()
        {
            return (ClientGroupingHierarchy)cboHierarchy.SelectedItem;
        }

        /// <summary>
        /// Selects the hierarchy with the given ID, mapping IDs of 0 or below to "None". Example: 0
        /// selects the "None" entry.
        /// </summary>
        public void SetSelectedHierarchy(int hierarchyID)
        {
            if (hierarchyID <= 0)
                hierarchyID = NONE_HIERARCHY_ID;

            ClientGroupingHierarchy noneHierarchy = null;
            // The first match is selected. "None" is remembered as a fallback while the loop runs
            // past it.
            foreach (ClientGroupingHierarchy hierarchy in this.cboHierarchy.Items)
            {
                if (hierarchy.ID == hierarchyID)
                {
                    this.cboHierarchy.SelectedItem = hierarchy;
                    break;
                }

                if (hierarchy.ID == NONE_HIERARCHY_ID)
                    noneHierarchy = hierarchy;
            }

            // The fallback applies only when the combo has no selection at all; a previous
            // selection is otherwise kept when no ID matches.
            if (this.cboHierarchy.SelectedIndex < 0 && noneHierarchy != null)
                this.cboHierarchy.SelectedItem = noneHierarchy;
        }

        /// <summary>
        /// Null when there is no current row or the current row is a group.
        /// </summary>
        public Clients GetCurrentRowClient()
        {
            Clients foundClient = null;
            if (this.iGridMembership.CurRow != null)
            {
                foundClient = this.iGridMembership.CurRow.Tag as Clients;
            }
            return foundClient;
        }

        /// <summary>
        /// Exposes the live row collection, so callers see and can change the grid's own rows.
        /// </summary>
        public iGRowCollection GetIGridRows()
        {
            return this.iGridMembership.Rows;
        }

        /// <summary>
        /// TAB Key management for iGrid
        /// 
        /// Remembers the current cell when the grid receives focus
        /// </summary>
        private void iGridMembership_Enter(object sender, EventArgs e)
        {
            m_bIsIniGridZone = true;
            m_oIGridCurrentCell = this.iGridMembership.CurCell;
        }

        /// <summary>
        /// TAB forward cell by cell or Tab from last cell in the iGrid to the next object on the form
        /// </summary>
        private void iGridMembership_KeyUp(object sender, KeyEventArgs e)
        {
            // A Tab that leaves the current cell unchanged, or lands on the bottom-right cell, is
            // counted. The first such Tab only arms m_bLastCellSelected, and the next one moves
            // focus out of the grid.
            if (e.KeyCode == Keys.Tab && m_bIsIniGridZone)
            {
                if (m_oIGridCurrentCell != null && this.iGridMembership.CurCell != null)
                {
                    if (m_oIGridCurrentCell.ColIndex == this.iGridMembership.CurCell.ColIndex &&
                        m_oIGridCurrentCell.RowIndex == this.iGridMembership.CurCell.RowIndex ||
                        (this.iGridMembership.CurCell.RowIndex == this.iGridMembership.Rows.Count - 1 &&
                        this.iGridMembership.CurCell.ColIndex == this.iGridMembership.Cols.Count - 1))
                    {
                        //this repeat shenanigans is just to make it so we tab twice in the bottom right corner to 
                        //sucessfully leave the grid
                        //the next tap will leave the grid
                        if (!m_bLastCellSelected)
                        {
                            m_bLastCellSelected = true;
                        }
                        else
                        {
                            // Focus goes to the first visible option checkbox in panel order; if
                            // none is visible, focus is not moved but the grid is marked as left.
                            if (chbAllClients.Visible)
                            {
                                chbAllClients.Focus();
                            }
                            else if (chkSelectAll.Visible)
                            {
                                chkSelectAll.Focus();
                            }
                            else if (chkHideChk.Visible)
                            {
                                chkHideChk.Focus();
                            }
                            m_bIsIniGridZone = false;
                        }
                    }
                }

                m_oIGridCurrentCell = this.iGridMembership.CurCell;
            }
        }

        /// <summary>
        /// In row-selection mode (assign column hidden) the first selected cell is forwarded as if
        /// clicked, with no element under the mouse.
        /// </summary>
        private void iGridMembership_SelectionChanged(object sender, EventArgs e)
        {
            if (!iGridMembership.ReadOnly && !m_bShowAssignmentColumn && this.iGridMembership.SelectedCells.Count > 0)
            {
                HandleCellSelection(this.iGridMembership.SelectedCells[0].RowIndex, this.iGridMembership.SelectedCells[0].ColIndex, iGElemControl.None);
            }
        }

        /// <summary>
        /// General purpose handler for Iigrid cell selection
        /// </summary>
        public void HandleCellSelection(int rowIndex, int colIndex, iGElemControl overControl)
        {
            // In checkbox mode only enabled assign cells react. An Indeterminate value is first
            // cleared to null, which counts as unticked, so the click ticks the cell.
            iGCell curCell = this.iGridMembership.Cells[rowIndex, colIndex];
            if (m_bShowAssignmentColumn)
            {
                if (curCell.ColKey == COLKEY_ASSIGNED && curCell.Enabled != iGBool.False)
                {
                    if (curCell.Value != null && curCell.Value.Equals(CheckState.Indeterminate))
                    {
                        curCell.Value = null;
                    }
                    bool CheckSelected = (curCell.Value == null || curCell.Value.Equals(false));
                    // The row-selection ID is set to Guid.Empty on every checkbox-mode click.
                    CellSelectionModeSelectedID = Guid.Empty;
                    // Only a click on the checkbox element raises events and cascades. A click
                    // elsewhere in the assign cell writes the new value directly, with no cascade
                    // and no events.
                    if (overControl == iGElemControl.CheckBox)
                    {
                        // Client rows raise CheckChanged with the value the cell is turning to,
                        // computed above as the opposite of its old state.
                        if (this.CheckChanged != null && (this.iGridMembership.Rows[rowIndex].Tag is Clients))
                        {
                            Guid clientID = ((Clients)this.iGridMembership.Rows[rowIndex].Tag).ClientID;
                            this.CheckChanged(this, clientID, CheckSelected);
                        }
                        SelectAllChildCells(curCell, false);

                        // Unticking a row also unticks its ancestors. Select-all is unticked with
                        // its handler detached, so the other ticks stay, and hide-unchecked is
                        // enabled again.
                        if (!CheckSelected)
                        {
                            DeselectParentGroup(curCell);
                            if (this.chkSelectAll.CheckState == CheckState.Checked)
                            {
                                this.chkSelectAll.CheckedChanged -= this.chkSelectAll_CheckedChanged;
                                this.chkSelectAll.CheckState = CheckState.Unchecked;
                                this.chkSelectAll.CheckedChanged += this.chkSelectAll_CheckedChanged;

                                if (this.chkSelectAll.CheckState == CheckState.Unchecked)
                                {
                                    this.chkHideChk.Enabled = true;
                                }
                            }
                        }
                    }
                    else
                    {
                        curCell.Value = CheckSelected;
                    }
                }
            }
            else
            {
                // In row-selection mode the selected row's ID and Tag type are recorded. A
                // non-client Tag is cast to ClientGroupingForAdmin, and an unselected cell sets
                // the ID to null.
                if (curCell.Selected)
                {
                    iGRow row = curCell.Row;
                    CellSelectionModeSelectedType = row.Tag.GetType();
                    if (row.Tag is Clients)
                        CellSelectionModeSelectedID = ((Clients)row.Tag).ClientID;
                    else
                        CellSelectionModeSelectedID = ((ClientGroupingForAdmin)row.Tag).ClientGroupingID;
                }
                else
                    CellSelectionModeSelectedID = null;
            }
        }
        
        /// <summary>
        /// Keeps the edit-client button usable only while the current row holds a client.
        /// </summary>
        private void IGridMembership_CurRowChanged(object sender, EventArgs e)
        {
            if(GetCurrentRowClient() != null)
            {
                toolStripButtonEditClient.Enabled = true;
            }
            else
            {
                toolStripButtonEditClient.Enabled = false;
            }
        }
        #endregion

        /// <summary>
        /// Toolbar select-all and select-none buttons go straight to SetSelectClients, without
        /// changing the panel select-all box.
        /// </summary>
        private void tsbSelectAll_Click(object sender, EventArgs e)
        {
            SetSelectClients(true);
        }

        private void tsbSelectNone_Click(object sender, EventArgs e)
        {
            SetSelectClients(false);
        }

        /// <summary>
        /// Sets the tick on every visible row not painted red, leaves hidden and red rows
        /// unchanged, and raises one CheckChangedAll instead of a CheckChanged per client.
        /// </summary>
        public void SetSelectClients(bool selectAll)
        {
            foreach (iGRow row in this.iGridMembership.Rows)
            {
                if (row.Visible && row.CellStyle.ForeColor != Color.Red)
                {
                    row.Cells[COLKEY_ASSIGNED].Value = selectAll;
                }
            }

            // Hide-unchecked is disabled after selecting all and enabled after selecting none.
            if (m_bShowHideUncheckedChkbx)
            {
                if (selectAll)
                {
                    this.chkHideChk.Enabled = false;
                }
                else
                {
                    this.chkHideChk.Enabled = true;
                }
            }
            if(this.CheckChangedAll != null)
            {
                this.CheckChangedAll(this, selectAll);
            }
        }

        /// <summary>
        /// Disables every cell of the first row holding the client and unticks it, without raising
        /// CheckChanged. The disabled assign cell is then skipped by SetAssignments writes,
        /// GetAssociatedGroupsAndClients and HandleCellSelection.
        /// </summary>
        public void DisableClient(Guid clientID)
        {
            foreach (iGRow row in iGridMembership.Rows)
            {
                if (row.Tag is Clients && ((Clients)row.Tag).ClientID == clientID)
                {
                    for (int i = 0; i < row.Cells.Count; i++)
                    {
                        row.Cells[i].Enabled = iGBool.False;
                    }
                    row.Cells[COLKEY_ASSIGNED].Value = false;
                    break;
                }
            }
        }

        /// <summary>
        /// Re-enables the first matching client row's cells but does not restore the tick that
        /// DisableClient cleared.
        /// </summary>
        public void EnableClient(Guid clientID)
        {
            foreach (iGRow row in iGridMembership.Rows)
            {
                if (row.Tag is Clients && ((Clients)row.Tag).ClientID == clientID)
                {
                    for (int i = 0; i < row.Cells.Count; i++)
                    {
                        row.Cells[i].Enabled = iGBool.True;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Replaces the group box caption that Initialize set from the plural client name.
        /// </summary>
        public void SetClientLabel(string labelText)
        {
            gbxMembers.Text = labelText;
        }

    }
}
