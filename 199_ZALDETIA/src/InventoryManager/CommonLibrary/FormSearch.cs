/*
 * Runs an inventory item search dialog. The constructor's call-menu type and optional vendor,
 * location or container arguments preset filters, lock some controls and relabel the Accept
 * button. The Search button validates the filter controls, builds one SQL SELECT string from them
 * and passes it to the data-access object. It keeps the first returned table, and the virtual
 * results list asks for each visible row through its QueryItem callback, which builds a
 * ListViewItem from the current sorted row array. Accept either fills SelectedItemMasterIDs or
 * hands back one ListViewItem, depending on BehavioralState. Filter values are saved as scan
 * preferences after each search and restored on Load.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using DorroTo;
using DorroTo.VirtualListView;
using ZALDETIA.SchedulerNET;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.InventoryManager.CommonLibrary.Properties;
using ZALDETIA.SchedulerNET.Containers;

namespace ZALDETIA.InventoryManager.CommonLibrary
{
    /// <summary>
    /// One form instance holds the filter state, the last query result and the values handed back
    /// to the caller. Callers read SelectedItemMasterIDs, SelectedVendor, SelectedLocation,
    /// LocationID or ReturnListViewItem after the dialog returns OK.
    /// </summary>
    public class FormSearch : Form
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox gbxResults;
        private DorroTo.VirtualListView.VirtualListView lvResults;
        private System.Windows.Forms.ColumnHeader colProductCode;
        private System.Windows.Forms.ColumnHeader colCategory;
        private System.Windows.Forms.ColumnHeader colType;
        private System.Windows.Forms.ColumnHeader colPerpetual;
        private System.Windows.Forms.ColumnHeader colResell;
        private System.Windows.Forms.ColumnHeader colCostMethod;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem mnuCreatePO;
        private System.Windows.Forms.ColumnHeader colDescription;
        private System.Windows.Forms.ColumnHeader colGroup;
        private System.Windows.Forms.MenuItem menuItemPrintLabel;
        private System.Windows.Forms.MenuItem mnuOpen;
        private System.Windows.Forms.MenuItem mnuOpenSpacer;
        private System.Windows.Forms.ColumnHeader colOnHandQty;
        private System.Windows.Forms.ColumnHeader colAvailableQty;
        private System.Windows.Forms.ColumnHeader colCommittedQty;
        private System.Windows.Forms.ColumnHeader colWIPQty;
        private System.Windows.Forms.ColumnHeader colOrderedQty;
        private System.Windows.Forms.ColumnHeader colScrapQty;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.TextBox txtProductCode;
        private System.Windows.Forms.TextBox txtRangeEnd;
        private System.Windows.Forms.TextBox txtRangeStart;
        private System.Windows.Forms.Label lblAnd;
        private System.Windows.Forms.ComboBox cbxVendor;
        private System.Windows.Forms.ComboBox cbxLocation;
        private System.Windows.Forms.Label lblVendor;
        private System.Windows.Forms.Label lblLocation;
        private System.Windows.Forms.CheckBox cbxUseRange;
        private System.Windows.Forms.Label lblProductCode;
        private System.Windows.Forms.ComboBox cbxCategory;
        private System.Windows.Forms.ComboBox cbxGroup;
        private System.Windows.Forms.Label lblGroup;
        private System.Windows.Forms.Label lblCategory;
        private System.Windows.Forms.TextBox txtOwner;
        private System.Windows.Forms.Label lblOwner;
        private AutoCompleteComboBox cbxPlanner;
        private System.Windows.Forms.ComboBox cbxType;
        private System.Windows.Forms.Label lblPlanner;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.GroupBox gbxResell;
        private System.Windows.Forms.RadioButton radResellFalse;
        private System.Windows.Forms.RadioButton radResellTrue;
        private System.Windows.Forms.RadioButton radResellNA;
        private System.Windows.Forms.GroupBox gbxPerpetual;
        private System.Windows.Forms.RadioButton radPerpetualFalse;
        private System.Windows.Forms.RadioButton radPerpetualTrue;
        private System.Windows.Forms.RadioButton radPerpetualNA;
        private System.Windows.Forms.Label lblQtyBetween;
        private System.Windows.Forms.ComboBox cbxCostMethod;
        private System.Windows.Forms.Label lblCostMethod;
        private System.Windows.Forms.TextBox txtQtyStart;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.TextBox txtQtyEnd;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Label lblAnd2;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.GroupBox gbxProductionType;
        private System.Windows.Forms.CheckBox cbxProdTypeNone;
        private System.Windows.Forms.CheckBox cbxProdTypeMTO;
        private System.Windows.Forms.CheckBox cbxProdTypeMTS;
        private System.Windows.Forms.CheckBox cbxProdTypePTO;
        private System.Windows.Forms.CheckBox cbxProdTypePTS;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ColumnHeader colLocation;
        private System.Windows.Forms.ColumnHeader colVendor;
        private System.Windows.Forms.ColumnHeader colOwner;
        private System.Windows.Forms.ColumnHeader colPlanner;
        private System.Windows.Forms.GroupBox gbxAutoGenerated;
        private System.Windows.Forms.RadioButton radAutoGenFalse;
        private System.Windows.Forms.RadioButton radAutoGenTrue;
        private System.Windows.Forms.RadioButton radAutoGenNA;
        private System.Windows.Forms.ColumnHeader colAutoGenerated;
        private System.Windows.Forms.ToolStrip tsSearch;
        private System.Windows.Forms.ToolStripButton tsbtnSearch;
        private System.Windows.Forms.ToolStripButton tsbtnClear;
        private System.Windows.Forms.ToolStripButton tsbtnPrintPaperwork;
        private System.Windows.Forms.CheckBox chkBoneyard;
        private System.Windows.Forms.GroupBox gbxObsolete;
        private System.Windows.Forms.RadioButton rbtnObsoleteFalse;
        private System.Windows.Forms.RadioButton rbtnObsoleteTrue;
        private System.Windows.Forms.RadioButton rbtnObsoleteNA;
        private System.Windows.Forms.Panel pnlRadioOptions;
        private System.Windows.Forms.Panel pnlPerpetual;
        private System.Windows.Forms.Panel pnlResell;
        private System.Windows.Forms.Panel pnlIncludeZeroQtyAtSublocation;
        private System.Windows.Forms.Panel pnlObsolete;
        private System.Windows.Forms.Panel pnlAutoGenerated;
        private HelpProvider hpHelpProvider;
        private System.Windows.Forms.ColumnHeader colObsolete;
        private System.Windows.Forms.ColumnHeader colProductionType;
        /// <summary>
        /// Help file and topic that FormSearchConstructor attaches to this form's HelpProvider so
        /// the title-bar help button opens that topic.
        /// </summary>
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";
        private TextBox txtVendorPartNum;
        private Label lblVendorPartNumber;
        /// <summary>
        /// Index of the last result column clicked. listView1_ColumnClick compares the next click
        /// against it to decide whether to flip the sort direction or start a new ascending sort.
        /// </summary>
        private int m_iColumn;
        private SortOrder m_eSortOrder;
        /// <summary>
        /// DataTable column names indexed by result-list column number. listView1_ColumnClick uses
        /// e.Column as an index here to build the DataTable.Select sort expression, so entries
        /// follow the order of the columns added in InitializeComponent.
        /// </summary>
        private string[] m_oTypes;
        private Label lblAsteriskNote;
        private ComboBox cbxSubLocation;
        private Label label2;
        private ColumnHeader colVendorPart;
        private ColumnHeader colClass;
        private AutoCompleteComboBox cbxClass;
        private Label lblClass;
        /// <summary>
        /// Branches backing cbxLocation in branch mode. Combo index 0 is the "--Not selected--"
        /// text, so combo index i+1 holds m_alBranches[i]; every lookup in this class subtracts
        /// one.
        /// </summary>
        private BranchList m_alBranches;
        /// <summary>
        /// Sub-locations of the chosen branch, refilled by InitSubLocationComboBox, with the same
        /// one-slot offset against cbxSubLocation.
        /// </summary>
        private List<SubLocation> m_alSubLocations;
        private List<POVendor> m_lAvailableVendors;
        /// <summary>
        /// Groups loaded for cbxGroup. The combo shows only names, so BuildSQLStatement takes
        /// m_alGroups[SelectedIndex - 1] to get the GroupID.
        /// </summary>
        private List<InventoryItemGroup> m_alGroups;
        private GroupBox gbxIncludeZeroQtyAtSublocation;
        private RadioButton rbtnIncludeZeroQtyAtSublocationFalse;
        private RadioButton rbtnIncludeZeroQtyAtSublocationTrue;
        private CallMenuTypes m_eCallMenuType;
        /// <summary>
        /// Vendor name handed back to the caller. It is seeded by the constructor, updated by
        /// cbxVendor_SelectedIndexChanged and overwritten by OpenSelectedItems.
        /// </summary>
        private string m_sSelectedVendorName;
        private string m_sSelectedLocation;
        /// <summary>
        /// Vendor and location captured when Search last ran, not the current combo values.
        /// CreatePurchaseOrder passes them on and CheckSelectedItems tests them, so changing a
        /// combo after searching does not alter what these report.
        /// </summary>
        private string m_sSearchedVendorName;
        private string m_sSearchedLocation;
        /// <summary>
        /// Container mode: cbxLocation lists containers instead of branches, the query joins
        /// ContainersToItems, and the sub-location combo stays disabled. It must be set before
        /// FormSearchConstructor runs.
        /// </summary>
        private bool m_bContainer;
        private string m_sSelectedContainer;
        private List<Container> m_lContainers;
        /// <summary>
        /// Container whose parent branch limits the location list in ContainerSelection mode. It is
        /// read during InitComboBoxes, so it is assigned before the shared constructor runs.
        /// </summary>
        private int m_iContainerID;
        private int m_iLocationID;
        private SchedulerConfiguration m_oConfig;
        private BaseDataAccess m_oDataAccess;
        private ScanPreferenceSearchFormType m_scanPreferenceSearchType;
        /// <summary>
        /// First table of the last search. It stays null until Search runs, which makes column
        /// clicks a no-op, and it is disposed with the form.
        /// </summary>
        private DataTable m_dsSearchResults;
        /// <summary>
        /// Rows in display order; the virtual list's row index is an index into this array. It is
        /// null when the last search found nothing, and a column click replaces it with a re-sorted
        /// copy.
        /// </summary>
        private DataRow[] m_aDataRows;
        private FormSearchBehavioralStates m_eBehavioralState;
        private List<InventoryItemType> m_lItemTypes;


        /// <summary>
        /// Raised only by CreatePurchaseOrder, and only when a handler is attached.
        /// </summary>
        public event DisplayPurchaseOrderHandler DisplayPurchaseOrder;

        /// <summary>
        /// Plain search with nothing preselected. Passing empty strings for vendor and location
        /// means SetControlState and LoadPreference treat neither as preset.
        /// </summary>
        public FormSearch(BaseDataAccess dataAccess, CallMenuTypes cmt)
        {
            FormSearchConstructor(dataAccess, cmt, string.Empty, string.Empty, null); 
        }

        public FormSearch(BaseDataAccess dataAccess, CallMenuTypes cmt, string selectedVendor, string selectedLocation, List<POVendor> availableVendors)
        {
            FormSearchConstructor(dataAccess, cmt, selectedVendor, selectedLocation, availableVendors); 
        }
        /// <summary>
        /// The container ID is stored before the shared constructor because InitComboBoxes reads it
        /// to choose which branches to list.
        /// </summary>
        public FormSearch(BaseDataAccess dataAccess, CallMenuTypes cmt, string selectedVendor, string selectedLocation, int containerID)
        {
            m_iContainerID = containerID;
            FormSearchConstructor(dataAccess, cmt, selectedVendor, selectedLocation, null);
        }
        /// <summary>
        /// The container flag is set first because InitComboBoxes and the location handling in
        /// FormSearchConstructor branch on it. The container code travels in the location argument.
        /// </summary>
        public FormSearch(BaseDataAccess dataAccess, CallMenuTypes cmt, string selectedVendor, string selectedContainer, bool container)
        {
            m_bContainer = container;
            FormSearchConstructor(dataAccess, cmt, selectedVendor, selectedContainer, null);
        }
        
        /// <summary>
        /// Shared body of every constructor. InitializeComponent must run first because every later
        /// step touches controls. Field setup comes before InitComboBoxes, which reads the call
        /// type, available vendors and selected vendor. The call-type switch runs last so
        /// SetControlState can find entries in the combos that are already filled.
        /// </summary>
        private void FormSearchConstructor(BaseDataAccess dataAccess, CallMenuTypes cmt, string selectedVendor, string selectedLocation, List<POVendor> availableVendors)
        {
            InitializeComponent();

            // Set CalnoVio help
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oDataAccess = dataAccess;
            m_oConfig = m_oDataAccess.SchedulerConfiguration;
            m_eCallMenuType = cmt;
            // Created once here and refilled by OpenSelectedItems on each accept, so callers never
            // see null.
            SelectedItemMasterIDs = new List<int>();

            m_sSelectedVendorName = selectedVendor;
            m_lAvailableVendors = availableVendors;
            SelectedLocationNames = new List<string>();
            // Loaded before InitComboBoxes because cbxType is filled from this list, and
            // GetItemTypeNameByID uses it later to turn ItemType IDs into names for each result
            // row.
            m_lItemTypes = m_oDataAccess.GetItemTypesToList();

            this.pnlAutoGenerated.Visible = m_oConfig.ShowAutoGeneratedItemMasterField;

            if (!m_oConfig.ShowAutoGeneratedItemMasterField)
                lvResults.Columns.Remove(this.colAutoGenerated);

            this.pnlObsolete.Visible = m_oConfig.EnableReplacementParts;

            if (!m_oConfig.EnableReplacementParts)
                lvResults.Columns.Remove(this.colObsolete);

            // Filling cbxLocation sets its SelectedIndex to 0, which fires
            // cbxLocation_SelectedIndexChanged during construction; that handler clears results
            // and builds the sub-location combo, so m_eCallMenuType must already be set.
            InitComboBoxes();
            InitRadioBoxes();

            // Range and quantity boxes start disabled. cbxUseRange_CheckedChanged enables the
            // range boxes, and cbxLocation_SelectedIndexChanged enables the quantity boxes once a
            // location is picked.
            txtRangeStart.Enabled = false;
            txtRangeEnd.Enabled = false;
            cbxUseRange.Checked = false;
            txtQtyStart.Enabled = false;
            txtQtyEnd.Enabled = false;

            // With Boneyard off, the checkbox is hidden and unchecked, and the production-type box
            // shrinks by the checkbox height so no gap is left.
            if (!m_oDataAccess.SchedulerConfiguration.Boneyard)
            {
                this.gbxProductionType.Height -= this.chkBoneyard.Height;
                this.chkBoneyard.Checked = false;
                this.chkBoneyard.Visible = false;
            }

            //Listview stuff
            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;

            // Order matters: entry n names the DataTable column that sorts result column n. For
            // example, clicking column 11 sorts by LOnHandQuantity.
            m_oTypes = new string[23];
            m_oTypes[0] = "Code";
            m_oTypes[1] = "VendorPartNumber";
            m_oTypes[2] = "Location";
            m_oTypes[3] = "Category";
            m_oTypes[4] = "ItemType";
            m_oTypes[5] = "GroupName";
            m_oTypes[6] = "Perpetual";
            m_oTypes[7] = "Resell";
            m_oTypes[8] = "CostMethod";
            m_oTypes[9] = "Description";
            m_oTypes[10] = "ProductionType";
            m_oTypes[11] = "LOnHandQuantity";
            m_oTypes[12] = "LAvailableQuantity";
            m_oTypes[13] = "LCommitedQuantity";
            m_oTypes[14] = "LWIPQuantity";
            m_oTypes[15] = "LOrderedQuantity";
            m_oTypes[16] = "LScrapQuantity";
            m_oTypes[17] = "Vendor";
            m_oTypes[18] = "Owner";
            m_oTypes[19] = "Planner";
            m_oTypes[20] = "Class";
            m_oTypes[21] = "AutoGenerated";
            m_oTypes[22] = "Obsolete";

            lvResults.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);
            // In container mode the location argument is a container code, so it goes to
            // m_sSelectedContainer and the label becomes "Container:".
            if (!m_bContainer)
            {
                m_sSelectedLocation = selectedLocation;
            }
            else
            {
                m_sSelectedContainer = selectedLocation;
                lblLocation.Text = "Container:";
            }
            // Each call type relabels Accept and drops the context menu. The purchased-parts,
            // item-transfer and container-selection types also lock the preset vendor and/or
            // location through SetControlState; other types keep the defaults.
            switch(m_eCallMenuType)
            {
                case CallMenuTypes.PurchaseOrder:
                    btnAccept.Text = "Next";
                    lvResults.ContextMenu = null;
                    this.Text = "Search item(s) to create a Purchase Order";
                    break;
                case CallMenuTypes.PurchasedPartsGroup:
                    btnAccept.Text = "Add item(s)";
                    lvResults.ContextMenu = null;
                    this.Text = "Get item(s) to add purchase part list";
                    // Both vendor and location are preset for purchased parts; SetControlState
                    // leaves the vendor editable in this mode but locks the location.
                    SetControlState(true, true);
                    break;
                case CallMenuTypes.ItemTransfer:
                    btnAccept.Text = "Add item(s)";
                    lvResults.ContextMenu = null;
                    this.Text = "Get items(s) to add item transfer list";
                    // Only the location is locked for transfers; the vendor stays as chosen by the
                    // user.
                    SetControlState(false, true);
                    break;

                case CallMenuTypes.ContainerSelection:
                    btnAccept.Text = "Add item(s)";
                    lvResults.ContextMenu = null;
                    this.Text = "Get items(s) to add to Container";
                    SetControlState(false, true);
                    break;                

                default:
                    break;
            }
        }

        /// <summary>
        /// Chooses which saved preference set, the inventory one or the purchase-order one,
        /// LoadPreference reads and SavePreferences writes. Set it before the form loads, because
        /// Load reads preferences.
        /// </summary>
        public ScanPreferenceSearchFormType ScanPreferenceSearchType
        {
            get { return m_scanPreferenceSearchType; }
            set { m_scanPreferenceSearchType = value; }
        }

        public List<int> SelectedItemMasterIDs 
        { get; private set; }

        public string SelectedVendor
        {
            get { return m_sSelectedVendorName; }
            set { m_sSelectedVendorName = value; }
        }

        public string SelectedLocation
        {
            get { return m_sSelectedLocation; }
            set { m_sSelectedLocation = value; }
        }

        public int LocationID
        {
            get { return m_iLocationID; }
            set { m_iLocationID = value; }
        }

        /// <summary>
        /// Text of the location combo, which is "--Not selected--" when no location is chosen.
        /// </summary>
        public string LocationName
        {
            get { return cbxLocation.Text; }
        }

        /// <summary>
        /// Filled by OpenSelectedItems, in container mode only, with the Location cell of each
        /// selected row. That cell may carry the leading "*" added for default locations.
        /// </summary>
        public List<string> SelectedLocationNames
        { get; private set; }
        
        public bool AllowMultiSelect
        {
            set { lvResults.MultiSelect = value; }
        }

        /// <summary>
        /// Setting ReturnSingleListViewItem removes the Paperwork button from the toolbar. Setting
        /// Standard afterwards does not put it back.
        /// </summary>
        public FormSearchBehavioralStates BehavioralState
        {
            get { return m_eBehavioralState; }
            set 
            {
                m_eBehavioralState = value;

                if (m_eBehavioralState == FormSearchBehavioralStates.ReturnSingleListViewItem)
                    tsSearch.Items.Remove(this.tsbtnPrintPaperwork);
            }
        }

        /// <summary>
        /// Filled by ReturnSingleSelectedListViewItem when Accept succeeds in
        /// ReturnSingleListViewItem state. It is a fresh item whose Tag is an InventoryItem.
        /// </summary>
        public ListViewItem ReturnListViewItem
        {
            get;
            set;
        }

        #region init

        /// <summary>
        /// Fills every filter combo. Most combos get a "--Not selected--" entry at index 0, so
        /// later code treats SelectedIndex &gt; 0 as "a filter is chosen" and subtracts one to
        /// reach the backing list.
        /// </summary>
        private void InitComboBoxes()
        {
            if (!m_bContainer)
            {
                cbxLocation.DisplayMember = "BranchName";
                cbxLocation.ValueMember = "BranchID";
                if (m_eCallMenuType == CallMenuTypes.ContainerSelection)
                {
                    // In ContainerSelection mode only locations under the container's parent
                    // branch are offered.
                    m_alBranches = m_oDataAccess.GetAllLocation(m_oDataAccess.GetParentBranchID(m_iContainerID, false));
                }
                else
                {
                    m_alBranches = m_oDataAccess.GetAllLocation(false, LocationType.Generic);
                }
                
                // Selecting the placeholder here fires cbxLocation_SelectedIndexChanged, which
                // disables the quantity boxes and fills the sub-location combo with just its
                // placeholder.
                cbxLocation.Items.Add("--Not selected--");
                cbxLocation.SelectedIndex = 0;
                for (int i = 0; i < m_alBranches.Count; i++)
                {
                    cbxLocation.Items.Add(m_alBranches[i]);
                }
            }
            else
            {
                cbxLocation.DisplayMember = "ContainerCode";
                cbxLocation.ValueMember = "ContainerID";
                // Containers are loaded by a parent-branch ID of 0, and each one is shown by its
                // ContainerCode.
                m_lContainers = m_oDataAccess.GetAllContainersForParentBranch(0);
                cbxLocation.Items.Add("--Not selected--");
                cbxLocation.SelectedIndex = 0;
                for (int i=0; i < m_lContainers.Count; i++)
                {
                    cbxLocation.Items.Add(m_lContainers[i]);
                }
            }

            List<VendorLimitedInfo> lAllVendors = m_oDataAccess.GetAllVendorsLimitedInfo();
            // In purchased-parts mode no placeholder is added, so every vendor entry is a real
            // vendor and BuildSQLStatement treats any selected entry as a vendor filter.
            if (m_eCallMenuType != CallMenuTypes.PurchasedPartsGroup)
            {
                cbxVendor.Items.Add("--Not selected--");
                cbxVendor.SelectedIndex = 0;
            }

            for (int k = 0; k < lAllVendors.Count; k++)
            {
                // A null available-vendor list admits every vendor; otherwise only vendors whose
                // ID appears in it are listed. When several listed vendors share the preset name,
                // the last one listed ends up selected.
                if (m_lAvailableVendors == null || m_lAvailableVendors.Exists(x => x.VendorID == lAllVendors[k].ID))
                {
                    cbxVendor.Items.Add(lAllVendors[k]);
                    if (lAllVendors[k].Name == m_sSelectedVendorName)
                        cbxVendor.SelectedIndex = cbxVendor.Items.Count -1;
                }
            }

            m_alGroups = m_oDataAccess.GetAllInventoryItemGroupsInfo();

            cbxGroup.Items.Add("--Not selected--");
            cbxGroup.SelectedIndex = 0;
            foreach(InventoryItemGroup group in m_alGroups)
            {
                cbxGroup.Items.Add(group.Name);
            }

            List<string> lCategories = m_oDataAccess.GetCategories();
            cbxCategory.Items.Add("--Not selected--");
            cbxCategory.SelectedIndex = 0;
            foreach(string category in lCategories)
            {
                cbxCategory.Items.Add(category);
            }

            // Item types are added as objects shown by Name, so BuildSQLStatement can read the ID
            // straight from SelectedItem.
            cbxType.Items.Clear();
            cbxType.Items.Add("--Not selected--");
            cbxType.SelectedIndex = 0;
            foreach(InventoryItemType itemType in m_lItemTypes)
            {
                cbxType.Items.Add(itemType);
            }
            cbxType.DisplayMember = "Name";
            cbxType.ValueMember = "ID";


            cbxCostMethod.Items.Add("--Not selected--");
            cbxCostMethod.SelectedIndex = 0;
            // Cost methods are listed in enum declaration order. BuildSQLStatement writes
            // SelectedIndex - 1 as the stored CostMethod value, so the third entry (index 2)
            // becomes "CostMethod = 1".
            foreach(string cm in Enum.GetNames(typeof(CostMethods)))
            {
                cbxCostMethod.Items.Add(cm);
            }

            // An empty first entry stands for "no class filter"; BuildSQLStatement adds the Class
            // condition only when the trimmed text is non-empty.
            List<string> planners = m_oDataAccess.GetInventoryClassificationNames();
            cbxClass.Items.Add(string.Empty);
            cbxClass.Items.AddRange(planners.ToArray());

            InitializePlanner();
        }

        /// <summary>
        /// Rebuilt whenever the location changes. Sub-locations exist only for branches, so in
        /// container mode, or with no location chosen, the combo keeps only its placeholder and is
        /// disabled.
        /// </summary>
        private void InitSubLocationComboBox()
        {
            cbxSubLocation.Items.Clear();

            cbxSubLocation.Items.Add("--Not selected--");
            cbxSubLocation.SelectedIndex = 0;

            if (!m_bContainer && cbxLocation.SelectedIndex > 0)
            {
                cbxSubLocation.Enabled = true;
                cbxSubLocation.DisplayMember = "Name";
                cbxSubLocation.ValueMember = "ID";
                // As a side effect, LocationID becomes the chosen branch's ID; the combo index is
                // shifted down by one for the placeholder.
                m_iLocationID = m_alBranches[cbxLocation.SelectedIndex - 1].ID;
                m_alSubLocations = m_oDataAccess.GetSubLocationsSorted(m_iLocationID);
                for (int i = 0; i < m_alSubLocations.Count; i++)
                {
                    cbxSubLocation.Items.Add(m_alSubLocations[i]);
                }
            }
            else
            {
                cbxSubLocation.Enabled = false;
            }
        }

        /// <summary>
        /// Tri-state filters start at N/A, meaning no condition. Obsolete starts at False when
        /// replacement parts are enabled, so obsolete items are hidden until the user asks for
        /// them.
        /// </summary>
        private void InitRadioBoxes()
        {
            radPerpetualNA.Checked = true;
            radResellNA.Checked = true;            
            cbxProdTypePTS.Checked = false;
            cbxProdTypePTO.Checked = false;
            cbxProdTypeMTS.Checked = false;
            cbxProdTypeMTO.Checked = false;
            cbxProdTypeNone.Checked = false;
            this.radAutoGenNA.Checked = true;

            if (m_oConfig.EnableReplacementParts)
                this.rbtnObsoleteFalse.Checked = true;
            else
                this.rbtnObsoleteNA.Checked = true;
        }

        /// <summary>
        /// Set control state for Vendor and Location
        /// </summary>
        /// <param name="vendorExist"></param>
        /// <param name="locationExist"></param>
        private void SetControlState(bool vendorExist, bool locationExist)
        {
            // Selects and locks the preset vendor and/or location. The vendor search runs only
            // when nothing is selected yet, which happens in purchased-parts mode where the vendor
            // combo has no text placeholder, so each item casts to a vendor record.
            if (vendorExist && SelectedVendor != string.Empty)
            {
                if (cbxVendor.SelectedIndex < 0)
                {
                    for (int i = 0; i < cbxVendor.Items.Count; i++)
                    {
                        VendorLimitedInfo vendorInfo = (VendorLimitedInfo)cbxVendor.Items[i];
                        if (vendorInfo != null)
                        {
                            if (vendorInfo.Name == m_sSelectedVendorName)
                            {
                                cbxVendor.SelectedIndex = i;
                                break;
                            }
                        }
                    }
                }

                // Purchased-parts mode keeps the vendor editable so the preset can be changed; the
                // other modes lock it.
                if (m_eCallMenuType == CallMenuTypes.PurchasedPartsGroup)
                {
                    cbxVendor.Enabled = true;
                }
                else
                {
                    cbxVendor.Enabled = false;
                }
            }

            if (locationExist && SelectedLocation != string.Empty)
            {
                // The loop runs over the Items.Count - 1 real entries after the placeholder.
                // Backing-list index i maps to combo index i + 1, so a match on m_alBranches[2]
                // selects combo entry 3.
                for (int i = 0; i < cbxLocation.Items.Count - 1; i++)
                {
                    if (!m_bContainer)
                    {
                        if (m_alBranches[i].BranchName == m_sSelectedLocation)
                        {
                            cbxLocation.SelectedIndex = i + 1;
                            break;
                        }
                    }
                    else
                    {
                        if (m_lContainers[i].ContainerCode == m_sSelectedContainer)
                        {
                            cbxLocation.SelectedIndex = i + 1;
                            break;
                        }
                    }
                }
                // The location is locked even when no matching name was found, leaving the
                // placeholder selected and disabled.
                cbxLocation.Enabled = false;
            
            }
        }
        #endregion init

        #region result

        /// <summary>
        /// Update Qty Fields and validate
        /// </summary>
        /// <returns></returns>
        private bool EditFields()
        {
            // Validates the inputs before a search. Every failing check shows its own message, so
            // two bad fields give two messages. Empty quantity boxes pass; "12a" fails because
            // Int32.TryParse rejects it.
            bool result = true;
            int n;
            if (txtQtyStart.Text.Length > 0 && !Int32.TryParse(txtQtyStart.Text, out n))
            {
                result = false;
                ZALDETIABox.Show("Start QTY must be numeric", "Error");
            }
            if (txtQtyEnd.Text.Length > 0 && !Int32.TryParse(txtQtyEnd.Text, out n))
            {
                result = false;
                ZALDETIABox.Show("End Qty must be numeric", "Error");
            }
            if (cbxUseRange.Checked)
            {
                // With a range enabled, both ends must stay non-empty after trimming and passing
                // through SQLHelper; otherwise BuildSQLStatement would add no code condition at
                // all.
                if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtRangeStart.Text.Trim()).Length == 0 ||
                    SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtRangeEnd.Text.Trim()).Length == 0)
                {
                    result = false;
                    ZALDETIABox.Show("Code range must be filled", "Error");
                }
            }
            return result;
        }

        /// <summary>
        /// Load listview
        /// </summary>
        /// <param name="ds"></param>
        private void LoadResults(DataSet ds)
        {
            // Only the first table is used. The item count is reset to 0 first so the virtual list
            // drops rows it has already asked for before the new count is set.
            m_dsSearchResults = ds.Tables[0];
            lvResults.SetItemCount(0);

            //add items to listview
            if (m_dsSearchResults.Rows.Count > 0)
            {
                // Select("") copies the rows into an array in table order, which is ORDER BY
                // IM.Code from the query; column clicks later replace this array with a re-sorted
                // one.
                m_aDataRows = m_dsSearchResults.Select("");
                lvResults.SetItemCount(m_dsSearchResults.Rows.Count);
            }
            else
            {
                m_aDataRows = null;
                // With no rows the count is 1, so listView1_QueryItem draws a single "No items
                // found." row. The null row array tells the accept and menu code that this row is
                // not data.
                lvResults.SetItemCount(1);
            }
        }

        /// <summary>
        /// Check if a string is Number
        /// </summary>
        /// <param name="text"></param>
        /// <returns></returns>
        private static bool IsNumber(string text)
        {
            // Every character must satisfy Char.IsNumber, so an empty string returns true, and
            // Unicode digits from other scripts also pass.
            foreach (char each in text.ToCharArray())
            {
                if (!Char.IsNumber(each))
                    return false;
            }
            return true;
        }
        #endregion result
        
        /// <summary>
        /// Create a sql statement to do inventory items search
        /// </summary>
        /// <returns></returns>
        private string BuildSQLStatement()
        {
            //create a string builder and append sql search string
            StringBuilder sb = new StringBuilder();
            // addedWhere records whether " WHERE " has been written, so each later condition
            // starts with AND. initProductionType records whether the OR group for production
            // types has been opened.
            bool addedWhere = false;
            bool initProductionType = false; 

            // Branch mode selects named columns, and aliases such as Location, Vendor and Owner
            // must match the names GetListViewItemFromDataRow reads and the sort names in
            // m_oTypes.
            if (!m_bContainer)
            {
                sb.Append("SELECT Code,IG.Name AS GroupName,Category,ItemType,CostMethod,");
                sb.Append("AA.LOnHandQuantity,AA.LAvailableQuantity,AA.LWIPQuantity,AA.LCommitedQuantity,");
                sb.Append("AA.LOrderedQuantity,AA.LScrapQuantity,[Description],Perpetual,Resell,");
                // The production type is derived in order: ManufacturedType 0 gives MTS, 1 gives
                // MTO; otherwise Purchase = 1 with SpecialOrder 0 gives PTS and with SpecialOrder
                // 1 gives PTO; anything else gives None.
                sb.Append("CASE WHEN ManufacturedType = 0 THEN 'MTS' ELSE CASE WHEN ManufacturedType = 1 THEN 'MTO' ELSE ");
                sb.Append("CASE WHEN Purchase = 1 AND SpecialOrder = 0 THEN 'PTS' ELSE CASE WHEN Purchase = 1 AND SpecialOrder = 1 THEN 'PTO' ");
                sb.Append("ELSE 'None' END END END END AS ProductionType,");
                sb.Append("OnHandQuantity,IM.ID,IM.Cost,OrderedQuantity,");
                sb.Append("AA.BRName AS Location,");
                sb.Append("AA.DefaultLocation AS DefaultLocation,");
                sb.Append("V.Name AS Vendor, IM.OwnerName AS Owner, IM.Planner, AutoGenerated = ISNULL(IM.AutoGenerated,CAST(0 AS BIT))");
                // Obsolete is 1 only when ObsoleteDate is set and not later than the server's
                // current time; a future date still reads 0.
                sb.Append(", CASE WHEN ObsoleteDate is null THEN CAST(0 AS BIT) ELSE CASE WHEN ObsoleteDate <= GETDATE() THEN CAST(1 AS BIT) ELSE CAST(0 AS BIT) END END AS Obsolete ");
                sb.Append(", VPL.VendorPartNumber ");
                sb.Append(", IM.Class ");

                sb.Append("FROM dbo.ItemMasters IM ");

                // Without a location, quantities are summed per item, branch and DefaultLocation
                // flag, so an item stocked at three branches yields three result rows. The LEFT
                // join keeps items with no ItemLocations row; their quantity cells then show
                // "Error".
                if (cbxLocation.SelectedIndex <= 0)
                {
                    sb.Append("LEFT OUTER JOIN (SELECT ItemMasterID, SUM(OnHandQuantity) LOnHandQuantity, SUM(AvailableQuantity) LAvailableQuantity, SUM(CommitedQuantity) LCommitedQuantity, SUM(WIPQuantity) AS LWIPQuantity, SUM(OrderedQuantity) AS LOrderedQuantity, SUM(ScrapQty) AS LScrapQuantity, BR.Name AS BRName, BR.BranchID AS BRBranchID, IL.DefaultLocation AS DefaultLocation ");
                    sb.Append("FROM dbo.ItemLocations IL ");
                    sb.Append("INNER JOIN dbo.Branches BR ON BR.BranchID = IL.BranchID ");
                    sb.Append("GROUP BY IL.ItemMasterID, BR.Name, BR.BranchID, IL.DefaultLocation) AA ON AA.ItemMasterID = IM.ID ");

                }
                else
                {
                    // With a location, the same aggregate is restricted to that branch, giving at
                    // most one row per DefaultLocation flag for each item.
                    sb.Append("LEFT OUTER JOIN (SELECT ItemMasterID, SUM(OnHandQuantity) LOnHandQuantity, SUM(AvailableQuantity) LAvailableQuantity, SUM(CommitedQuantity) LCommitedQuantity, SUM(WIPQuantity) AS LWIPQuantity, SUM(OrderedQuantity) AS LOrderedQuantity, SUM(ScrapQty) AS LScrapQuantity, BR.Name AS BRName, BR.BranchID AS BRBranchID, IL.DefaultLocation AS DefaultLocation ");
                    sb.Append("FROM dbo.ItemLocations IL ");
                    sb.Append("INNER JOIN dbo.Branches BR ON BR.BranchID = IL.BranchID ");
                    sb.Append("WHERE BR.BranchID = '" + m_alBranches[cbxLocation.SelectedIndex - 1].ID.ToString() + "' ");
                    sb.Append("GROUP BY IL.ItemMasterID, BR.Name, BR.BranchID, IL.DefaultLocation) AA ON AA.ItemMasterID = IM.ID ");

                }

                sb.Append("LEFT OUTER JOIN dbo.ItemGroups IG ON IG.GroupID = IM.GroupID ");
            }
            else
            {
                // Container mode selects all item columns plus the container's on-hand quantity.
                // The other quantity columns do not exist here, so GetListViewItemFromDataRow
                // fills them with zeros.
                sb.Append("SELECT IM.*, IG.Name GroupName, CTI.OnHandQuantity LOnHandQuantity,BR.Name AS Location,");
                sb.Append("CASE WHEN ManufacturedType = 0 THEN 'MTS' ELSE CASE WHEN ManufacturedType = 1 THEN 'MTO' ELSE ");
                sb.Append("CASE WHEN Purchase = 1 AND SpecialOrder = 0 THEN 'PTS' ELSE CASE WHEN Purchase = 1 AND SpecialOrder = 1 THEN 'PTO' ");
                sb.Append("ELSE 'None' END END END END AS ProductionType,");
                sb.Append("V.Name AS Vendor, IM.OwnerName AS Owner, IM.Planner ");
                sb.Append(", VPL.VendorPartNumber ");

                sb.Append("FROM dbo.ItemMasters IM ");
                sb.Append("LEFT OUTER JOIN dbo.ItemGroups IG ON IG.GroupID = IM.GroupID ");
                sb.Append("INNER JOIN dbo.ContainersToItems CTI ON CTI.ItemMasterID = IM.ID ");
                sb.Append("INNER JOIN dbo.Branches BR ON BR.BranchID = CTI.LocationID ");
            }

            // && binds tighter than ||, so a vendor filter applies in purchased-parts mode
            // whenever any vendor is selected, and in every mode when a real vendor (index above
            // 0) is selected.
            if(cbxVendor.SelectedItem != null && m_eCallMenuType == CallMenuTypes.PurchasedPartsGroup ||
               cbxVendor.SelectedIndex > 0)
            {
                // The INNER join keeps only items having a vendor-part row for that vendor at the
                // row's branch, or one flagged to apply to all locations.
                sb.Append("INNER JOIN dbo.VendorPartLocations VPL ON ");
                VendorLimitedInfo vendor = (VendorLimitedInfo)cbxVendor.SelectedItem;

                sb.Append("((VPL.BranchID = ");
                if (!m_bContainer)
                    sb.Append("AA.BRBranchID ");
                else
                    sb.Append("BR.BranchID ");
                sb.Append("OR ISNULL(VPL.ApplyToAllLocationsForItemMaster,0) = 1) AND VPL.ItemMasterID = IM.ID AND VPL.VendorID = '" + vendor.ID.ToString() + "')");
                sb.Append("INNER JOIN Vendors V ON V.VendorID = VPL.VendorID ");
            }
            else
            {
                // Without a vendor filter, the vendor shown is the item's default vendor for that
                // branch from ItemLocations. Failing that, it is the first vendor-part row at the
                // branch or flagged for all locations. The LEFT joins keep items that have
                // neither.
                sb.Append("LEFT OUTER JOIN dbo.VendorPartLocations VPL ON ((VPL.BranchID = ");
                if (!m_bContainer)
                    sb.Append("AA.BRBranchID ");
                else
                    sb.Append("BR.BranchID ");

                sb.Append("OR ISNULL(VPL.ApplyToAllLocationsForItemMaster,0) = 1) ");
                sb.Append("AND VPL.ItemMasterID = IM.ID AND VPL.VendorID = ");
                sb.Append("ISNULL((SELECT DefaultVendorID FROM ItemLocations IL2 ");

                if (!m_bContainer)
                    sb.Append("WHERE IL2.BranchID = AA.BRBranchID AND IL2.ItemMasterID = IM.ID");
                else
                    sb.Append("WHERE IL2.BranchID = BR.BranchID AND IL2.ItemMasterID = IM.ID");

                sb.Append("), (SELECT TOP 1 VPL2.VendorID FROM VendorPartLocations VPL2 ");

                sb.Append("WHERE (VPL2.BranchID = ");

                if (!m_bContainer)
                    sb.Append("AA.BRBranchID ");
                else
                    sb.Append("BR.BranchID ");
                sb.Append("OR ISNULL(VPL2.ApplyToAllLocationsForItemMaster,0) = 1) AND VPL2.ItemMasterID = IM.ID AND VPL2.VendorID IS NOT NULL))) ");

                sb.Append("LEFT OUTER JOIN Vendors V ON V.VendorID = VPL.VendorID ");                
            }

            // Vendor part number goes through SQLHelper's wildcard helper before LIKE. The text
            // box is not trimmed back here, unlike product code and description.
            if (!string.IsNullOrWhiteSpace(txtVendorPartNum.Text))
            {
                AddWhereOrAnd(sb, ref addedWhere);
                string strVPart = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(txtVendorPartNum.Text.Trim());
                sb.Append(" VPL.VendorPartNumber LIKE '" + strVPart + "' ");
            }

            // Product code is used only when the range is off. The trimmed text is written back so
            // the saved preference matches what was searched.
            if (!cbxUseRange.Checked && !string.IsNullOrWhiteSpace(txtProductCode.Text))
            {
                string strItem = SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtProductCode.Text.Trim());

                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("IM.Code LIKE '" + strItem + "' ");
                txtProductCode.Text = txtProductCode.Text.Trim();
            }
            else if (cbxUseRange.Checked && !string.IsNullOrWhiteSpace(txtRangeStart.Text) && !string.IsNullOrWhiteSpace(txtRangeEnd.Text))
            {
                string strStart = SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtRangeStart.Text.Trim());
                string strEnd = SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtRangeEnd.Text.Trim());

                AddWhereOrAnd(sb, ref addedWhere);
                // String.Compare orders the two ends, so a start of "B100" and an end of "A200"
                // become BETWEEN 'A200' AND 'B100' and still match items.
                if (String.Compare(strEnd, strStart) >= 0)
                {
                    sb.Append("IM.Code BETWEEN '" + strStart + "' AND '" + strEnd + "' ");
                }
                else // if end is alphabetically before start, reverse the sql query so it works
                {
                    sb.Append("IM.Code BETWEEN '" + strEnd + "' AND '" + strStart + "' ");
                }
                txtRangeStart.Text = txtRangeStart.Text.Trim();
                txtRangeEnd.Text = txtRangeEnd.Text.Trim();
            }


            if (cbxCategory.SelectedIndex > 0)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Category LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(cbxCategory.Text) + "' ");
            }

            // Planner is filtered only when its trimmed text is non-empty; the trim is written
            // back to the combo. Asterisks become '%' so "Sm*" matches any planner starting "Sm".
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(cbxPlanner.Text).Length > 0)
            {
                cbxPlanner.Text = cbxPlanner.Text.Trim();
                if (cbxPlanner.Text != string.Empty)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append("Planner LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(cbxPlanner.Text.Replace('*', '%')) + "' ");
                }
            }

            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtOwner.Text).Length > 0)
            {
                txtOwner.Text = txtOwner.Text.Trim();
                if (txtOwner.Text != string.Empty)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append("OwnerName LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtOwner.Text.Replace('*', '%')) + "' ");
                }
            }

            if (cbxCostMethod.SelectedIndex > 0)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                // The cost method condition uses the combo position minus one; see InitComboBoxes
                // for the mapping.
                sb.Append("CostMethod = " + Convert.ToString(cbxCostMethod.SelectedIndex - 1));
            }

            if (cbxType.SelectedIndex > 0 && cbxType.SelectedItem is InventoryItemType)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("IM.ItemType = " + Convert.ToString((cbxType.SelectedItem as InventoryItemType ).ID));
            }

            if (cbxGroup.SelectedIndex > 0)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                InventoryItemGroup group = m_alGroups[cbxGroup.SelectedIndex - 1];
                sb.Append("IM.GroupID = '" + Convert.ToString(group.GroupID.ToString()) + "'");
            }

            // The location condition is an IN subquery left open so the quantity bounds land
            // inside it. With start 5 it reads "... WHERE BranchID = '7' AND OnHandQuantity >= '5'
            // )", so the bounds test the quantity at that location.
            if (cbxLocation.SelectedIndex > 0)
            {
                if (!m_bContainer)
                {
                    AddWhereOrAnd(sb,ref addedWhere);
                    Branch branch = m_alBranches[cbxLocation.SelectedIndex - 1];
                    sb.Append("IM.ID IN (SELECT ItemMasterID FROM dbo.ItemLocations WHERE BranchID = '" + branch.ID.ToString() + "'");
                }
                else
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    Container container = m_lContainers[cbxLocation.SelectedIndex - 1];
                    sb.Append("IM.ID IN (SELECT ItemMasterID FROM dbo.ContainersToItems CTI WHERE ContainerID = '" + container.ContainerID.ToString() + "'");
                }

                // addedWhere is already true here, so these calls write " AND " inside the
                // still-open subquery rather than a new WHERE.
                if (SQLHelper.MakeSQLStatementSafeNoQuotes(txtQtyStart.Text).Length > 0)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append(" OnHandQuantity >= '" + SQLHelper.MakeSQLStatementSafeNoQuotes(txtQtyStart.Text) + "' ");
                }

                if (SQLHelper.MakeSQLStatementSafeNoQuotes(txtQtyEnd.Text).Length > 0)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append(" OnHandQuantity <= '" + SQLHelper.MakeSQLStatementSafeNoQuotes(txtQtyEnd.Text) + "' ");
                }

                sb.Append(")");
            }

            // The sub-location condition requires a positive quantity there unless "Include zero
            // qty" is True; selecting True also matches items recorded at that sub-location with
            // zero quantity.
            if (!m_bContainer && cbxLocation.SelectedIndex > 0 && cbxSubLocation.SelectedIndex > 0)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                SubLocation subLocation = m_alSubLocations[(cbxSubLocation.SelectedIndex - 1)];
                sb.Append("IM.ID IN (SELECT ItemMasterID FROM ItemSubLocations WHERE SubLocationID = '" + subLocation.ID.ToString() + "'" + (rbtnIncludeZeroQtyAtSublocationTrue.Checked ? "" : " AND Quantity > 0") + ")");
            }

            if (!string.IsNullOrWhiteSpace(txtDescription.Text))
            {
                string strDesc = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(txtDescription.Text.Trim());
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Description LIKE '" + strDesc + "' ");
                txtDescription.Text = txtDescription.Text.Trim();
            }

            // In container mode the chosen container is also tested on the joined CTI rows, so
            // only the row for that container is returned per item.
            if (m_bContainer)
            {
                if (cbxLocation.SelectedIndex > 0)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    Container container = m_lContainers[cbxLocation.SelectedIndex - 1];
                    sb.Append("CTI.ContainerID='" + container.ContainerID.ToString() + "'");
                }
            }

            // Tri-state filters: True and False add a condition, and N/A adds nothing.
            if (radPerpetualTrue.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Perpetual = 1");
            }
            else if (radPerpetualFalse.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Perpetual = 0");
            }

            if (radResellTrue.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Resell = 1");
            }
            else if (radResellFalse.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Resell = 0");
            }

            // Checked production types form one OR group. The first one opens "(" and later ones
            // add OR. With PTS and MTO checked as the first conditions, the result is " WHERE (
            // (Purchase = 1 AND SpecialOrder = 0) OR ManufacturedType = 1".
            if (cbxProdTypePTS.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere, true, ref initProductionType);
                sb.Append("(Purchase = 1 AND SpecialOrder = 0)");
            }
            if (cbxProdTypePTO.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere, true, ref initProductionType);
                sb.Append("(Purchase = 1 AND SpecialOrder = 1)");
            }
            if (cbxProdTypeMTS.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere, true, ref initProductionType);
                sb.Append("ManufacturedType = 0");
            }
            if (cbxProdTypeMTO.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere, true, ref initProductionType);
                sb.Append("ManufacturedType = 1");
            }
            if (cbxProdTypeNone.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere, true, ref initProductionType);
                sb.Append("(Purchase = 0 AND ManufacturedType = -1)");
            }
            
            // Boneyard joins the same OR group, so checking it with MTS returns items that are
            // either MTS or boneyard.
            if (this.chkBoneyard.Visible && this.chkBoneyard.Checked)
            {
                AddWhereOrAnd(sb, ref addedWhere, true, ref initProductionType);
                sb.Append("(ISNULL(IM.Boneyard,0) = 1)");
            }

            if (cbxProdTypePTS.Checked || cbxProdTypePTO.Checked || cbxProdTypeMTS.Checked || cbxProdTypeMTO.Checked || cbxProdTypeNone.Checked || chkBoneyard.Checked)
            {
                sb.Append(" )");
            }

            if (m_oConfig.ShowAutoGeneratedItemMasterField)
            {
                if (radAutoGenTrue.Checked)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append("AutoGenerated = CAST(1 AS BIT)");
                }
                else if (radAutoGenFalse.Checked)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append("ISNULL(AutoGenerated,CAST(0 AS BIT)) = CAST(0 AS BIT)");
                }
            }

            // The obsolete filter uses the same date rule as the Obsolete column: False keeps
            // items with no date or a future date.
            if (m_oConfig.EnableReplacementParts)
            { 
                if (rbtnObsoleteTrue.Checked)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append(" (ObsoleteDate IS NOT NULL AND ObsoleteDate <= GETDATE()) ");
                }
                else if (rbtnObsoleteFalse.Checked)
                {
                    AddWhereOrAnd(sb, ref addedWhere);
                    sb.Append(" (ObsoleteDate IS NULL OR ObsoleteDate > GETDATE()) ");
                }
            }
            if(!string.IsNullOrEmpty(cbxClass.Text?.Trim()))
            {
                AddWhereOrAnd(sb, ref addedWhere);
                sb.Append("Class LIKE '" + SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(cbxClass.Text.Trim()) + "' ");
            }
            // Deleted items are always excluded. Because this condition comes last, every query
            // has a WHERE clause even when no filter is set.
            AddWhereOrAnd(sb, ref addedWhere);
            sb.Append("ISNULL(IM.IsDeleted,0) = 0");

            sb.Append(" ORDER BY IM.Code ASC ");

            // Wildcard conversion needs to be done AFTER SQLHelper.MakeSQLStatementSafeQuotesAllowed()
            // Wildcards aren't cosidered unsafe for use as a query in SQL.
            sb.Replace('*', '%', 20, sb.Length - 21);

            return sb.ToString();
        }

        /// <summary>
        /// Overload for ordinary conditions, which never take part in the production-type OR group;
        /// the throwaway flag is ignored.
        /// </summary>
        private void AddWhereOrAnd(StringBuilder sb, ref bool addedWhere)
        {
            bool dummyBool = false;
            AddWhereOrAnd(sb, ref addedWhere, false, ref dummyBool); 
        }

        /// <summary>
        /// Writes the connector before each condition. The first condition gets WHERE. A production
        /// type opens "(" after WHERE or AND, and later production types add OR. BuildSQLStatement
        /// must emit all production-type conditions in one run and then close the parenthesis, or
        /// an AND would land inside the group.
        /// </summary>
        private static void AddWhereOrAnd(StringBuilder sb, ref bool addedWhere, bool isProductionType, ref bool hasProductionTypeBeenSelected)
        {
            if (!addedWhere)
            {
                if (isProductionType)
                {
                    sb.Append(" WHERE ( ");
                    hasProductionTypeBeenSelected = true; 
                }
                else
                {
                   sb.Append(" WHERE ");
                }
                addedWhere = true;
            }
            else
            {
                if (isProductionType)
                {
                    if (hasProductionTypeBeenSelected)
                    {
                        sb.Append(" OR ");
                    }
                    else
                    {
                        sb.Append(" AND ( ");
                    }
                    hasProductionTypeBeenSelected = true;
                }
                else
                {
                    sb.Append(" AND ");
                }
            }
        }

        /// <summary>
        /// Purchase-order, container-selection and location-transfer searches need a chosen
        /// location. The search is skipped with a warning when none is chosen.
        /// </summary>
        private bool CheckingSelectedVendor()
        {
            if ((m_eCallMenuType == CallMenuTypes.PurchaseOrder) ||
                (m_eCallMenuType == CallMenuTypes.ContainerSelection) ||
                (m_eCallMenuType == CallMenuTypes.LocationTransfer))
            {
                if (cbxLocation.SelectedIndex <= 0)
                {
                    ZALDETIABox.Show("Please select a location then click find button to search item(s).", "Warning");
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Check for Single Selection only
        /// </summary>
        /// <returns></returns>
        private bool CheckSelectedItems()
        {
            // In Inventory mode, a multi-row selection is refused when the last search had neither
            // vendor nor location. The context menu then disables Create Purchase Order and hides
            // its separator.
            if(m_eCallMenuType == CallMenuTypes.Inventory &&
               lvResults.SelectedIndices.Count > 1 &&
               (string.IsNullOrWhiteSpace(m_sSearchedVendorName) && string.IsNullOrWhiteSpace(m_sSearchedLocation)))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Open selected items
        /// </summary>
        private void OpenSelectedItems()
        {
            // Collects the selected rows into SelectedItemMasterIDs and closes with OK. An empty
            // selection or the "No items found." row stops with a message.
            if (lvResults.SelectedIndices.Count == 0)
            {
                ZALDETIABox.Show("Please select item(s) to continue.", "");
                return;
            }

            if (m_aDataRows == null)
            {
                ZALDETIABox.Show("There is no item to open.", "");
                return;
            }

            string sMessage = "";

            SelectedItemMasterIDs.Clear();

            foreach (int rowNumber in lvResults.SelectedIndices)
            {
                //Get the inventory item
                ListViewItem lvi = GetListViewItemFromDataRow(rowNumber);

                if (m_eCallMenuType != CallMenuTypes.ContainerSelection)
                {
                    SelectedItemMasterIDs.Add(((InventoryItem)lvi.Tag).ItemID);

                    if (m_bContainer)
                    {
                        // The Location cell is found through m_oTypes, which gives index 2; that
                        // matches the cell order in GetListViewItemFromDataRow (code, vendor part,
                        // location).
                        int index = Array.FindIndex(m_oTypes, m => m == "Location");
                        SelectedLocationNames.Add(Convert.ToString(lvi.SubItems[index].Text));
                    }

                    if (m_eCallMenuType == CallMenuTypes.LocationTransfer)
                    {
                        // Location transfers also report the chosen branch ID through LocationID,
                        // read from the current location selection.
                        m_iLocationID = ((Branch)cbxLocation.Items[cbxLocation.SelectedIndex]).ID;
                    }
                }
                else
                {
                    // For container selection, only items with positive on-hand quantity at the
                    // chosen location are returned. The rest are joined into one warning, for
                    // example "A1, B2".
                    m_iLocationID = ((Branch)cbxLocation.Items[cbxLocation.SelectedIndex]).ID;
                    if (m_oDataAccess.GetItemLocationWithParentBranch(((InventoryItem)lvi.Tag).ItemID, m_iLocationID).QuantityOnHand > 0)
                    {
                        SelectedItemMasterIDs.Add(((InventoryItem)lvi.Tag).ItemID);
                    }
                    else
                    {
                        if (sMessage == string.Empty)
                            sMessage = ((InventoryItem)lvi.Tag).Code;
                        else
                            sMessage = sMessage + ", " + ((InventoryItem)lvi.Tag).Code;
                    }
                }
            }

            if (sMessage != string.Empty)
            {
                ZALDETIABox.Show(sMessage + " have Quantity On Hand that's less than 0. This item(s) will not be added to Container", "Warning", MessageBoxButtons.OK);
            }

            // Purchase-order mode reports the chosen vendor (empty for the placeholder) and branch
            // name. In that mode a search only runs with a location chosen; every other mode
            // reports both as empty.
            if (m_eCallMenuType == CallMenuTypes.PurchaseOrder)
            {
                if (cbxVendor.SelectedItem != null && cbxVendor.SelectedIndex > 0)
                    m_sSelectedVendorName = ((VendorLimitedInfo)cbxVendor.SelectedItem).Name;
                else
                    m_sSelectedVendorName = string.Empty;

                m_sSelectedLocation = ((Branch)cbxLocation.SelectedItem).BranchName;
            }
            else
            {
                m_sSelectedVendorName = string.Empty;
                m_sSelectedLocation = string.Empty;
            }

            // Setting DialogResult ends a modal ShowDialog by itself; a non-modal form has to be
            // closed explicitly.
            DialogResult = DialogResult.OK;
            if (!this.Modal)
                this.Close();
        }

        /// <summary>
        /// Returns true and fills ReturnListViewItem only when exactly one real result row is
        /// selected; every other case shows a message and returns false.
        /// </summary>
        private bool ReturnSingleSelectedListViewItem()
        {
            bool result = false;

            if (lvResults.SelectedIndices.Count == 0)
            {
                ZALDETIABox.Show("Please select an item to continue.", "");
                return result;
            }

            if (lvResults.SelectedIndices.Count > 1)
            {
                ZALDETIABox.Show("Only one part may be returned.  Please select only one item.", "");
                return result;
            }

            if (m_aDataRows == null)
            {
                ZALDETIABox.Show("There is no item to open.", "");
                return result;
            }

            // If we get here, create the ListViewItem that will be returned.
            ReturnListViewItem = GetListViewItemFromDataRow(lvResults.SelectedIndices[0]);
            result = true; 

            return result;
        }

        /// <summary>
        /// Create a PurchaseOrder
        /// </summary>
        private void CreatePurchaseOrder()
        {
            // Builds a fresh InventoryItem per selected row from the row Tags, then raises
            // DisplayPurchaseOrder with the vendor and location captured at the last Search, not
            // the current combo values.
            ArrayList arlInventoryItems = new ArrayList();

            foreach (int rowNumber in lvResults.SelectedIndices)
            {
                //Get the inventory item
                ListViewItem lvi = GetListViewItemFromDataRow(rowNumber);
                

                arlInventoryItems.Add((InventoryItem)lvi.Tag);

            }

            if (DisplayPurchaseOrder != null)
            {
                //This is just a dummy list to make a Part Group since we don't use it for this.  
                //it is used later though and can't be null
                List<PurchasedPartsGroup> groups = m_oDataAccess.CreatePurchasedPartsGroupsFromInventoryItem(arlInventoryItems.Cast<InventoryItem>().ToList(), false, m_sSearchedLocation);
                DisplayPurchaseOrderEventInfo info = new DisplayPurchaseOrderEventInfo(0, true, false, m_sSearchedVendorName, m_sSearchedLocation, groups, arlInventoryItems);
                DisplayPurchaseOrder(info);
            }
        }

        /// <summary>
        /// Only purchase-order mode empties the list when vendor or location changes. The row array
        /// is kept, so the virtual list shows nothing until the next search.
        /// </summary>
        private void ClearResult()
        {
            if (m_eCallMenuType == CallMenuTypes.PurchaseOrder)
            {
                if (m_aDataRows != null && m_aDataRows.Length > 0)
                {
                    lvResults.SetItemCount(0);
                }
            }
        }

        /// <summary>
        /// Get ListViewItem from dataRow
        /// </summary>
        /// <param name="rowNumber"></param>
        /// <returns></returns>
        private ListViewItem GetListViewItemFromDataRow(int rowNumber)
        {
            // Builds one row on demand for the virtual list; each call creates a new ListViewItem
            // and InventoryItem. Cells must be added in the lvResults column order.
            DataRow dr = m_aDataRows[rowNumber];
            ListViewItem lvItem = new ListViewItem();

            try
            {
                lvItem.Text = Convert.ToString(dr["Code"]);
                // Convert.ToString turns a DBNull vendor part number into an empty cell.
                lvItem.SubItems.Add(Convert.ToString(dr["VendorPartNumber"]??""));

                // Rows from a branch's default item location get a leading "*", for example
                // "*Main", which lblAsteriskNote explains once results exist.
                if(dr["DefaultLocation"] != DBNull.Value && Boolean.Parse(dr["DefaultLocation"].ToString()))
                {
                    lvItem.SubItems.Add(String.Concat("*" ,dr["Location"].ToString()));
                }
                else
                {
                    lvItem.SubItems.Add(dr["Location"].ToString());
                }
                
                lvItem.SubItems.Add(Convert.ToString(dr["Category"]));
                // ItemType must be an int column; the name comes from m_lItemTypes, and an unknown
                // ID shows an empty cell.
                lvItem.SubItems.Add(GetItemTypeNameByID((int)dr["ItemType"]));

                if (dr["GroupName"] != DBNull.Value)
                    lvItem.SubItems.Add(Convert.ToString(dr["GroupName"]));
                else
                    lvItem.SubItems.Add(string.Empty);

                lvItem.SubItems.Add(Convert.ToBoolean(dr["Perpetual"]).ToString());
                lvItem.SubItems.Add(Convert.ToBoolean(dr["Resell"]).ToString());
                lvItem.SubItems.Add(((CostMethods)Convert.ToByte(dr["CostMethod"])).ToString());
                lvItem.SubItems.Add(Convert.ToString(dr["Description"]));
                if (!dr.IsNull("ProductionType"))
                    lvItem.SubItems.Add(Convert.ToString(dr["ProductionType"]));
                else
                    lvItem.SubItems.Add("");

                double qty;

                // Quantities show up to four decimals, so 12.50000 becomes "12.5" and 3 becomes
                // "3". A DBNull quantity converts to an empty string, fails TryParse and shows
                // "Error".
                if (Double.TryParse(dr["LOnHandQuantity"].ToString(), out qty))
                    lvItem.SubItems.Add(qty.ToString("0.####"));
                else
                    lvItem.SubItems.Add("Error");

                // Container queries have no available, committed, WIP, ordered or scrap columns,
                // so five "0" cells keep the later cells aligned with their columns.
                if (!m_bContainer)
                {
                    {
                        if (Double.TryParse(dr["LAvailableQuantity"].ToString(), out qty))
                            lvItem.SubItems.Add(qty.ToString("0.####"));
                        else
                            lvItem.SubItems.Add("Error");
                    }
                    {
                        if (Double.TryParse(dr["LCommitedQuantity"].ToString(), out qty))
                            lvItem.SubItems.Add(qty.ToString("0.####"));
                        else
                            lvItem.SubItems.Add("Error");
                    }
                    {
                        if (Double.TryParse(dr["LWIPQuantity"].ToString(), out qty))
                            lvItem.SubItems.Add(qty.ToString("0.####"));
                        else
                            lvItem.SubItems.Add("Error");
                    }
                    lvItem.SubItems.Add(dr["LOrderedQuantity"].ToString());

                    // DataRow lookup by name falls back to a case-insensitive match, so this name
                    // reads the LScrapQuantity column.
                    if (Double.TryParse(dr["LSCrapQuantity"].ToString(), out qty))
                        lvItem.SubItems.Add(qty.ToString("0.####"));
                    else
                        lvItem.SubItems.Add("Error");
                }
                else
                {
                    lvItem.SubItems.Add("0");
                    lvItem.SubItems.Add("0");
                    lvItem.SubItems.Add("0");
                    lvItem.SubItems.Add("0");
                    lvItem.SubItems.Add("0");
                }
                
                lvItem.SubItems.Add(dr["Vendor"].ToString());
                lvItem.SubItems.Add(dr["Owner"].ToString());
                lvItem.SubItems.Add(dr["Planner"].ToString());

                // Save InventoryItem object for later use
                InventoryItem item = new InventoryItem();
                item.Description = Convert.ToString(dr["Description"]);
                item.Cost = Convert.ToDouble(dr["Cost"]);
                item.Code = Convert.ToString(dr["Code"]);
                item.OnHandQuantity = Convert.ToDouble(dr["OnHandQuantity"]);
                item.OrderedQuantity = Convert.ToDouble(dr["OrderedQuantity"]);
                item.ItemID = Convert.ToInt32(dr["ID"]);

                lvItem.SubItems.Add(Convert.ToString(dr["Class"] ?? ""));

                // These conditional cells mirror the columns removed in FormSearchConstructor,
                // keeping cells and columns aligned.
                if(m_oConfig.ShowAutoGeneratedItemMasterField)
                    lvItem.SubItems.Add(Convert.ToBoolean(dr["AutoGenerated"]).ToString());

                if (m_oConfig.EnableReplacementParts && dr["Obsolete"] != DBNull.Value)
                    lvItem.SubItems.Add(Convert.ToBoolean(dr["Obsolete"]).ToString());
                    
                lvItem.Tag = item;
            }
            catch (Exception ee)
            {
                ErrorHandler error = new ErrorHandler(ee);
                error.ShowDialog();
                error.Dispose();
            }

            return lvItem;
        }

        /// <summary>
        /// Writes one name/value pair per filter control; each name must match the key
        /// LoadPreference reads. Checkboxes store lowercase "true"/"false", and tri-state radios
        /// store "True", "False" or "" for N/A.
        /// </summary>
        private void SavePreferences()
        {
            ScanPreferencesList oPrefs = new ScanPreferencesList();

            oPrefs.ScanPreferencesEnum = m_scanPreferenceSearchType == ScanPreferenceSearchFormType.Inventory ? ScanPreferencesEnum.SearchFormInventory : ScanPreferencesEnum.SearchFormPurchaseOrder;

            // Product Code
            ScanPreferences scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductCode";
            scanPrefs.Value = txtProductCode.Text;
            oPrefs.Add(scanPrefs);

            // Use Range
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "UseRange";
            scanPrefs.Value = this.cbxUseRange.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);

            // Range Start
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "RangeProductCode1";
            scanPrefs.Value = txtRangeStart.Text;
            oPrefs.Add(scanPrefs);

            // Range End
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "RangeProductCode2";
            scanPrefs.Value = txtRangeEnd.Text;
            oPrefs.Add(scanPrefs);

            // Category
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Category";
            scanPrefs.Value = this.cbxCategory.Text;
            oPrefs.Add(scanPrefs);

            // Owner
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Owner";
            scanPrefs.Value = txtOwner.Text;
            oPrefs.Add(scanPrefs);

            // Group
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Group";
            scanPrefs.Value = cbxGroup.Text;
            oPrefs.Add(scanPrefs);

            // Location
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Location";
            scanPrefs.Value = cbxLocation.Text;
            oPrefs.Add(scanPrefs);

            // Sub-Location
            if (cbxSubLocation.Enabled)
            {
                scanPrefs = new ScanPreferences();
                scanPrefs.Name = "SubLocation";
                scanPrefs.Value = cbxSubLocation.Text;
                oPrefs.Add(scanPrefs);
            }

            // Vendor
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Vendor";
            scanPrefs.Value = cbxVendor.Text;
            oPrefs.Add(scanPrefs);

            // Type
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Type";
            scanPrefs.Value = cbxType.Text;
            oPrefs.Add(scanPrefs);

            // Planner
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Planner";
            scanPrefs.Value = this.cbxPlanner.Text;
            oPrefs.Add(scanPrefs);

            // Perpetual
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Perpetual";
            if (this.radPerpetualTrue.Checked)
            {
                scanPrefs.Value = "True";
            }
            else if (this.radPerpetualFalse.Checked)
            {
                scanPrefs.Value = "False";
            }
            else //NA
            {
                scanPrefs.Value = "";
            }
            oPrefs.Add(scanPrefs);

            // Resell
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Resell";
            if (this.radResellTrue.Checked)
            {
                scanPrefs.Value = "True";
            }
            else if (this.radResellFalse.Checked)
            {
                scanPrefs.Value = "False";
            }
            else //NA
            {
                scanPrefs.Value = "";
            }
            oPrefs.Add(scanPrefs);

            // ProductionTypePTS
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductionTypePTS";
            scanPrefs.Value = this.cbxProdTypePTS.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);

            // ProductionTypePTO
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductionTypePTO";
            scanPrefs.Value = this.cbxProdTypePTO.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);

            // ProductionTypeMTS
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductionTypeMTS";
            scanPrefs.Value = this.cbxProdTypeMTS.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);

            // ProductionTypeMTO
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductionTypeMTO";
            scanPrefs.Value = this.cbxProdTypeMTO.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);

            // ProductionTypeNone
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductionTypeNone";
            scanPrefs.Value = this.cbxProdTypeNone.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);

            // ProductionTypeBoneyard
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ProductionTypeBoneyard";
            // Boneyard is saved as false whenever the feature is off, so it cannot come back
            // checked later.
            scanPrefs.Value = (this.chkBoneyard.Checked && m_oConfig.Boneyard).ToString().ToLower();
            oPrefs.Add(scanPrefs);
            
            // Cost Method
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "CostMethod";
            scanPrefs.Value = cbxCostMethod.Text;
            oPrefs.Add(scanPrefs);

            // Qty Start
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "QtyStart";
            scanPrefs.Value = txtQtyStart.Text;
            oPrefs.Add(scanPrefs);

            // Qty End
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "QtyEnd";
            scanPrefs.Value = txtQtyEnd.Text;
            oPrefs.Add(scanPrefs);

            // Description
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Description";
            scanPrefs.Value = txtDescription.Text;
            oPrefs.Add(scanPrefs);

            // Vendor Part Num
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "VendorPartNumber";
            scanPrefs.Value = txtVendorPartNum.Text;
            oPrefs.Add(scanPrefs);

            // Class
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Class";
            scanPrefs.Value = cbxClass.Text;
            oPrefs.Add(scanPrefs);

            // ListView Settings
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "ListViewSettings";
            // The list's column layout is stored as a string and given back to
            // ListViewSettings.RestoreListViewSettings on load.
            scanPrefs.Value = ListViewSettings.GetListViewSettings(lvResults);
            oPrefs.Add(scanPrefs);

            // Auto-Generated
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "Auto-Generated";
            if (this.radAutoGenTrue.Checked)
            {
                scanPrefs.Value = "True";
            }
            else if (this.radAutoGenFalse.Checked)
            {
                scanPrefs.Value = "False";
            }
            else //NA
            {
                scanPrefs.Value = "";
            }
            oPrefs.Add(scanPrefs);
            scanPrefs = new ScanPreferences();
            scanPrefs.Name = "IncludeZeroQtyAtSublocation";
            scanPrefs.Value = this.rbtnIncludeZeroQtyAtSublocationTrue.Checked.ToString().ToLower();
            oPrefs.Add(scanPrefs);


            m_oDataAccess.SavePreferencesScanning(oPrefs, m_oConfig.ApplicationPath);
        }

        /// <summary>
        /// Selects a location or sub-location by its display name, used when restoring preferences.
        /// Backing-list index i maps to combo index i + 1. Other combos and unknown names leave the
        /// selection unchanged, and any exception is caught and ignored.
        /// </summary>
        private void LoadComboByText(ComboBox cbo, string text)
        {
            string name = string.Empty;
            try
            {
                if (cbo.Name == cbxLocation.Name)
                {
                    for (int i = 0; i < cbo.Items.Count; i++)
                    {
                        if (i < m_alBranches.Count)
                        {
                            name = (m_alBranches[i] != null ? m_alBranches[i].BranchName : string.Empty );

                            if (text.Trim() == name)
                            {
                                cbo.SelectedIndex = (i + 1);
                                cbo.Text = text;
                                break;
                            }
                        }
                    }
                }
                else if (cbo.Name == cbxSubLocation.Name)
                {
                    for (int i = 0; i < cbo.Items.Count; i++)
                    {
                        if (i < m_alSubLocations.Count)
                        {
                            name = (m_alSubLocations[i] != null ? m_alSubLocations[i].Name : string.Empty);

                            if (text.Trim() == name)
                            {
                                cbo.SelectedIndex = (i + 1);
                                cbo.Text = text;
                                break;
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Applies saved filters. Keys are read in an order that matters: UseRange before the range
        /// texts, and Location before SubLocation and the quantities. Any exception stops loading
        /// at that key, leaving the remaining controls at their defaults.
        /// </summary>
        private void LoadPreference()
        {
            ScanPreferencesEnum scanPrefsEnum = m_scanPreferenceSearchType == ScanPreferenceSearchFormType.Inventory ? ScanPreferencesEnum.SearchFormInventory : ScanPreferencesEnum.SearchFormPurchaseOrder;

            ScanPreferencesList oPrefs = m_oDataAccess.LoadPreferencesScanning(scanPrefsEnum, m_oConfig.ApplicationPath);
            try
            {
                if (oPrefs != null && oPrefs.Count > 0)
                {
                    ScanPreferences scanPrefs = null;

                    scanPrefs = oPrefs["ProductCode"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        txtProductCode.Text = scanPrefs.Value;

                    // Checking UseRange fires cbxUseRange_CheckedChanged, which clears the product
                    // code and range texts, so the range ends are restored only after it.
                    scanPrefs = oPrefs["UseRange"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        cbxUseRange.Checked = Convert.ToBoolean(scanPrefs.Value);

                    scanPrefs = oPrefs["RangeProductCode1"];
                    if (scanPrefs != null)
                        txtRangeStart.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["RangeProductCode2"];
                    if (scanPrefs != null)
                        txtRangeEnd.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Category"];
                    if (scanPrefs != null)
                        cbxCategory.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Owner"];
                    if (scanPrefs != null)
                        txtOwner.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Group"];
                    if (scanPrefs != null)
                        cbxGroup.Text = scanPrefs.Value;

                    // The saved location is skipped when the caller preset one. Selecting it fires
                    // cbxLocation_SelectedIndexChanged, which fills m_alSubLocations and clears
                    // the quantity boxes before they are restored below.
                    scanPrefs = oPrefs["Location"];
                    if (scanPrefs != null && m_sSelectedLocation == string.Empty)
                        LoadComboByText(cbxLocation, scanPrefs.Value);

                    scanPrefs = oPrefs["SubLocation"];
                    if (scanPrefs != null && m_sSelectedLocation == string.Empty)
                        LoadComboByText(cbxSubLocation, scanPrefs.Value);

                    scanPrefs = oPrefs["Vendor"];
                    // The saved vendor is used only when the caller gave no vendor; setting Text
                    // on the drop-down list picks the matching entry if there is one.
                    if (scanPrefs != null && m_sSelectedVendorName == string.Empty)
                        cbxVendor.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Type"];
                    if (scanPrefs != null)
                        cbxType.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Planner"];
                    if (scanPrefs != null)
                        cbxPlanner.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Perpetual"];
                    // A missing key or any value other than "True" or "False" resets the filter to
                    // N/A.
                    if (scanPrefs != null && scanPrefs.Value == "True")
                    {
                        radPerpetualTrue.Checked = true;
                    }
                    else if (scanPrefs != null && scanPrefs.Value == "False")
                    {
                        radPerpetualFalse.Checked = true;
                    }
                    else
                    {
                        radPerpetualNA.Checked = true;
                    }

                    scanPrefs = oPrefs["Resell"];
                    if (scanPrefs != null && scanPrefs.Value == "True")
                    {
                        radResellTrue.Checked = true;
                    }
                    else if (scanPrefs != null && scanPrefs.Value == "False")
                    {
                        radResellFalse.Checked = true;
                    }
                    else
                    {
                        radResellNA.Checked = true;
                    }

                    scanPrefs = oPrefs["ProductionTypePTS"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        cbxProdTypePTS.Checked = Convert.ToBoolean(scanPrefs.Value);

                    scanPrefs = oPrefs["ProductionTypePTO"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        cbxProdTypePTO.Checked = Convert.ToBoolean(scanPrefs.Value);

                    scanPrefs = oPrefs["ProductionTypeMTS"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        cbxProdTypeMTS.Checked = Convert.ToBoolean(scanPrefs.Value);

                    scanPrefs = oPrefs["ProductionTypeMTO"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        cbxProdTypeMTO.Checked = Convert.ToBoolean(scanPrefs.Value);

                    scanPrefs = oPrefs["ProductionTypeNone"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        cbxProdTypeNone.Checked = Convert.ToBoolean(scanPrefs.Value);
                    
                    scanPrefs = oPrefs["ProductionTypeBoneyard"];
                    if (scanPrefs != null && scanPrefs.Value != string.Empty)
                        this.chkBoneyard.Checked = Convert.ToBoolean(scanPrefs.Value) && m_oConfig.Boneyard;

                    scanPrefs = oPrefs["CostMethod"];
                    if (scanPrefs != null)
                        cbxCostMethod.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["QtyStart"];
                    if (scanPrefs != null)
                        txtQtyStart.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["QtyEnd"];
                    if (scanPrefs != null)
                        txtQtyEnd.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Description"];
                    if (scanPrefs != null)
                        txtDescription.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["VendorPartNumber"];
                    if (scanPrefs != null)
                        txtVendorPartNum.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["Class"];
                    if (scanPrefs != null)
                        cbxClass.Text = scanPrefs.Value;

                    scanPrefs = oPrefs["ListViewSettings"];
                    if (scanPrefs != null)
                        ListViewSettings.RestoreListViewSettings(lvResults, scanPrefs.Value);

                    scanPrefs = oPrefs["Auto-Generated"];
                    if (scanPrefs != null && scanPrefs.Value == "True")
                        this.radAutoGenTrue.Checked = true;
                    else if (scanPrefs != null && scanPrefs.Value == "False")
                        this.radAutoGenFalse.Checked = true;
                    else
                        this.radAutoGenNA.Checked = true;
                    scanPrefs = oPrefs["IncludeZeroQtyAtSublocation"];
                    bool includeZeroAtSubLocation;
                    // TryParse also handles a missing key (null value), leaving "Include zero qty"
                    // False.
                    this.rbtnIncludeZeroQtyAtSublocationTrue.Checked = bool.TryParse(scanPrefs?.Value, out includeZeroAtSubLocation) && includeZeroAtSubLocation;
                }
            }
            catch
            {

            }
        }        

        /// <summary>
        /// Linear lookup over the loaded item types; it returns an empty string when the ID is not
        /// found.
        /// </summary>
        private string GetItemTypeNameByID(int itemTypeID)
        {
            foreach (InventoryItemType item in m_lItemTypes)
            {
                if (item.ID == itemTypeID)
                    return item.Name;
            }
            return string.Empty;
        }
        #region events

        /// <summary>
        /// Restores the saved window bounds. If the top-left corner lies in no screen's working
        /// area, such as after a monitor is removed, the window moves to (10,10). Preferences load
        /// after construction, so presets from the caller take precedence.
        /// </summary>
        private void FormSearch_Load(object sender, System.EventArgs e)
        {
            Location = Settings.Default.FormSearchLocation;
            Size = Settings.Default.FormSearchSize;

            Boolean shownOnScreen = false;
            foreach (Screen screen in Screen.AllScreens)
            {
                Point windowTopLeft = new Point(this.Left, this.Top);
                if (screen.WorkingArea.Contains(windowTopLeft))
                {
                    shownOnScreen = true;
                    break;
                }
            }

            if (!shownOnScreen)
            {
                this.Location = new Point(10, 10); 
            }

            LoadPreference();
        }

        /// <summary>
        /// Every activation puts focus on whichever code field is in use, the range start or the
        /// single product code.
        /// </summary>
        private void FormSearch_Activated(object sender, System.EventArgs e)
        {
            if (cbxUseRange.Checked == true)
            {
                txtRangeStart.Focus();
            }
            else
            {
                txtProductCode.Focus();
            }
        }

        private void btnAccept_Click(object sender, System.EventArgs e)
        {
            AcceptanceLogic();
        }

        /// <summary>
        /// Shared by the Accept button and list double-click. Standard state returns item IDs; the
        /// single-item state returns a ListViewItem and closes only when exactly one row is valid.
        /// </summary>
        private void AcceptanceLogic()
        {
            switch (this.BehavioralState)
            {
                case FormSearchBehavioralStates.Standard:
                    this.OpenSelectedItems();
                    break;
                case FormSearchBehavioralStates.ReturnSingleListViewItem:
                    if (ReturnSingleSelectedListViewItem())
                    {
                        DialogResult = DialogResult.OK;
                        if (!this.Modal)
                            this.Close();
                    }
                    break;
            }
        }

        /// <summary>
        /// Cancel closes with DialogResult.Cancel, so callers ignore the selection properties.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            if (!this.Modal)
                this.Close();
        }

        /// <summary>
        /// Sorting re-selects the stored table with a sort expression instead of sorting list
        /// items. Clicking column 3 twice gives "Category" then "Category DESC". Refresh makes the
        /// virtual list ask for the rows again in the new order.
        /// </summary>
        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            if (m_dsSearchResults == null)
                return;

            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                // Determine what the last sort order was and change it.
                if (m_eSortOrder == SortOrder.Ascending)
                    m_eSortOrder = SortOrder.Descending;
                else
                    m_eSortOrder = SortOrder.Ascending;
            }

            if (this.m_eSortOrder == SortOrder.Descending)
            {
                m_aDataRows = this.m_dsSearchResults.Select("", m_oTypes[m_iColumn] + " DESC");
            }
            else
            {
                m_aDataRows = this.m_dsSearchResults.Select("", m_oTypes[m_iColumn]);
            }

            this.lvResults.Refresh();

        }

        private void listView1_DoubleClick(object sender, System.EventArgs e)
        {
            AcceptanceLogic();
        }

        /// <summary>
        /// Callback the virtual list calls for row idx. With no rows it returns the "No items
        /// found." placeholder, matching the count of 1 set by LoadResults.
        /// </summary>
        private void listView1_QueryItem(int idx, out ListViewItem item)
        {
            if (m_dsSearchResults != null && m_dsSearchResults.Rows.Count > 0)
            {
                item = GetListViewItemFromDataRow(idx);
            }
            else
            {
                item = new ListViewItem();
                item.Text = "No items found.";
            }
        }

        private void mnuCreatePO_Click(object sender, System.EventArgs e)
        {
            CreatePurchaseOrder();
        }

        /// <summary>
        /// Builds an XML file of the selected items next to the executing assembly under a new GUID
        /// name. It opens the report chooser on it and deletes the file after the chooser closes.
        /// The user's authentication object is passed only when it is a DataAccessObject.
        /// </summary>
        private void menuItemPrintLabel_Click(object sender, EventArgs e)
        {
            if (lvResults.SelectedIndices.Count > 0)
            {
                //export to xml
                string fileName;
                using (ViewPerformanceTimer t = new ViewPerformanceTimer("menuItemPrintLabel_Click", "Finished generating report xml"))
                {
                    StringBuilder sb = new StringBuilder("<ItemMasters>");
                    foreach (int rowNumber in lvResults.SelectedIndices)
                    {
                        //Get the inventory item
                        ListViewItem lvi = GetListViewItemFromDataRow(rowNumber);
                        //we need to make a new DB call to make sure we get all the item information
                        InventoryItem item = m_oDataAccess.GetInventoryItem(((InventoryItem)lvi.Tag).ItemID);
                        List<SubLocationForItem> subLocationsForItem = m_oDataAccess.GetSubLocationsForItem(item.ItemID);
                        sb.Append(InventoryBusinessLogic.GetItemMasterLabelXml(item, subLocationsForItem));

                    }
                    sb.Append("</ItemMasters>");

                    string appPath = Assembly.GetExecutingAssembly().Location;
                    appPath = System.IO.Path.GetDirectoryName(appPath);

                    fileName = System.IO.Path.Combine(appPath, Guid.NewGuid().ToString() + ".xml");

                    using (System.IO.StreamWriter streamWriter = new System.IO.StreamWriter(fileName, false))
                    {
                        streamWriter.Write(sb.ToString());
                        streamWriter.Flush();
                        streamWriter.Close();
                    }
                }

                //print label
                DataAccessObject dao = null;

                if (m_oDataAccess != null && m_oDataAccess.User != null)
                {
                    dao = m_oDataAccess.User.AuthenticateObject as DataAccessObject;
                }

                ArrayList activeReportList = m_oDataAccess.GetReports(SchedulerActiveReportTypes.ItemMasterLabel, dao);
                Reporting rpt = new Reporting(m_oDataAccess, fileName, dao);
                ReportChooser reportRun = new ReportChooser(activeReportList);
                reportRun.PrintReports += new ReportChooser.OnPrintReportsHandler(rpt.PrintReports);
                reportRun.ViewReport += new ReportChooser.OnViewReportHandler(rpt.ViewReport);
                reportRun.ShowDialog(this);
                reportRun.Dispose();

                //delete file
                System.IO.File.Delete(fileName);
            }
        }

        private void mnuOpen_Click(object sender, System.EventArgs e)
        {
            OpenSelectedItems();
        }

        /// <summary>
        /// Menu entries are enabled only when real results exist. With a selection, Open and Print
        /// Label are shown and Create PO follows CheckSelectedItems, which also controls the
        /// separator.
        /// </summary>
        private void contextMenu1_Popup(object sender, System.EventArgs e)
        {
            if (m_aDataRows != null) 
            {
                if (lvResults.SelectedIndices.Count > 0)
                {
                    mnuOpen.Enabled = true;
                    menuItemPrintLabel.Enabled = true;
                    
                    bool enableMenuCreatePO = CheckSelectedItems();
                   
                    mnuCreatePO.Enabled = enableMenuCreatePO;

                    mnuOpen.Visible   = true;
                    menuItemPrintLabel.Visible = true;
                    mnuOpenSpacer.Visible = enableMenuCreatePO;
                    
                }
            }
            else
            {
                // No results, disable everything.
                mnuOpen.Enabled = false;
                menuItemPrintLabel.Enabled = false;
                mnuCreatePO.Enabled = false;
            }
        }

        /// <summary>
        /// Quantity bounds are used only inside the location subquery, so they are enabled only
        /// with a location chosen. They are cleared on every change, and the sub-location list is
        /// rebuilt for the new location.
        /// </summary>
        private void cbxLocation_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cbxLocation.SelectedIndex > 0)
            {
                txtQtyStart.Enabled = true;
                txtQtyEnd.Enabled = true;
                txtQtyStart.Text = string.Empty;
                txtQtyEnd.Text = string.Empty;
            }
            else
            {
                txtQtyStart.Enabled = false;
                txtQtyEnd.Enabled = false;
                txtQtyStart.Text = string.Empty;
                txtQtyEnd.Text = string.Empty;
            }

           ClearResult();
           InitSubLocationComboBox();
        }

        /// <summary>
        /// Keeps SelectedVendor in step with the combo; the placeholder or no selection gives an
        /// empty name.
        /// </summary>
        private void cbxVendor_SelectedIndexChanged(object sender, EventArgs e)
        {
            ClearResult();

            if (cbxVendor.SelectedItem !=null && cbxVendor.SelectedIndex > 0)
                m_sSelectedVendorName = ((VendorLimitedInfo)cbxVendor.SelectedItem).Name;
            else
                m_sSelectedVendorName = string.Empty;
         

        }

        /// <summary>
        /// Product code and range are exclusive. Toggling clears all three boxes and focuses
        /// whichever input is now active.
        /// </summary>
        private void cbxUseRange_CheckedChanged(object sender, System.EventArgs e)
        {
            if (cbxUseRange.Checked)
            {
                txtRangeStart.Enabled = true;
                txtRangeEnd.Enabled = true;
                txtRangeStart.Text = "";
                txtRangeEnd.Text = "";
                txtProductCode.Enabled = false;
                txtProductCode.Text = "";
                txtRangeStart.Focus();
            }
            else
            {
                txtRangeStart.Enabled = false;
                txtRangeEnd.Enabled = false;
                txtRangeStart.Text = "";
                txtRangeEnd.Text = "";
                txtProductCode.Enabled = true;
                txtProductCode.Text = "";
                txtProductCode.Focus();
            }
        }

        /// <summary>
        /// Validation failure or a missing required location skips the query, but the rest still
        /// runs: the first row is activated if results exist, the searched vendor and location are
        /// recorded, and preferences are saved. Any exception goes to the error dialog.
        /// </summary>
        private void tsbtnSearch_Click(object sender, EventArgs e)
        {
            try
            {
                if (EditFields())
                {
                    Cursor.Current = Cursors.WaitCursor;

                    if (CheckingSelectedVendor())
                    {
                        //create a search string
                        string query = BuildSQLStatement();

                        DataSet result = m_oDataAccess.SearchForPart(query);

                        //Load the results
                        LoadResults(result);
                    }

                    Cursor.Current = Cursors.Default;
                }

                if (m_dsSearchResults != null && m_dsSearchResults.Rows.Count > 0)
                {
                    // The first row is made active and selection stays visible, so Accept works
                    // without a click.
                    lvResults.HideSelection = false;
                    lvResults.SetItemActiveState(0, true);
                    lblAsteriskNote.Visible = true;
                }

                m_sSearchedVendorName = string.Empty;
                if(cbxVendor.SelectedIndex > 0)
                {
                    m_sSearchedVendorName = ((VendorLimitedInfo)cbxVendor.SelectedItem).Name;
                }

                m_sSearchedLocation = string.Empty;
                // In container mode the searched location stays empty because the combo holds
                // containers, not branches.
                if(!m_bContainer && cbxLocation.SelectedIndex > 0)
                {
                    m_sSearchedLocation = ((Branch)cbxLocation.SelectedItem).BranchName;
                }

                // Save Scanning Preferences
                this.SavePreferences();

            }
            catch(Exception ee)
            {
                ErrorHandler error = new ErrorHandler(ee);
                error.ShowDialog();
                error.Dispose();
            }
        }

        /// <summary>
        /// Resets filters to their defaults. Locked vendor or location combos keep their presets,
        /// and the list count goes to 0, while the last result table is kept for sorting until the
        /// next search.
        /// </summary>
        private void tsbtnClear_Click(object sender, EventArgs e)
        {
            txtProductCode.Text = string.Empty;
            cbxUseRange.Checked = false;
            txtRangeStart.Text = string.Empty;
            txtRangeEnd.Text = string.Empty;

            if (cbxLocation.Enabled)
                cbxLocation.SelectedIndex = 0;

            if (cbxSubLocation.Enabled)
                cbxSubLocation.SelectedIndex = 0;

            if(cbxVendor.Enabled && cbxVendor.SelectedIndex > 0)
                cbxVendor.SelectedIndex = 0;

            cbxGroup.SelectedIndex = 0;

            cbxCategory.Text = string.Empty;
            
            cbxType.SelectedIndex = 0;
            
            cbxCostMethod.SelectedIndex = 0;

            txtOwner.Text = string.Empty;
            cbxPlanner.Text = string.Empty;
            txtQtyEnd.Text = string.Empty;
            txtQtyStart.Text = string.Empty;
            txtDescription.Text = string.Empty;
            txtVendorPartNum.Text = string.Empty;

            if(m_oDataAccess.SchedulerConfiguration.Boneyard)
                this.chkBoneyard.Checked = false;

            cbxCategory.SelectedIndex = 0;
            cbxPlanner.SelectedIndex = 0;

            radPerpetualNA.Checked = true;
            radResellNA.Checked = true;

            // Obsolete is set to False regardless of configuration; it affects the query only when
            // replacement parts are enabled.
            this.rbtnObsoleteFalse.Checked = true;

            this.cbxProdTypePTS.Checked = false;
            this.cbxProdTypePTO.Checked = false;
            this.cbxProdTypeMTS.Checked = false;
            this.cbxProdTypeMTO.Checked = false;
            this.cbxProdTypeNone.Checked = false;

            cbxClass.Text = string.Empty;

            rbtnIncludeZeroQtyAtSublocationFalse.Checked = true;

            lvResults.SetItemCount(0);
        }

        private void tsbtnPrintPaperwork_Click(object sender, EventArgs e)
        {
            menuItemPrintLabel_Click(sender, e);
        }
        #endregion events

        /// <summary>
        /// Planner list with an empty first entry, which BuildSQLStatement reads as no planner
        /// filter.
        /// </summary>
        private void InitializePlanner()
        {
            cbxPlanner.Items.Clear();

            List<string> planners = m_oDataAccess.GetAvailablePlanners();
            cbxPlanner.Items.Add("");
            foreach (string planner in planners)
            {
                cbxPlanner.Items.Add(planner);
            }
        }

        #region IDisposable Members

        /// <summary>
        /// Besides the designer components, the last result table is disposed and the row array
        /// dropped, so a late QueryItem finds no data.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();

                if (m_dsSearchResults != null)
                    m_dsSearchResults.Dispose();

                m_dsSearchResults = null;
                m_aDataRows = null;

            }

            base.Dispose(disposing);
        }

        #endregion
        /// <summary>
        /// The saved location and size feed FormSearch_Load next time. Settings.Default.Save
        /// persists them immediately.
        /// </summary>
        private void FormSearch_FormClosing(object sender, FormClosingEventArgs e)
        {
            //Save position of the searchform.
            Settings.Default.FormSearchLocation = this.Location;
            // Copy window size to app settings, but 
            // only if the form is in the normal state.
            if (this.WindowState == FormWindowState.Normal)
            {
                Settings.Default.FormSearchSize = this.Size;
            }
            else
            {
                // RestoreBounds gives the normal-state size while maximized or minimized, so the
                // window reopens at its usual size.
                Settings.Default.FormSearchSize = this.RestoreBounds.Size;
            }
            Settings.Default.Save();
        }
        #region Windows Form Designer generated code
        /// <summary>
        /// 	Required method for Designer support - do not modify
        /// 	the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSearch));
            this.gbxResults = new System.Windows.Forms.GroupBox();
            this.lvResults = new DorroTo.VirtualListView.VirtualListView();
            this.colProductCode = new System.Windows.Forms.ColumnHeader();
            this.colVendorPart = new System.Windows.Forms.ColumnHeader();
            this.colLocation = new System.Windows.Forms.ColumnHeader();
            this.colCategory = new System.Windows.Forms.ColumnHeader();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.colGroup = new System.Windows.Forms.ColumnHeader();
            this.colPerpetual = new System.Windows.Forms.ColumnHeader();
            this.colResell = new System.Windows.Forms.ColumnHeader();
            this.colCostMethod = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.colProductionType = new System.Windows.Forms.ColumnHeader();
            this.colOnHandQty = new System.Windows.Forms.ColumnHeader();
            this.colAvailableQty = new System.Windows.Forms.ColumnHeader();
            this.colCommittedQty = new System.Windows.Forms.ColumnHeader();
            this.colWIPQty = new System.Windows.Forms.ColumnHeader();
            this.colOrderedQty = new System.Windows.Forms.ColumnHeader();
            this.colScrapQty = new System.Windows.Forms.ColumnHeader();
            this.colVendor = new System.Windows.Forms.ColumnHeader();
            this.colOwner = new System.Windows.Forms.ColumnHeader();
            this.colPlanner = new System.Windows.Forms.ColumnHeader();
            this.colClass = new System.Windows.Forms.ColumnHeader();
            this.colAutoGenerated = new System.Windows.Forms.ColumnHeader();
            this.colObsolete = new System.Windows.Forms.ColumnHeader();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.mnuOpen = new System.Windows.Forms.MenuItem();
            this.menuItemPrintLabel = new System.Windows.Forms.MenuItem();
            this.mnuOpenSpacer = new System.Windows.Forms.MenuItem();
            this.mnuCreatePO = new System.Windows.Forms.MenuItem();
            this.btnAccept = new System.Windows.Forms.Button();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.txtVendorPartNum = new System.Windows.Forms.TextBox();
            this.lblVendorPartNumber = new System.Windows.Forms.Label();
            this.pnlRadioOptions = new System.Windows.Forms.Panel();
            this.pnlIncludeZeroQtyAtSublocation = new System.Windows.Forms.Panel();
            this.gbxIncludeZeroQtyAtSublocation = new System.Windows.Forms.GroupBox();
            this.rbtnIncludeZeroQtyAtSublocationFalse = new System.Windows.Forms.RadioButton();
            this.rbtnIncludeZeroQtyAtSublocationTrue = new System.Windows.Forms.RadioButton();
            this.pnlObsolete = new System.Windows.Forms.Panel();
            this.gbxObsolete = new System.Windows.Forms.GroupBox();
            this.rbtnObsoleteFalse = new System.Windows.Forms.RadioButton();
            this.rbtnObsoleteTrue = new System.Windows.Forms.RadioButton();
            this.rbtnObsoleteNA = new System.Windows.Forms.RadioButton();
            this.pnlAutoGenerated = new System.Windows.Forms.Panel();
            this.gbxAutoGenerated = new System.Windows.Forms.GroupBox();
            this.radAutoGenFalse = new System.Windows.Forms.RadioButton();
            this.radAutoGenTrue = new System.Windows.Forms.RadioButton();
            this.radAutoGenNA = new System.Windows.Forms.RadioButton();
            this.pnlResell = new System.Windows.Forms.Panel();
            this.gbxResell = new System.Windows.Forms.GroupBox();
            this.radResellFalse = new System.Windows.Forms.RadioButton();
            this.radResellTrue = new System.Windows.Forms.RadioButton();
            this.radResellNA = new System.Windows.Forms.RadioButton();
            this.pnlPerpetual = new System.Windows.Forms.Panel();
            this.gbxPerpetual = new System.Windows.Forms.GroupBox();
            this.radPerpetualFalse = new System.Windows.Forms.RadioButton();
            this.radPerpetualTrue = new System.Windows.Forms.RadioButton();
            this.radPerpetualNA = new System.Windows.Forms.RadioButton();
            this.label1 = new System.Windows.Forms.Label();
            this.gbxProductionType = new System.Windows.Forms.GroupBox();
            this.chkBoneyard = new System.Windows.Forms.CheckBox();
            this.cbxProdTypeNone = new System.Windows.Forms.CheckBox();
            this.cbxProdTypeMTO = new System.Windows.Forms.CheckBox();
            this.cbxProdTypeMTS = new System.Windows.Forms.CheckBox();
            this.cbxProdTypePTO = new System.Windows.Forms.CheckBox();
            this.cbxProdTypePTS = new System.Windows.Forms.CheckBox();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.txtQtyEnd = new System.Windows.Forms.TextBox();
            this.txtQtyStart = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblQtyBetween = new System.Windows.Forms.Label();
            this.cbxClass = new DorroTo.AutoCompleteComboBox();
            this.cbxPlanner = new DorroTo.AutoCompleteComboBox();
            this.txtOwner = new System.Windows.Forms.TextBox();
            this.cbxUseRange = new System.Windows.Forms.CheckBox();
            this.lblAnd2 = new System.Windows.Forms.Label();
            this.lblAnd = new System.Windows.Forms.Label();
            this.lblProductCode = new System.Windows.Forms.Label();
            this.cbxCostMethod = new System.Windows.Forms.ComboBox();
            this.cbxType = new System.Windows.Forms.ComboBox();
            this.cbxCategory = new System.Windows.Forms.ComboBox();
            this.cbxGroup = new System.Windows.Forms.ComboBox();
            this.cbxVendor = new System.Windows.Forms.ComboBox();
            this.txtRangeEnd = new System.Windows.Forms.TextBox();
            this.cbxSubLocation = new System.Windows.Forms.ComboBox();
            this.cbxLocation = new System.Windows.Forms.ComboBox();
            this.txtRangeStart = new System.Windows.Forms.TextBox();
            this.txtProductCode = new System.Windows.Forms.TextBox();
            this.lblGroup = new System.Windows.Forms.Label();
            this.lblPlanner = new System.Windows.Forms.Label();
            this.lblOwner = new System.Windows.Forms.Label();
            this.lblClass = new System.Windows.Forms.Label();
            this.lblCostMethod = new System.Windows.Forms.Label();
            this.lblType = new System.Windows.Forms.Label();
            this.lblCategory = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.lblVendor = new System.Windows.Forms.Label();
            this.lblLocation = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.tsSearch = new System.Windows.Forms.ToolStrip();
            this.tsbtnSearch = new System.Windows.Forms.ToolStripButton();
            this.tsbtnClear = new System.Windows.Forms.ToolStripButton();
            this.tsbtnPrintPaperwork = new System.Windows.Forms.ToolStripButton();
            this.lblAsteriskNote = new System.Windows.Forms.Label();
            this.gbxResults.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.pnlRadioOptions.SuspendLayout();
            this.pnlIncludeZeroQtyAtSublocation.SuspendLayout();
            this.gbxIncludeZeroQtyAtSublocation.SuspendLayout();
            this.pnlObsolete.SuspendLayout();
            this.gbxObsolete.SuspendLayout();
            this.pnlAutoGenerated.SuspendLayout();
            this.gbxAutoGenerated.SuspendLayout();
            this.pnlResell.SuspendLayout();
            this.gbxResell.SuspendLayout();
            this.pnlPerpetual.SuspendLayout();
            this.gbxPerpetual.SuspendLayout();
            this.gbxProductionType.SuspendLayout();
            this.tsSearch.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbxResults
            // 
            this.gbxResults.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxResults.Controls.Add(this.lvResults);
            this.gbxResults.Location = new System.Drawing.Point(4, 367);
            this.gbxResults.Name = "gbxResults";
            this.gbxResults.Size = new System.Drawing.Size(856, 219);
            this.gbxResults.TabIndex = 2;
            this.gbxResults.TabStop = false;
            this.gbxResults.Text = "Results";
            // 
            // lvResults
            // 
            this.lvResults.AllowColumnReorder = true;
            this.lvResults.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colProductCode,
            this.colVendorPart,
            this.colLocation,
            this.colCategory,
            this.colType,
            this.colGroup,
            this.colPerpetual,
            this.colResell,
            this.colCostMethod,
            this.colDescription,
            this.colProductionType,
            this.colOnHandQty,
            this.colAvailableQty,
            this.colCommittedQty,
            this.colWIPQty,
            this.colOrderedQty,
            this.colScrapQty,
            this.colVendor,
            this.colOwner,
            this.colPlanner,
            this.colClass,
            this.colAutoGenerated,
            this.colObsolete});
            this.lvResults.ContextMenu = this.contextMenu1;
            this.lvResults.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvResults.FullRowSelect = true;
            this.lvResults.HideSelection = false;
            this.lvResults.Location = new System.Drawing.Point(3, 16);
            this.lvResults.MappingNames = null;
            this.lvResults.Name = "lvResults";
            this.lvResults.Size = new System.Drawing.Size(850, 200);
            this.lvResults.TabIndex = 0;
            this.lvResults.UseCompatibleStateImageBehavior = false;
            this.lvResults.View = System.Windows.Forms.View.Details;
            this.lvResults.QueryItem += new DorroTo.VirtualListView.VirtualListView.QueryItemHandler(this.listView1_QueryItem);
            this.lvResults.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
            // 
            // colProductCode
            // 
            this.colProductCode.Text = "Product Code";
            this.colProductCode.Width = 85;
            // 
            // colVendorPart
            // 
            this.colVendorPart.Text = "Vendor Part";
            this.colVendorPart.Width = 85;
            // 
            // colLocation
            // 
            this.colLocation.Text = "Location";
            // 
            // colCategory
            // 
            this.colCategory.Text = "Category";
            // 
            // colType
            // 
            this.colType.Text = "Type";
            // 
            // colGroup
            // 
            this.colGroup.Text = "Group";
            // 
            // colPerpetual
            // 
            this.colPerpetual.Text = "Perpetual";
            // 
            // colResell
            // 
            this.colResell.Text = "Resell";
            // 
            // colCostMethod
            // 
            this.colCostMethod.Text = "Cost Method";
            this.colCostMethod.Width = 80;
            // 
            // colDescription
            // 
            this.colDescription.Text = "Description";
            this.colDescription.Width = 150;
            // 
            // colProductionType
            // 
            this.colProductionType.Text = "Production Type";
            // 
            // colOnHandQty
            // 
            this.colOnHandQty.Text = "On Hand Qty";
            this.colOnHandQty.Width = 72;
            // 
            // colAvailableQty
            // 
            this.colAvailableQty.Text = "Available Qty";
            this.colAvailableQty.Width = 74;
            // 
            // colCommittedQty
            // 
            this.colCommittedQty.Text = "Committed Qty";
            this.colCommittedQty.Width = 76;
            // 
            // colWIPQty
            // 
            this.colWIPQty.Text = "WIP Qty";
            this.colWIPQty.Width = 56;
            // 
            // colOrderedQty
            // 
            this.colOrderedQty.Text = "Ordered Qty";
            this.colOrderedQty.Width = 66;
            // 
            // colScrapQty
            // 
            this.colScrapQty.Text = "Scrap Qty";
            this.colScrapQty.Width = 59;
            // 
            // colVendor
            // 
            this.colVendor.Text = "Vendor";
            // 
            // colOwner
            // 
            this.colOwner.Text = "Owner";
            // 
            // colPlanner
            // 
            this.colPlanner.Text = "Planner";
            // 
            // colClass
            // 
            this.colClass.Text = "Class";
            // 
            // colAutoGenerated
            // 
            this.colAutoGenerated.Text = "Auto-Generated";
            this.colAutoGenerated.Width = 105;
            // 
            // colObsolete
            // 
            this.colObsolete.Text = "Obsolete";
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuOpen,
            this.menuItemPrintLabel,
            this.mnuOpenSpacer,
            this.mnuCreatePO});
            this.contextMenu1.Popup += new System.EventHandler(this.contextMenu1_Popup);
            // 
            // mnuOpen
            // 
            this.mnuOpen.Index = 0;
            this.mnuOpen.Text = "Open";
            this.mnuOpen.Click += new System.EventHandler(this.mnuOpen_Click);
            // 
            // menuItemPrintLabel
            // 
            this.menuItemPrintLabel.Index = 1;
            this.menuItemPrintLabel.Text = "Print Label...";
            this.menuItemPrintLabel.Click += new System.EventHandler(this.menuItemPrintLabel_Click);
            // 
            // mnuOpenSpacer
            // 
            this.mnuOpenSpacer.Index = 2;
            this.mnuOpenSpacer.Text = "-";
            // 
            // mnuCreatePO
            // 
            this.mnuCreatePO.Index = 3;
            this.mnuCreatePO.Text = "Create Purchase Order...";
            this.mnuCreatePO.Click += new System.EventHandler(this.mnuCreatePO_Click);
            // 
            // btnAccept
            // 
            this.btnAccept.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAccept.Location = new System.Drawing.Point(708, 590);
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.Size = new System.Drawing.Size(75, 23);
            this.btnAccept.TabIndex = 3;
            this.btnAccept.Text = "&Accept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // groupBox4
            // 
            this.groupBox4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox4.Controls.Add(this.txtVendorPartNum);
            this.groupBox4.Controls.Add(this.lblVendorPartNumber);
            this.groupBox4.Controls.Add(this.pnlRadioOptions);
            this.groupBox4.Controls.Add(this.label1);
            this.groupBox4.Controls.Add(this.gbxProductionType);
            this.groupBox4.Controls.Add(this.txtDescription);
            this.groupBox4.Controls.Add(this.txtQtyEnd);
            this.groupBox4.Controls.Add(this.txtQtyStart);
            this.groupBox4.Controls.Add(this.lblDescription);
            this.groupBox4.Controls.Add(this.lblQtyBetween);
            this.groupBox4.Controls.Add(this.cbxClass);
            this.groupBox4.Controls.Add(this.cbxPlanner);
            this.groupBox4.Controls.Add(this.txtOwner);
            this.groupBox4.Controls.Add(this.cbxUseRange);
            this.groupBox4.Controls.Add(this.lblAnd2);
            this.groupBox4.Controls.Add(this.lblAnd);
            this.groupBox4.Controls.Add(this.lblProductCode);
            this.groupBox4.Controls.Add(this.cbxCostMethod);
            this.groupBox4.Controls.Add(this.cbxType);
            this.groupBox4.Controls.Add(this.cbxCategory);
            this.groupBox4.Controls.Add(this.cbxGroup);
            this.groupBox4.Controls.Add(this.cbxVendor);
            this.groupBox4.Controls.Add(this.txtRangeEnd);
            this.groupBox4.Controls.Add(this.cbxSubLocation);
            this.groupBox4.Controls.Add(this.cbxLocation);
            this.groupBox4.Controls.Add(this.txtRangeStart);
            this.groupBox4.Controls.Add(this.txtProductCode);
            this.groupBox4.Controls.Add(this.lblGroup);
            this.groupBox4.Controls.Add(this.lblPlanner);
            this.groupBox4.Controls.Add(this.lblOwner);
            this.groupBox4.Controls.Add(this.lblClass);
            this.groupBox4.Controls.Add(this.lblCostMethod);
            this.groupBox4.Controls.Add(this.lblType);
            this.groupBox4.Controls.Add(this.lblCategory);
            this.groupBox4.Controls.Add(this.label2);
            this.groupBox4.Controls.Add(this.lblVendor);
            this.groupBox4.Controls.Add(this.lblLocation);
            this.groupBox4.Location = new System.Drawing.Point(4, 28);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(856, 333);
            this.groupBox4.TabIndex = 1;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Search";
            // 
            // txtVendorPartNum
            // 
            this.txtVendorPartNum.Location = new System.Drawing.Point(132, 177);
            this.txtVendorPartNum.Name = "txtVendorPartNum";
            this.txtVendorPartNum.Size = new System.Drawing.Size(240, 20);
            this.txtVendorPartNum.TabIndex = 32;
            // 
            // lblVendorPartNumber
            // 
            this.lblVendorPartNumber.AutoSize = true;
            this.lblVendorPartNumber.Location = new System.Drawing.Point(8, 181);
            this.lblVendorPartNumber.Name = "lblVendorPartNumber";
            this.lblVendorPartNumber.Size = new System.Drawing.Size(76, 13);
            this.lblVendorPartNumber.TabIndex = 31;
            this.lblVendorPartNumber.Text = "Vendor Part #:";
            // 
            // pnlRadioOptions
            // 
            this.pnlRadioOptions.Controls.Add(this.pnlIncludeZeroQtyAtSublocation);
            this.pnlRadioOptions.Controls.Add(this.pnlObsolete);
            this.pnlRadioOptions.Controls.Add(this.pnlAutoGenerated);
            this.pnlRadioOptions.Controls.Add(this.pnlResell);
            this.pnlRadioOptions.Controls.Add(this.pnlPerpetual);
            this.pnlRadioOptions.Location = new System.Drawing.Point(627, 10);
            this.pnlRadioOptions.Name = "pnlRadioOptions";
            this.pnlRadioOptions.Size = new System.Drawing.Size(226, 270);
            this.pnlRadioOptions.TabIndex = 30;
            // 
            // pnlIncludeZeroQtyAtSublocation
            // 
            this.pnlIncludeZeroQtyAtSublocation.Controls.Add(this.gbxIncludeZeroQtyAtSublocation);
            this.pnlIncludeZeroQtyAtSublocation.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlIncludeZeroQtyAtSublocation.Location = new System.Drawing.Point(0, 208);
            this.pnlIncludeZeroQtyAtSublocation.Name = "pnlIncludeZeroQtyAtSublocation";
            this.pnlIncludeZeroQtyAtSublocation.Size = new System.Drawing.Size(226, 52);
            this.pnlIncludeZeroQtyAtSublocation.TabIndex = 3;
            // 
            // gbxIncludeZeroQtyAtSublocation
            // 
            this.gbxIncludeZeroQtyAtSublocation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxIncludeZeroQtyAtSublocation.Controls.Add(this.rbtnIncludeZeroQtyAtSublocationFalse);
            this.gbxIncludeZeroQtyAtSublocation.Controls.Add(this.rbtnIncludeZeroQtyAtSublocationTrue);
            this.gbxIncludeZeroQtyAtSublocation.Location = new System.Drawing.Point(2, 3);
            this.gbxIncludeZeroQtyAtSublocation.Name = "gbxIncludeZeroQtyAtSublocation";
            this.gbxIncludeZeroQtyAtSublocation.Size = new System.Drawing.Size(220, 44);
            this.gbxIncludeZeroQtyAtSublocation.TabIndex = 4;
            this.gbxIncludeZeroQtyAtSublocation.TabStop = false;
            this.gbxIncludeZeroQtyAtSublocation.Text = "Include zero qty at sub location";
            // 
            // rbtnIncludeZeroQtyAtSublocationFalse
            // 
            this.rbtnIncludeZeroQtyAtSublocationFalse.AutoSize = true;
            this.rbtnIncludeZeroQtyAtSublocationFalse.Checked = true;
            this.rbtnIncludeZeroQtyAtSublocationFalse.Location = new System.Drawing.Point(60, 20);
            this.rbtnIncludeZeroQtyAtSublocationFalse.Name = "rbtnIncludeZeroQtyAtSublocationFalse";
            this.rbtnIncludeZeroQtyAtSublocationFalse.Size = new System.Drawing.Size(50, 17);
            this.rbtnIncludeZeroQtyAtSublocationFalse.TabIndex = 1;
            this.rbtnIncludeZeroQtyAtSublocationFalse.TabStop = true;
            this.rbtnIncludeZeroQtyAtSublocationFalse.Text = "False";
            this.rbtnIncludeZeroQtyAtSublocationFalse.UseVisualStyleBackColor = true;
            // 
            // rbtnIncludeZeroQtyAtSublocationTrue
            // 
            this.rbtnIncludeZeroQtyAtSublocationTrue.AutoSize = true;
            this.rbtnIncludeZeroQtyAtSublocationTrue.Location = new System.Drawing.Point(8, 20);
            this.rbtnIncludeZeroQtyAtSublocationTrue.Name = "rbtnIncludeZeroQtyAtSublocationTrue";
            this.rbtnIncludeZeroQtyAtSublocationTrue.Size = new System.Drawing.Size(47, 17);
            this.rbtnIncludeZeroQtyAtSublocationTrue.TabIndex = 0;
            this.rbtnIncludeZeroQtyAtSublocationTrue.Text = "True";
            this.rbtnIncludeZeroQtyAtSublocationTrue.UseVisualStyleBackColor = true;
            // 
            // pnlObsolete
            // 
            this.pnlObsolete.Controls.Add(this.gbxObsolete);
            this.pnlObsolete.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlObsolete.Location = new System.Drawing.Point(0, 156);
            this.pnlObsolete.Name = "pnlObsolete";
            this.pnlObsolete.Size = new System.Drawing.Size(226, 52);
            this.pnlObsolete.TabIndex = 3;
            // 
            // gbxObsolete
            // 
            this.gbxObsolete.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxObsolete.Controls.Add(this.rbtnObsoleteFalse);
            this.gbxObsolete.Controls.Add(this.rbtnObsoleteTrue);
            this.gbxObsolete.Controls.Add(this.rbtnObsoleteNA);
            this.gbxObsolete.Location = new System.Drawing.Point(2, 3);
            this.gbxObsolete.Name = "gbxObsolete";
            this.gbxObsolete.Size = new System.Drawing.Size(220, 44);
            this.gbxObsolete.TabIndex = 0;
            this.gbxObsolete.TabStop = false;
            this.gbxObsolete.Text = "Obsolete";
            // 
            // rbtnObsoleteFalse
            // 
            this.rbtnObsoleteFalse.AutoSize = true;
            this.rbtnObsoleteFalse.Location = new System.Drawing.Point(112, 20);
            this.rbtnObsoleteFalse.Name = "rbtnObsoleteFalse";
            this.rbtnObsoleteFalse.Size = new System.Drawing.Size(50, 17);
            this.rbtnObsoleteFalse.TabIndex = 2;
            this.rbtnObsoleteFalse.TabStop = true;
            this.rbtnObsoleteFalse.Text = "False";
            this.rbtnObsoleteFalse.UseVisualStyleBackColor = true;
            // 
            // rbtnObsoleteTrue
            // 
            this.rbtnObsoleteTrue.AutoSize = true;
            this.rbtnObsoleteTrue.Location = new System.Drawing.Point(60, 20);
            this.rbtnObsoleteTrue.Name = "rbtnObsoleteTrue";
            this.rbtnObsoleteTrue.Size = new System.Drawing.Size(47, 17);
            this.rbtnObsoleteTrue.TabIndex = 1;
            this.rbtnObsoleteTrue.TabStop = true;
            this.rbtnObsoleteTrue.Text = "True";
            this.rbtnObsoleteTrue.UseVisualStyleBackColor = true;
            // 
            // rbtnObsoleteNA
            // 
            this.rbtnObsoleteNA.AutoSize = true;
            this.rbtnObsoleteNA.Location = new System.Drawing.Point(8, 20);
            this.rbtnObsoleteNA.Name = "rbtnObsoleteNA";
            this.rbtnObsoleteNA.Size = new System.Drawing.Size(45, 17);
            this.rbtnObsoleteNA.TabIndex = 0;
            this.rbtnObsoleteNA.TabStop = true;
            this.rbtnObsoleteNA.Text = "N/A";
            this.rbtnObsoleteNA.UseVisualStyleBackColor = true;
            // 
            // pnlAutoGenerated
            // 
            this.pnlAutoGenerated.Controls.Add(this.gbxAutoGenerated);
            this.pnlAutoGenerated.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlAutoGenerated.Location = new System.Drawing.Point(0, 104);
            this.pnlAutoGenerated.Name = "pnlAutoGenerated";
            this.pnlAutoGenerated.Size = new System.Drawing.Size(226, 52);
            this.pnlAutoGenerated.TabIndex = 2;
            // 
            // gbxAutoGenerated
            // 
            this.gbxAutoGenerated.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxAutoGenerated.Controls.Add(this.radAutoGenFalse);
            this.gbxAutoGenerated.Controls.Add(this.radAutoGenTrue);
            this.gbxAutoGenerated.Controls.Add(this.radAutoGenNA);
            this.gbxAutoGenerated.Location = new System.Drawing.Point(2, 3);
            this.gbxAutoGenerated.Name = "gbxAutoGenerated";
            this.gbxAutoGenerated.Size = new System.Drawing.Size(220, 44);
            this.gbxAutoGenerated.TabIndex = 0;
            this.gbxAutoGenerated.TabStop = false;
            this.gbxAutoGenerated.Text = "Auto-Generated";
            // 
            // radAutoGenFalse
            // 
            this.radAutoGenFalse.AutoSize = true;
            this.radAutoGenFalse.Location = new System.Drawing.Point(112, 20);
            this.radAutoGenFalse.Name = "radAutoGenFalse";
            this.radAutoGenFalse.Size = new System.Drawing.Size(50, 17);
            this.radAutoGenFalse.TabIndex = 2;
            this.radAutoGenFalse.TabStop = true;
            this.radAutoGenFalse.Text = "False";
            this.radAutoGenFalse.UseVisualStyleBackColor = true;
            // 
            // radAutoGenTrue
            // 
            this.radAutoGenTrue.AutoSize = true;
            this.radAutoGenTrue.Location = new System.Drawing.Point(60, 20);
            this.radAutoGenTrue.Name = "radAutoGenTrue";
            this.radAutoGenTrue.Size = new System.Drawing.Size(47, 17);
            this.radAutoGenTrue.TabIndex = 1;
            this.radAutoGenTrue.TabStop = true;
            this.radAutoGenTrue.Text = "True";
            this.radAutoGenTrue.UseVisualStyleBackColor = true;
            // 
            // radAutoGenNA
            // 
            this.radAutoGenNA.AutoSize = true;
            this.radAutoGenNA.Location = new System.Drawing.Point(8, 20);
            this.radAutoGenNA.Name = "radAutoGenNA";
            this.radAutoGenNA.Size = new System.Drawing.Size(45, 17);
            this.radAutoGenNA.TabIndex = 0;
            this.radAutoGenNA.TabStop = true;
            this.radAutoGenNA.Text = "N/A";
            this.radAutoGenNA.UseVisualStyleBackColor = true;
            // 
            // pnlResell
            // 
            this.pnlResell.Controls.Add(this.gbxResell);
            this.pnlResell.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlResell.Location = new System.Drawing.Point(0, 52);
            this.pnlResell.Name = "pnlResell";
            this.pnlResell.Size = new System.Drawing.Size(226, 52);
            this.pnlResell.TabIndex = 1;
            // 
            // gbxResell
            // 
            this.gbxResell.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxResell.Controls.Add(this.radResellFalse);
            this.gbxResell.Controls.Add(this.radResellTrue);
            this.gbxResell.Controls.Add(this.radResellNA);
            this.gbxResell.Location = new System.Drawing.Point(2, 3);
            this.gbxResell.Name = "gbxResell";
            this.gbxResell.Size = new System.Drawing.Size(220, 44);
            this.gbxResell.TabIndex = 0;
            this.gbxResell.TabStop = false;
            this.gbxResell.Text = "Resell";
            // 
            // radResellFalse
            // 
            this.radResellFalse.AutoSize = true;
            this.radResellFalse.Location = new System.Drawing.Point(112, 20);
            this.radResellFalse.Name = "radResellFalse";
            this.radResellFalse.Size = new System.Drawing.Size(50, 17);
            this.radResellFalse.TabIndex = 2;
            this.radResellFalse.TabStop = true;
            this.radResellFalse.Text = "False";
            this.radResellFalse.UseVisualStyleBackColor = true;
            // 
            // radResellTrue
            // 
            this.radResellTrue.AutoSize = true;
            this.radResellTrue.Location = new System.Drawing.Point(60, 20);
            this.radResellTrue.Name = "radResellTrue";
            this.radResellTrue.Size = new System.Drawing.Size(47, 17);
            this.radResellTrue.TabIndex = 1;
            this.radResellTrue.TabStop = true;
            this.radResellTrue.Text = "True";
            this.radResellTrue.UseVisualStyleBackColor = true;
            // 
            // radResellNA
            // 
            this.radResellNA.AutoSize = true;
            this.radResellNA.Location = new System.Drawing.Point(8, 20);
            this.radResellNA.Name = "radResellNA";
            this.radResellNA.Size = new System.Drawing.Size(45, 17);
            this.radResellNA.TabIndex = 0;
            this.radResellNA.TabStop = true;
            this.radResellNA.Text = "N/A";
            this.radResellNA.UseVisualStyleBackColor = true;
            // 
            // pnlPerpetual
            // 
            this.pnlPerpetual.Controls.Add(this.gbxPerpetual);
            this.pnlPerpetual.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlPerpetual.Location = new System.Drawing.Point(0, 0);
            this.pnlPerpetual.Name = "pnlPerpetual";
            this.pnlPerpetual.Size = new System.Drawing.Size(226, 52);
            this.pnlPerpetual.TabIndex = 0;
            // 
            // gbxPerpetual
            // 
            this.gbxPerpetual.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxPerpetual.Controls.Add(this.radPerpetualFalse);
            this.gbxPerpetual.Controls.Add(this.radPerpetualTrue);
            this.gbxPerpetual.Controls.Add(this.radPerpetualNA);
            this.gbxPerpetual.Location = new System.Drawing.Point(2, 3);
            this.gbxPerpetual.Name = "gbxPerpetual";
            this.gbxPerpetual.Size = new System.Drawing.Size(220, 44);
            this.gbxPerpetual.TabIndex = 0;
            this.gbxPerpetual.TabStop = false;
            this.gbxPerpetual.Text = "Perpetual";
            // 
            // radPerpetualFalse
            // 
            this.radPerpetualFalse.AutoSize = true;
            this.radPerpetualFalse.Location = new System.Drawing.Point(112, 20);
            this.radPerpetualFalse.Name = "radPerpetualFalse";
            this.radPerpetualFalse.Size = new System.Drawing.Size(50, 17);
            this.radPerpetualFalse.TabIndex = 2;
            this.radPerpetualFalse.TabStop = true;
            this.radPerpetualFalse.Text = "False";
            this.radPerpetualFalse.UseVisualStyleBackColor = true;
            // 
            // radPerpetualTrue
            // 
            this.radPerpetualTrue.AutoSize = true;
            this.radPerpetualTrue.Location = new System.Drawing.Point(60, 20);
            this.radPerpetualTrue.Name = "radPerpetualTrue";
            this.radPerpetualTrue.Size = new System.Drawing.Size(47, 17);
            this.radPerpetualTrue.TabIndex = 1;
            this.radPerpetualTrue.TabStop = true;
            this.radPerpetualTrue.Text = "True";
            this.radPerpetualTrue.UseVisualStyleBackColor = true;
            // 
            // radPerpetualNA
            // 
            this.radPerpetualNA.AutoSize = true;
            this.radPerpetualNA.Location = new System.Drawing.Point(8, 20);
            this.radPerpetualNA.Name = "radPerpetualNA";
            this.radPerpetualNA.Size = new System.Drawing.Size(45, 17);
            this.radPerpetualNA.TabIndex = 0;
            this.radPerpetualNA.TabStop = true;
            this.radPerpetualNA.Text = "N/A";
            this.radPerpetualNA.UseVisualStyleBackColor = true;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.label1.Location = new System.Drawing.Point(8, 312);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(167, 13);
            this.label1.TabIndex = 22;
            this.label1.Text = "Note: * can be used as a wildcard";
            // 
            // gbxProductionType
            // 
            this.gbxProductionType.Controls.Add(this.chkBoneyard);
            this.gbxProductionType.Controls.Add(this.cbxProdTypeNone);
            this.gbxProductionType.Controls.Add(this.cbxProdTypeMTO);
            this.gbxProductionType.Controls.Add(this.cbxProdTypeMTS);
            this.gbxProductionType.Controls.Add(this.cbxProdTypePTO);
            this.gbxProductionType.Controls.Add(this.cbxProdTypePTS);
            this.gbxProductionType.Location = new System.Drawing.Point(381, 126);
            this.gbxProductionType.Name = "gbxProductionType";
            this.gbxProductionType.Size = new System.Drawing.Size(240, 154);
            this.gbxProductionType.TabIndex = 29;
            this.gbxProductionType.TabStop = false;
            this.gbxProductionType.Text = "Production Type";
            // 
            // chkBoneyard
            // 
            this.chkBoneyard.AutoSize = true;
            this.chkBoneyard.Location = new System.Drawing.Point(6, 134);
            this.chkBoneyard.Name = "chkBoneyard";
            this.chkBoneyard.Size = new System.Drawing.Size(71, 17);
            this.chkBoneyard.TabIndex = 5;
            this.chkBoneyard.Text = "Boneyard";
            this.chkBoneyard.UseVisualStyleBackColor = true;
            // 
            // cbxProdTypeNone
            // 
            this.cbxProdTypeNone.AutoSize = true;
            this.cbxProdTypeNone.Location = new System.Drawing.Point(6, 111);
            this.cbxProdTypeNone.Name = "cbxProdTypeNone";
            this.cbxProdTypeNone.Size = new System.Drawing.Size(192, 17);
            this.cbxProdTypeNone.TabIndex = 4;
            this.cbxProdTypeNone.Text = "None (Not PTS,PTO,MTS or MTO)";
            this.cbxProdTypeNone.UseVisualStyleBackColor = true;
            // 
            // cbxProdTypeMTO
            // 
            this.cbxProdTypeMTO.AutoSize = true;
            this.cbxProdTypeMTO.Location = new System.Drawing.Point(6, 88);
            this.cbxProdTypeMTO.Name = "cbxProdTypeMTO";
            this.cbxProdTypeMTO.Size = new System.Drawing.Size(164, 17);
            this.cbxProdTypeMTO.TabIndex = 3;
            this.cbxProdTypeMTO.Text = "Manufactured to order (MTO)";
            this.cbxProdTypeMTO.UseVisualStyleBackColor = true;
            // 
            // cbxProdTypeMTS
            // 
            this.cbxProdTypeMTS.AutoSize = true;
            this.cbxProdTypeMTS.Location = new System.Drawing.Point(6, 65);
            this.cbxProdTypeMTS.Name = "cbxProdTypeMTS";
            this.cbxProdTypeMTS.Size = new System.Drawing.Size(165, 17);
            this.cbxProdTypeMTS.TabIndex = 2;
            this.cbxProdTypeMTS.Text = "Manufactured to stock (MTS)";
            this.cbxProdTypeMTS.UseVisualStyleBackColor = true;
            // 
            // cbxProdTypePTO
            // 
            this.cbxProdTypePTO.AutoSize = true;
            this.cbxProdTypePTO.Location = new System.Drawing.Point(6, 42);
            this.cbxProdTypePTO.Name = "cbxProdTypePTO";
            this.cbxProdTypePTO.Size = new System.Drawing.Size(147, 17);
            this.cbxProdTypePTO.TabIndex = 1;
            this.cbxProdTypePTO.Text = "Purchased to order (PTO)";
            this.cbxProdTypePTO.UseVisualStyleBackColor = true;
            // 
            // cbxProdTypePTS
            // 
            this.cbxProdTypePTS.AutoSize = true;
            this.cbxProdTypePTS.Location = new System.Drawing.Point(6, 19);
            this.cbxProdTypePTS.Name = "cbxProdTypePTS";
            this.cbxProdTypePTS.Size = new System.Drawing.Size(148, 17);
            this.cbxProdTypePTS.TabIndex = 0;
            this.cbxProdTypePTS.Text = "Purchased to stock (PTS)";
            this.cbxProdTypePTS.UseVisualStyleBackColor = true;
            // 
            // txtDescription
            // 
            this.txtDescription.Location = new System.Drawing.Point(132, 255);
            this.txtDescription.Name = "txtDescription";
            this.txtDescription.Size = new System.Drawing.Size(240, 20);
            this.txtDescription.TabIndex = 19;
            // 
            // txtQtyEnd
            // 
            this.txtQtyEnd.Location = new System.Drawing.Point(271, 126);
            this.txtQtyEnd.Name = "txtQtyEnd";
            this.txtQtyEnd.Size = new System.Drawing.Size(100, 20);
            this.txtQtyEnd.TabIndex = 11;
            // 
            // txtQtyStart
            // 
            this.txtQtyStart.Location = new System.Drawing.Point(131, 126);
            this.txtQtyStart.Name = "txtQtyStart";
            this.txtQtyStart.Size = new System.Drawing.Size(100, 20);
            this.txtQtyStart.TabIndex = 9;
            // 
            // lblDescription
            // 
            this.lblDescription.AutoSize = true;
            this.lblDescription.Location = new System.Drawing.Point(8, 258);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(63, 13);
            this.lblDescription.TabIndex = 18;
            this.lblDescription.Text = "Description:";
            // 
            // lblQtyBetween
            // 
            this.lblQtyBetween.AutoSize = true;
            this.lblQtyBetween.Location = new System.Drawing.Point(8, 129);
            this.lblQtyBetween.Name = "lblQtyBetween";
            this.lblQtyBetween.Size = new System.Drawing.Size(112, 13);
            this.lblQtyBetween.TabIndex = 8;
            this.lblQtyBetween.Text = "On hand qty between:";
            // 
            // cbxClass
            // 
            this.cbxClass.LimitToList = true;
            this.cbxClass.Location = new System.Drawing.Point(453, 97);
            this.cbxClass.Name = "cbxClass";
            this.cbxClass.Size = new System.Drawing.Size(168, 21);
            this.cbxClass.Style = DorroTo.AutoCompleteComboBox.StyleComboBox.DropDownList;
            this.cbxClass.TabIndex = 26;
            // 
            // cbxPlanner
            // 
            this.cbxPlanner.LimitToList = true;
            this.cbxPlanner.Location = new System.Drawing.Point(453, 45);
            this.cbxPlanner.Name = "cbxPlanner";
            this.cbxPlanner.Size = new System.Drawing.Size(168, 21);
            this.cbxPlanner.Style = DorroTo.AutoCompleteComboBox.StyleComboBox.DropDownList;
            this.cbxPlanner.TabIndex = 26;
            // 
            // txtOwner
            // 
            this.txtOwner.Location = new System.Drawing.Point(453, 19);
            this.txtOwner.Name = "txtOwner";
            this.txtOwner.Size = new System.Drawing.Size(168, 20);
            this.txtOwner.TabIndex = 24;
            // 
            // cbxUseRange
            // 
            this.cbxUseRange.AutoSize = true;
            this.cbxUseRange.Location = new System.Drawing.Point(11, 47);
            this.cbxUseRange.Name = "cbxUseRange";
            this.cbxUseRange.Size = new System.Drawing.Size(78, 17);
            this.cbxUseRange.TabIndex = 2;
            this.cbxUseRange.Text = "Use range:";
            this.cbxUseRange.UseVisualStyleBackColor = true;
            this.cbxUseRange.CheckedChanged += new System.EventHandler(this.cbxUseRange_CheckedChanged);
            // 
            // lblAnd2
            // 
            this.lblAnd2.AutoSize = true;
            this.lblAnd2.Location = new System.Drawing.Point(237, 129);
            this.lblAnd2.Name = "lblAnd2";
            this.lblAnd2.Size = new System.Drawing.Size(25, 13);
            this.lblAnd2.TabIndex = 10;
            this.lblAnd2.Text = "and";
            // 
            // lblAnd
            // 
            this.lblAnd.AutoSize = true;
            this.lblAnd.Location = new System.Drawing.Point(238, 48);
            this.lblAnd.Name = "lblAnd";
            this.lblAnd.Size = new System.Drawing.Size(25, 13);
            this.lblAnd.TabIndex = 4;
            this.lblAnd.Text = "and";
            // 
            // lblProductCode
            // 
            this.lblProductCode.AutoSize = true;
            this.lblProductCode.Location = new System.Drawing.Point(8, 22);
            this.lblProductCode.Name = "lblProductCode";
            this.lblProductCode.Size = new System.Drawing.Size(74, 13);
            this.lblProductCode.TabIndex = 0;
            this.lblProductCode.Text = "Product code:";
            // 
            // cbxCostMethod
            // 
            this.cbxCostMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCostMethod.FormattingEnabled = true;
            this.cbxCostMethod.Location = new System.Drawing.Point(453, 71);
            this.cbxCostMethod.Name = "cbxCostMethod";
            this.cbxCostMethod.Size = new System.Drawing.Size(168, 21);
            this.cbxCostMethod.TabIndex = 28;
            // 
            // cbxType
            // 
            this.cbxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxType.FormattingEnabled = true;
            this.cbxType.Location = new System.Drawing.Point(132, 281);
            this.cbxType.Name = "cbxType";
            this.cbxType.Size = new System.Drawing.Size(240, 21);
            this.cbxType.TabIndex = 21;
            // 
            // cbxCategory
            // 
            this.cbxCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCategory.FormattingEnabled = true;
            this.cbxCategory.Location = new System.Drawing.Point(132, 228);
            this.cbxCategory.Name = "cbxCategory";
            this.cbxCategory.Size = new System.Drawing.Size(240, 21);
            this.cbxCategory.TabIndex = 17;
            // 
            // cbxGroup
            // 
            this.cbxGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxGroup.FormattingEnabled = true;
            this.cbxGroup.Location = new System.Drawing.Point(131, 201);
            this.cbxGroup.Name = "cbxGroup";
            this.cbxGroup.Size = new System.Drawing.Size(240, 21);
            this.cbxGroup.TabIndex = 15;
            // 
            // cbxVendor
            // 
            this.cbxVendor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxVendor.FormattingEnabled = true;
            this.cbxVendor.Location = new System.Drawing.Point(131, 152);
            this.cbxVendor.Name = "cbxVendor";
            this.cbxVendor.Size = new System.Drawing.Size(240, 21);
            this.cbxVendor.TabIndex = 13;
            this.cbxVendor.SelectedIndexChanged += new System.EventHandler(this.cbxVendor_SelectedIndexChanged);
            // 
            // txtRangeEnd
            // 
            this.txtRangeEnd.Location = new System.Drawing.Point(271, 45);
            this.txtRangeEnd.Name = "txtRangeEnd";
            this.txtRangeEnd.Size = new System.Drawing.Size(100, 20);
            this.txtRangeEnd.TabIndex = 5;
            // 
            // cbxSubLocation
            // 
            this.cbxSubLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxSubLocation.Enabled = false;
            this.cbxSubLocation.Location = new System.Drawing.Point(131, 98);
            this.cbxSubLocation.Name = "cbxSubLocation";
            this.cbxSubLocation.Size = new System.Drawing.Size(240, 21);
            this.cbxSubLocation.TabIndex = 7;
            // 
            // cbxLocation
            // 
            this.cbxLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxLocation.Location = new System.Drawing.Point(131, 71);
            this.cbxLocation.Name = "cbxLocation";
            this.cbxLocation.Size = new System.Drawing.Size(240, 21);
            this.cbxLocation.TabIndex = 7;
            this.cbxLocation.SelectedIndexChanged += new System.EventHandler(this.cbxLocation_SelectedIndexChanged);
            // 
            // txtRangeStart
            // 
            this.txtRangeStart.Location = new System.Drawing.Point(132, 45);
            this.txtRangeStart.Name = "txtRangeStart";
            this.txtRangeStart.Size = new System.Drawing.Size(100, 20);
            this.txtRangeStart.TabIndex = 3;
            // 
            // txtProductCode
            // 
            this.txtProductCode.Location = new System.Drawing.Point(132, 19);
            this.txtProductCode.Name = "txtProductCode";
            this.txtProductCode.Size = new System.Drawing.Size(240, 20);
            this.txtProductCode.TabIndex = 1;
            // 
            // lblGroup
            // 
            this.lblGroup.AutoSize = true;
            this.lblGroup.Location = new System.Drawing.Point(8, 204);
            this.lblGroup.Name = "lblGroup";
            this.lblGroup.Size = new System.Drawing.Size(39, 13);
            this.lblGroup.TabIndex = 14;
            this.lblGroup.Text = "Group:";
            // 
            // lblPlanner
            // 
            this.lblPlanner.AutoSize = true;
            this.lblPlanner.Location = new System.Drawing.Point(378, 48);
            this.lblPlanner.Name = "lblPlanner";
            this.lblPlanner.Size = new System.Drawing.Size(46, 13);
            this.lblPlanner.TabIndex = 25;
            this.lblPlanner.Text = "Planner:";
            // 
            // lblOwner
            // 
            this.lblOwner.AutoSize = true;
            this.lblOwner.Location = new System.Drawing.Point(378, 22);
            this.lblOwner.Name = "lblOwner";
            this.lblOwner.Size = new System.Drawing.Size(41, 13);
            this.lblOwner.TabIndex = 23;
            this.lblOwner.Text = "Owner:";
            // 
            // lblClass
            // 
            this.lblClass.AutoSize = true;
            this.lblClass.Location = new System.Drawing.Point(378, 100);
            this.lblClass.Name = "lblClass";
            this.lblClass.Size = new System.Drawing.Size(35, 13);
            this.lblClass.TabIndex = 27;
            this.lblClass.Text = "Class:";
            // 
            // lblCostMethod
            // 
            this.lblCostMethod.AutoSize = true;
            this.lblCostMethod.Location = new System.Drawing.Point(378, 74);
            this.lblCostMethod.Name = "lblCostMethod";
            this.lblCostMethod.Size = new System.Drawing.Size(69, 13);
            this.lblCostMethod.TabIndex = 27;
            this.lblCostMethod.Text = "Cost method:";
            // 
            // lblType
            // 
            this.lblType.AutoSize = true;
            this.lblType.Location = new System.Drawing.Point(8, 285);
            this.lblType.Name = "lblType";
            this.lblType.Size = new System.Drawing.Size(57, 13);
            this.lblType.TabIndex = 20;
            this.lblType.Text = "Item Type:";
            // 
            // lblCategory
            // 
            this.lblCategory.AutoSize = true;
            this.lblCategory.Location = new System.Drawing.Point(8, 231);
            this.lblCategory.Name = "lblCategory";
            this.lblCategory.Size = new System.Drawing.Size(52, 13);
            this.lblCategory.TabIndex = 16;
            this.lblCategory.Text = "Category:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(8, 101);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(73, 13);
            this.label2.TabIndex = 6;
            this.label2.Text = "Sub Location:";
            // 
            // lblVendor
            // 
            this.lblVendor.AutoSize = true;
            this.lblVendor.Location = new System.Drawing.Point(8, 155);
            this.lblVendor.Name = "lblVendor";
            this.lblVendor.Size = new System.Drawing.Size(44, 13);
            this.lblVendor.TabIndex = 12;
            this.lblVendor.Text = "Vendor:";
            // 
            // lblLocation
            // 
            this.lblLocation.AutoSize = true;
            this.lblLocation.Location = new System.Drawing.Point(8, 74);
            this.lblLocation.Name = "lblLocation";
            this.lblLocation.Size = new System.Drawing.Size(51, 13);
            this.lblLocation.TabIndex = 6;
            this.lblLocation.Text = "Location:";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(784, 590);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // tsSearch
            // 
            this.tsSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsSearch.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnSearch,
            this.tsbtnClear,
            this.tsbtnPrintPaperwork});
            this.tsSearch.Location = new System.Drawing.Point(0, 0);
            this.tsSearch.Name = "tsSearch";
            this.tsSearch.Size = new System.Drawing.Size(863, 25);
            this.tsSearch.TabIndex = 0;
            this.tsSearch.Text = "toolStrip1";
            // 
            // tsbtnSearch
            // 
            this.tsbtnSearch.Image = global::ZALDETIA.InventoryManager.CommonLibrary.Properties.Resources.XPSearch;
            this.tsbtnSearch.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnSearch.Name = "tsbtnSearch";
            this.tsbtnSearch.Size = new System.Drawing.Size(62, 22);
            this.tsbtnSearch.Text = "&Search";
            this.tsbtnSearch.Click += new System.EventHandler(this.tsbtnSearch_Click);
            // 
            // tsbtnClear
            // 
            this.tsbtnClear.Image = global::ZALDETIA.InventoryManager.CommonLibrary.Properties.Resources.XPClear;
            this.tsbtnClear.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnClear.Name = "tsbtnClear";
            this.tsbtnClear.Size = new System.Drawing.Size(54, 22);
            this.tsbtnClear.Text = "C&lear";
            this.tsbtnClear.Click += new System.EventHandler(this.tsbtnClear_Click);
            // 
            // tsbtnPrintPaperwork
            // 
            this.tsbtnPrintPaperwork.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnPrintPaperwork.Image = global::ZALDETIA.InventoryManager.CommonLibrary.Properties.Resources.XPPaperwork;
            this.tsbtnPrintPaperwork.Name = "tsbtnPrintPaperwork";
            this.tsbtnPrintPaperwork.Size = new System.Drawing.Size(83, 22);
            this.tsbtnPrintPaperwork.Text = "&Paperwork";
            this.tsbtnPrintPaperwork.Click += new System.EventHandler(this.tsbtnPrintPaperwork_Click);
            // 
            // lblAsteriskNote
            // 
            this.lblAsteriskNote.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblAsteriskNote.AutoSize = true;
            this.lblAsteriskNote.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.lblAsteriskNote.Location = new System.Drawing.Point(12, 595);
            this.lblAsteriskNote.Name = "lblAsteriskNote";
            this.lblAsteriskNote.Size = new System.Drawing.Size(138, 13);
            this.lblAsteriskNote.TabIndex = 23;
            this.lblAsteriskNote.Text = "* Indicates Default Location";
            this.lblAsteriskNote.Visible = false;
            // 
            // FormSearch
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(863, 622);
            this.Controls.Add(this.lblAsteriskNote);
            this.Controls.Add(this.tsSearch);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.gbxResults);
            this.Controls.Add(this.groupBox4);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(821, 656);
            this.Name = "FormSearch";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Search for Item";
            this.Activated += new System.EventHandler(this.FormSearch_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormSearch_FormClosing);
            this.Load += new System.EventHandler(this.FormSearch_Load);
            this.gbxResults.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.pnlRadioOptions.ResumeLayout(false);
            this.pnlIncludeZeroQtyAtSublocation.ResumeLayout(false);
            this.gbxIncludeZeroQtyAtSublocation.ResumeLayout(false);
            this.gbxIncludeZeroQtyAtSublocation.PerformLayout();
            this.pnlObsolete.ResumeLayout(false);
            this.gbxObsolete.ResumeLayout(false);
            this.gbxObsolete.PerformLayout();
            this.pnlAutoGenerated.ResumeLayout(false);
            this.gbxAutoGenerated.ResumeLayout(false);
            this.gbxAutoGenerated.PerformLayout();
            this.pnlResell.ResumeLayout(false);
            this.gbxResell.ResumeLayout(false);
            this.gbxResell.PerformLayout();
            this.pnlPerpetual.ResumeLayout(false);
            this.gbxPerpetual.ResumeLayout(false);
            this.gbxPerpetual.PerformLayout();
            this.gbxProductionType.ResumeLayout(false);
            this.gbxProductionType.PerformLayout();
            this.tsSearch.ResumeLayout(false);
            this.tsSearch.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
