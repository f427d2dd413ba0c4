/*
 * A Windows Forms user control that lists the items of one assembly status in a grouped grid, with
 * a right-click menu, a status bar and a view drop-down holding favorite views. Initialize must
 * run first: it stores the application, inventory, configuration and data-access objects, reads
 * per-status preferences from a hidden XML file beside the module assembly, applies the user's
 * rights to the menu and wraps the grid in a SchedulesViewGridAdapter. The host then asks
 * GetViewPreference for a view and calls RefreshListView, which loads a page through the adapter
 * and writes the sort, filter and count text on the status bar. Most menu actions collect the tags
 * of the selected rows and raise a public event for the host to act on, while view, sort,
 * select-next and favorite choices are written back to the preference file.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.View;
using ZALDETIA.View.ViewGridAdapter;
using ZALDETIA.CommonLibrary;
using System.Xml;
using System.IO;
using DorroTo.GroupGrid;
using TenTec.Windows.iGridLib;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.SchedulerNET.ToUser;
using Scheduling = ZALDETIA.CommonLibrary.Scheduling;


namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Summary description for BaseListViewControl.
    /// </summary>
    public class BaseListViewControl : System.Windows.Forms.UserControl
    {
        private const string SearchingEmpty = "Searching ...";
        /// <summary>
        /// Name of the preference file; Initialize places it in the folder of the assembly that
        /// holds MainSchedulesControl, and every status shares this one file under its own child
        /// node.
        /// </summary>
        private const string PREFERENCE_FILE_NAME = "BaseSchedulesControl.xml";
        #region Private Members
        private clsApplicationObject m_clsAppObject = null;
        /// <summary>
        /// Only its BusinessLogic is read, when the View Order action opens the tracking form.
        /// </summary>
        private ZALDETIA.InventoryManager.ApplicationObject m_InvAppObject = null;
        /// <summary>
        /// Set by GetSelectedItems when at least one held item was left out of a Pending selection;
        /// StatusHold exposes it to the host after each call.
        /// </summary>
        private bool m_StatusHold = false;
        /// <summary>
        /// Permission flags filled by SetUserSecurity from the user's security keys and pushed onto
        /// menu items by SetSecurityToControl; all start false, so without an application object
        /// every guarded item stays disabled.
        /// </summary>
        private bool m_bSetToHold;
        private bool m_bChangeStart;
        private bool m_bItemChangeCompletionDate;
        private bool m_bMarkAsRush;
        private bool m_bSetBinLocation;
        private bool m_bMoveToPending;
        private bool m_bMarkScanComplete;
        private bool m_bItemEditWO;
        private bool m_bItemMove;
        private bool m_bItemAdd;
        private bool m_bItemRemove;
        private bool m_bItemChangeView;
        private bool m_bWorkOrderNumber;
        private bool m_bSequenceNumber;
        private bool m_bViewEditFilter;
        private bool m_bViewApplyFilter;
        private bool m_bChangePlanShipDate;
        /// <summary>
        /// Raised only for the duration of the SavePreferences call in
        /// toolStripMenuItemAddView_Click, so that SaveCurrentNode also appends the current view to
        /// the schedule's favorites.
        /// </summary>
        private bool m_AddingFavoriteView = false;
        private bool m_bLoadBalance;

        /// <summary>
        /// Supplies the grid adapter options, the Load Balance and Boneyard menu visibility in
        /// Pending, and the schema flag for default views chosen from the favorites menu.
        /// </summary>
        private SchedulerConfiguration m_schedulerConfigurationObject = null;
        private BaseDataAccess m_oDataAccess = null;
        /// <summary>
        /// Fixed by Initialize; selects the preference node (Pending, Batched, WIP, Complete, or
        /// AllControlView for Shipped), the context menu layout, and whether held items are
        /// filtered out of selections.
        /// </summary>
        private ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus m_eCurrentStatus;

        /// <summary>
        /// Schedule ID kept as a string; both the empty GUID text and "0" are treated as no
        /// schedule, which suppresses saved views and favorites.
        /// </summary>
        private string m_gScheduleID = Guid.Empty.ToString();
        /// <summary>
        /// Only used by RefreshListView to tell whether the grid must be cleared before loading.
        /// </summary>
        private string m_gScheduleViewID = Guid.Empty.ToString();
        /// <summary>
        /// Count used by the Select Next N menu item and stored in the preference file as
        /// SelectedItems; zero hides that item in InitializeSelectedItemPref.
        /// </summary>
        private int m_nSelectNext = 0;
        /// <summary>
        /// Created in Initialize; every grid read, selection change and page load goes through it,
        /// so calls that use it fail before Initialize.
        /// </summary>
        private SchedulesViewGridAdapter m_oAdapter = null;
        /// <summary>
        /// Current view; most members read its ID, Name, Fields or Paging without a null check, so
        /// a view must be loaded before the menu, status bar or saving is used.
        /// </summary>
        private IView m_oView = null;
        /// <summary>
        /// Snapshot of m_oView taken when Apply Filter is first used; it is restored when the
        /// search filter is switched off and handed back and cleared by View/Edit Filter.
        /// </summary>
        private IView m_oViewClone = null;
        private ViewTypes m_eViewType;
        /// <summary>
        /// Column sorts that override the view's default sort; a non-empty list makes the status
        /// bar show an overridden sort, and it is emptied whenever the view changes or the override
        /// is cleared.
        /// </summary>
        private ArrayList m_alSorterObjects;
        /// <summary>
        /// Full path of the hidden preference file, built in Initialize.
        /// </summary>
        private string m_sPreferenceFile;
        /// <summary>
        /// "Parent" after DisableMenu and "Child" after EnableMenu, null before either;
        /// SetContextMenu and miChangeCurrentView_Click branch on these two exact strings.
        /// </summary>
        private string m_SourceType;

        #endregion

        #region Event Object Declaration and Declaration for SortChanged event
        /// <summary>
        /// Private delegate fields behind the public events below; each click handler checks its
        /// field for null, so an action with no subscriber does nothing after its selection checks.
        /// </summary>
        private ChangeViewEventHandler ChangeViewEvent;
        private ChangeStartEventHandler ChangeStartEvent;
        private ChangeCompletionEventHandler ChangeCompletionEvent;
        private ChangeDateEventHandler ChangePlanShipDateEvent;
        private ChangeHoldEventHandler ChangeHoldEvent;
        private ChangeLoadDateEventHandler ChangeLoadEvent;
        private OnViewEditFilterEventHandler ViewEditFilterEvent;
        private SearchFilterEventHandler SearchFilterEvent;
        private SearchFilterEventHandler SearchAgainFilterEvent;
        private MarkAsRushEventHandler MarkAsRushEvent;
        private ViewPurchasedPartsEventHandler ViewPurchasedPartsEvent;
        private ChangeWorkcenterStatusEventHandler ChangeWorkcenterStatusEvent;
        private SetBinLocationEventHandler SetBinLocationEvent;
        private ReleaseToPendingEventHandler ReleaseToPendingEvent;
        private ReleaseToCompleteEventHandler ReleaseToCompleteEvent;
        private ZALDETIAColumnClickEventHandler ColumnClickEvent;
        private ViewEditWorkOrderEventHandler ViewEditWorkOrderEvent;
        private OnSortHandler OnSortEvent;
        private OnRemoveOverridenSortHandler OnRemoveOverridenSortEvent;
        private OnMoveItemEventHandler OnMoveItemEvent;
        private OnRemoveItemEventHandler OnRemoveItemEvent;
        private OnAddItemEventHandler OnAddItemEvent;
        private LoadBalanceEventHandler LoadBalanceEvent;

        /// <summary>
        /// Every public event here forwards add and remove to the matching private delegate field,
        /// so subscribing twice adds the handler twice and it will run twice.
        /// </summary>
        public event ChangeViewEventHandler ChangeView
        {
            add
            {
                ChangeViewEvent += value;
            }
            remove
            {
                ChangeViewEvent -= value;
            }
        }
        public event ChangeStartEventHandler ChangeStart
        {
            add
            {
                ChangeStartEvent += value;
            }
            remove
            {
                ChangeStartEvent -= value;
            }
        }
        public event ChangeCompletionEventHandler ChangeCompletion
        {
            add
            {
                ChangeCompletionEvent += value;
            }
            remove
            {
                ChangeCompletionEvent -= value;
            }
        }
        public event ChangeDateEventHandler ChangePlanShipDate
        {
            add
            {
                ChangePlanShipDateEvent += value;
            }
            remove
            {
                ChangePlanShipDateEvent -= value;
            }
        }
        public event ChangeHoldEventHandler ChangeToHold
        {
            add
            {
                ChangeHoldEvent += value;
            }
            remove
            {
                ChangeHoldEvent -= value;
            }
        }
        public event ChangeLoadDateEventHandler ChangeLoad
        {
            add
            {
                ChangeLoadEvent += value;
            }
            remove
            {
                ChangeLoadEvent -= value;
            }
        }
        public event OnViewEditFilterEventHandler ViewEditFilter
        {
            add
            {
                ViewEditFilterEvent += value;
            }
            remove
            {
                ViewEditFilterEvent -= value;
            }
        }
        public event SearchFilterEventHandler SearchFilter
        {
            add
            {
                SearchFilterEvent += value;
            }
            remove
            {
                SearchFilterEvent -= value;
            }
        }
        public event SearchFilterEventHandler SearchAgain
        {
            add
            {
                SearchAgainFilterEvent += value;
            }
            remove
            {
                SearchAgainFilterEvent -= value;
            }
        }
        public event MarkAsRushEventHandler MarkAsRush
        {
            add
            {
                MarkAsRushEvent += value;
            }
            remove
            {
                MarkAsRushEvent -= value;
            }
        }
        public event ViewPurchasedPartsEventHandler ViewPurchasedParts
        {
            add
            {
                ViewPurchasedPartsEvent += value;
            }
            remove
            {
                ViewPurchasedPartsEvent -= value;
            }
        }
        public event ChangeWorkcenterStatusEventHandler ChangeWorkcenterStatus
        {
            add
            {
                ChangeWorkcenterStatusEvent += value;
            }
            remove
            {
                ChangeWorkcenterStatusEvent -= value;
            }
        }
        public event SetBinLocationEventHandler SetBinLocation
        {
            add
            {
                SetBinLocationEvent += value;
            }
            remove
            {
                SetBinLocationEvent -= value;
            }
        }
        public event ReleaseToPendingEventHandler ReleaseToPending
        {
            add
            {
                ReleaseToPendingEvent += value;
            }
            remove
            {
                ReleaseToPendingEvent -= value;
            }
        }
        public event ReleaseToCompleteEventHandler ReleaseToComplete
        {
            add
            {
                ReleaseToCompleteEvent += value;
            }
            remove
            {
                ReleaseToCompleteEvent -= value;
            }
        }
        public event ZALDETIAColumnClickEventHandler ColumnClick
        {
            add
            {
                ColumnClickEvent += value;
            }
            remove
            {
                ColumnClickEvent -= value;
            }
        }
        public event ViewEditWorkOrderEventHandler ViewEditWorkOrder
        {
            add
            {
                ViewEditWorkOrderEvent += value;
            }

            remove
            {
                ViewEditWorkOrderEvent -= value;
            }
        }
        public event OnSortHandler Sort
        {
            add
            {
                OnSortEvent += value;
            }

            remove
            {
                OnSortEvent -= value;
            }
        }
        public event OnRemoveOverridenSortHandler RemoveOverridenSort
        {
            add
            {
                OnRemoveOverridenSortEvent += value;
            }

            remove
            {
                OnRemoveOverridenSortEvent -= value;
            }
        }
        public event OnMoveItemEventHandler MoveItem
        {
            add
            {
                OnMoveItemEvent += value;
            }

            remove
            {
                OnMoveItemEvent -= value;
            }
        }

        public event OnRemoveItemEventHandler RemoveItem
        {
            add
            {
                OnRemoveItemEvent += value;
            }

            remove
            {
                OnRemoveItemEvent -= value;
            }
        }
        public event OnAddItemEventHandler AddItem
        {
            add
            {
                OnAddItemEvent += value;
            }

            remove
            {
                OnAddItemEvent -= value;
            }
        }

        public event LoadBalanceEventHandler LoadBalance
        {
            add
            {
                LoadBalanceEvent += value;
            }

            remove
            {
                LoadBalanceEvent -= value;
            }
        }

        #endregion


        /// <summary>
        /// Initializes the list view control
        /// </summary>
        public BaseListViewControl()
            : base()
        {
            // Required for Windows Form Designer support
            InitializeComponent();

            //Initialize private vars for future uses
            this.m_nSelectNext = 0;

            this.m_gScheduleID = Guid.Empty.ToString();
            this.m_gScheduleViewID = Guid.Empty.ToString();
            // PopulateListViewNew reads Count on this list, so it must never be null;
            // LoadColumnSortOrder and the clear-sort handler replace or empty it but keep it set.
            m_alSorterObjects = new ArrayList();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The container holds the context menu, image list and tooltip; child controls such as
            // the grid are released by the base class through the Controls collection.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private System.Windows.Forms.ColumnHeader columnHeaderWONumber;
        private System.Windows.Forms.ColumnHeader columnHeaderAssNumber;
        private System.Windows.Forms.ColumnHeader columnHeaderAssName;
        private System.Windows.Forms.ColumnHeader columnHeaderQuantity;
        private System.Windows.Forms.ColumnHeader columnHeaderStartDate;
        private System.Windows.Forms.ColumnHeader columnHeaderShift;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.ContextMenuStrip ContextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem miMarkAsRush;
        private System.Windows.Forms.ToolStripMenuItem miChangeCurrentView;
        private System.Windows.Forms.ToolStripMenuItem miSelectAll;
        private System.Windows.Forms.ToolStripMenuItem miDeselectAll;
        private System.Windows.Forms.ToolStripMenuItem miPurchasedParts;
        private System.Windows.Forms.ToolStripMenuItem miSelectNext50;
        private System.Windows.Forms.ToolStripMenuItem miChangeStart;
        private System.Windows.Forms.ToolStripMenuItem miUpdateWorkcenterStatus;
        private System.Windows.Forms.ToolStripMenuItem miSetBinLocation;
        private System.Windows.Forms.ToolStripMenuItem miMoveToPending;
        private System.Windows.Forms.ToolStripMenuItem miMarkScanComplete;
        private System.Windows.Forms.ToolStripMenuItem menuItemEditWorkOrder;
        private System.Windows.Forms.ToolStripMenuItem menuItemSort;
        private System.Windows.Forms.ToolStripMenuItem miSelectNext;
        private System.Windows.Forms.ToolStripMenuItem menuItemRemove;
        private System.Windows.Forms.ToolStripMenuItem menuItemAdd;
        private System.Windows.Forms.ToolStripMenuItem menuItemChangeCompletionDate;
        private System.Windows.Forms.ToolStripMenuItem menuItemClearOverridenSort;
        private System.Windows.Forms.ToolStripMenuItem menuItemMove;
        private System.Windows.Forms.ToolStripMenuItem menuItemViewOrder;
        private System.Windows.Forms.ToolStripMenuItem menuItemChangeLoadDate;
        private System.Windows.Forms.ToolStripMenuItem menuItemEditFilter;
        private System.Windows.Forms.ToolStripMenuItem menuItemSearchFilter;
        private System.Windows.Forms.ToolStripMenuItem menuItemChangePlanShipDate;
        private System.Windows.Forms.ToolStripMenuItem menuItemHold;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ToolStripMenuItem menuItemUnHold;
        private System.Windows.Forms.StatusStrip statusStripSchedule;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelFilter;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSort;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSelected;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelTotal;
        private System.Windows.Forms.ToolStripContainer toolStripContainer1;
        private System.Windows.Forms.ToolStripMenuItem menuItemViewEditWorkOrderComment;
        private System.Windows.Forms.ToolStripSeparator menuItem1;
        private System.Windows.Forms.ToolStripSeparator menuItem2;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownView;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemAddView;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemManage;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItemChangeCurrent;
        private System.Windows.Forms.ToolStripMenuItem miManageFavorites;
        private System.Windows.Forms.ToolStripMenuItem miAddToFavorites;
        private System.Windows.Forms.ToolStripMenuItem miLoadBalance;
        private System.Windows.Forms.ToolStripMenuItem tsmnuBoneyardMatch;
        private DorroTo.GroupGrid.GroupGridControl grdViewGrid;
        private TenTec.Windows.iGridLib.iGCellStyle groupGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle groupGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle groupGrid1RowTextColCellStyle;
        private System.ComponentModel.IContainer components;

        #endregion

        #region Initialize

        /// <summary>
        /// Initializes the list view control
        /// </summary>
        /// <param name="ClsAppObject">
        /// Application Object
        /// </param>
        /// <param name="oDataAccess">
        /// Data access object
        /// </param>
        /// <param name="status">
        /// Schedules assembly status that is currently being displayed.
        /// </param>
        /// <param name="viewType">
        /// The type of schedule display.
        /// </param>
        /// <param name="InvAppObject">
        /// Inventory Application Object
        /// </param>
        public void Initialize(
            ZALDETIA.ApplicationObject.clsApplicationObject ClsAppObject,
            BaseDataAccess oDataAccess,
            ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus status,
            ViewTypes viewType,
            ZALDETIA.InventoryManager.ApplicationObject InvAppObject, SchedulerConfiguration oSchedulerConfiguration)
        {
            // The configuration object must be stored before InitializeControls, because
            // SetContextMenu reads it when the status is Pending.
            this.m_schedulerConfigurationObject = oSchedulerConfiguration;
            this.m_clsAppObject = ClsAppObject;
            this.m_InvAppObject = InvAppObject;
            this.m_oDataAccess = oDataAccess;
            this.m_eCurrentStatus = status;
            this.m_eViewType = viewType;
            string sSchedulesModuleDLLPath = typeof(MainSchedulesControl).Assembly.Location;
            // The path is joined with a literal backslash, so the file always sits next to the
            // assembly that holds MainSchedulesControl.
            this.m_sPreferenceFile = Path.GetDirectoryName(sSchedulesModuleDLLPath) + "\\" + PREFERENCE_FILE_NAME;
            // Order matters here: the menu is laid out, then preferences guarantee a view in
            // m_oView (the default when none is found, since loadDefaultPref is true), and only
            // then SetUserSecurity, which reads m_oView.Name. On a first call the schedule ID is
            // still the empty GUID, so no saved view is applied and the default is used.
            this.InitializeControls();
            LoadPreferences(true);
            this.SetUserSecurity();
            // The adapter is created after the preferences are read; nothing before this line uses
            // it, but the grid event handlers attached below do.
            m_oAdapter = new SchedulesViewGridAdapter(this.grdViewGrid);
            m_oAdapter.HideGroupBox = m_schedulerConfigurationObject.GroupGridHideGroupBox;
            m_oAdapter.CollapseGroupsWhileLoading = m_schedulerConfigurationObject.GroupGridCollapseGroupsWhileLoading;

            // Handlers are attached only now, because both use m_oAdapter and would fail if the
            // grid raised events before it existed.
            grdViewGrid.SelectionChanged += new System.EventHandler(this.grdViewGrid_SelectionChanged);

            grdViewGrid.AfterContentsSorted += new System.EventHandler(this.grdViewGrid_AfterContentsSorted);
        }

        #endregion

        #region GroupGrid handlers
        /// <summary>
        /// Raises the AfterContentsSorted event when the sorted status of a column was changed if the AllowUserToSort property is set. 
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">Event arguments.</param>
        private void grdViewGrid_AfterContentsSorted(object sender, EventArgs e)
        {
            // A user sort from the grid header counts as an override: the status bar shows the
            // adapter's sort text marked overridden and Clear Overridden Sort becomes available.
            SetStatusSort(m_oAdapter.GetSortDescription(), true);
            menuItemClearOverridenSort.Enabled = true;
        }

        /// <summary>
        /// Update the number of items that are selected
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">Event arguments.</param>
        private void grdViewGrid_SelectionChanged(object sender, EventArgs e)
        {
            // Keeps the Selected Items and Total Items labels in step with every selection change.
            UpdateCount();
        }
        #endregion

        #region IToolStripItemContainer Methods

        /// <summary>
        /// Retrieves the toolstrip items from the view grid adapter
        /// </summary>
        /// <returns>Toolstrip items array</returns>
        public ToolStripItem[] GetToolStripItems()
        {
            // Delegates to the adapter, so Initialize must have run.
            return m_oAdapter.GetToolStripItems();
        }

        #endregion

        #region Public Methods
        ///<summary>
        ///	Disable the right click menu.
        ///</summary>
        public void DisableMenu()
        {
            // Hides every context menu item, then shows the four view and sort entries and marks
            // the source as Parent. The Opening handler re-runs SetContextMenu each time the menu
            // opens, so at display time visibility follows the status and the Parent rules rather
            // than this loop alone.
            for (int i = 0; i < ContextMenuStrip1.Items.Count; i++)
            {
                ContextMenuStrip1.Items[i].Visible = false;
            }
            miChangeCurrentView.Visible = true;
            menuItemClearOverridenSort.Visible = true;
            menuItemSort.Visible = true;
            menuItemViewOrder.Visible = true;
            m_SourceType = "Parent";
        }

        ///<summary>
        ///	Enable right click menu.
        ///</summary>
        public void EnableMenu()
        {
            // Shows every context menu item and re-runs InitializeControls once per item;
            // m_SourceType becomes Child only after the loop, so those SetContextMenu calls still
            // see the earlier source type.
            for (int i = 0; i < ContextMenuStrip1.Items.Count; i++)
            {
                ContextMenuStrip1.Items[i].Visible = true;
                this.InitializeControls();
            }
            m_SourceType = "Child";
        }

        /// <summary>
        /// Refreshes the list view control after a query for the info has been shown
        /// </summary>
        public void RefreshListView(IView oIView, ViewTypes viewType, string scheduleID, string scheduleViewID, bool CreateDummy, int PageNumber)
        {
            //we need to clear the items if the selected schedule is a different one  
            //otherwise we keep the items and clear the main object so it can be repopulated
            if (this.m_gScheduleID != scheduleID || this.m_gScheduleViewID != scheduleViewID)
            {
                m_oAdapter.Clear(false);
            }

            // The grid is cleared above only when the schedule or view ID changes; with the same
            // IDs the rows stay and the new page is loaded over them.
            m_gScheduleID = scheduleID;
            m_gScheduleViewID = scheduleViewID;
            m_oView = oIView;
            m_eViewType = viewType;
            // CreateDummy decides whether the status bar's sort and filter labels are rebuilt
            // after the page is loaded.
            this.PopulateListViewNew(CreateDummy, PageNumber);
        }

        public ViewTypes ViewType
        {
            get
            {
                return m_eViewType;
            }
            set
            {
                m_eViewType = value;
            }
        }

        /// <summary>
        /// Returns view object with preferences if found
        /// </summary>
        public IView GetViewPreference(String gScheduleID)
        {
            // Passes true, so a saved view's name is shown on the drop-down rather than resetting
            // the status bar.
            return GetViewPreference(gScheduleID, true);
        }

        public IView GetViewPreference(String gScheduleID, Boolean Status)
        {
            //we need to clear the items if the selected schedule is a different one  
            //otherwise we keep the items and clear the main object so it can be repopulated
            if (this.m_gScheduleID != gScheduleID)
            {
                m_oAdapter.Clear(false);
            }
            this.m_gScheduleID = gScheduleID;
            // m_oView is nulled before loading so the result reflects this schedule only. If the
            // preference file is missing this returns null, because loadDefaultPref is false; if
            // the file exists but holds no usable view, the default view is returned.
            this.m_oView = null;
            LoadPreferences(false, Status);
            return this.m_oView;
        }

        /// <summary>
        /// Returns view object with preferences if found
        /// </summary>
        public IView GetViewPreferenceRelatedSchedule(String gScheduleID, Boolean Status)
        {
            // Same as GetViewPreference but uses the related-schedule loader, which applies the
            // saved view and sort without rebuilding the favorites drop-down.
            if (this.m_gScheduleID != gScheduleID)
            {
                m_oAdapter.Clear(false);
            }
            this.m_gScheduleID = gScheduleID;
            this.m_oView = null;
            LoadPreferencesRelatedSchedule(false, Status);

            return this.m_oView;
        }

        public void MoveUp()
        {
            int NewIndex;
            // Acts only on a single selected row that is not the first one, and only when the row
            // above is on the same grid level. Example: row 5 selected and row 4 also at level 1
            // gives Move(4); if row 4 sits at another level, nothing moves.
            if (grdViewGrid.SelectedRows.Count == 1 && grdViewGrid.SelectedRows[0].Index > 0)
            {
                NewIndex = grdViewGrid.SelectedRows[0].Index - 1;
                if (grdViewGrid.Rows[NewIndex].Level == grdViewGrid.SelectedRows[0].Level)
                {
                    grdViewGrid.SelectedRows[0].Move(NewIndex);
                }
            }
        }

        public void MoveDown()
        {
            int NewIndex;
            // Acts only on a single selected row that is not the last one, and only when the next
            // row shares its level. The target handed to Move is one past that neighbour, whereas
            // MoveUp hands the neighbour's own index. Example: row 3 selected and row 4 on the
            // same level gives Move(5).
            if (grdViewGrid.SelectedRows.Count == 1 && grdViewGrid.SelectedRows[0].Index < grdViewGrid.Rows.Count - 1)
            {
                NewIndex = grdViewGrid.SelectedRows[0].Index + 1;
                if (grdViewGrid.Rows[NewIndex].Level == grdViewGrid.SelectedRows[0].Level)
                {
                    grdViewGrid.SelectedRows[0].Move(NewIndex + 1);
                }
            }
        }

        /// <summary>
        /// Returns a list of the selected list view items
        /// </summary>
        /// <returns>List of the schedule items selected</returns>
        public ArrayList GetSelectedItems()
        {
            return GetSelectedItems(false);
        }

        /// <summary>
        /// Collects the Tag of each selected grid item, skipping items without one. In Pending,
        /// held items are left out unless bflag is true, and m_StatusHold records that one was left
        /// out; other statuses ignore the flag. Example: three Pending items selected, one held,
        /// bflag false: two tags return and StatusHold is true. The parameterless overload passes
        /// false, so actions built on it never receive held work.
        /// </summary>
        public ArrayList GetSelectedItems(bool bflag)
        {
            ArrayList objItems = new ArrayList();
            m_StatusHold = false;
            if (m_eCurrentStatus == Scheduling.AssemblyStatus.Pending)
            {
                foreach (ViewItem item in m_oAdapter.GetSelectedItems())
                {
                    if (item.Tag != null)
                    {
                        if (!item.Tag.Hold || bflag)
                            objItems.Add(item.Tag);
                        else
                            m_StatusHold = true;
                    }
                }
            }
            else
            {
                foreach (ViewItem item in m_oAdapter.GetSelectedItems())
                {
                    if (item.Tag != null)
                        objItems.Add(item.Tag);
                }
            }

            // The warning appears only when held items were skipped and the grid reports no
            // selected rows; callers can still read StatusHold in every case.
            if (m_StatusHold && grdViewGrid.SelectedRows.Count == 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("The selected items are on hold. Please select different items to release. ", "Warning", MessageBoxButtons.OK);
            }

            return objItems;

        }

        /// <summary>
        /// Sets the current view displayed on the control.
        /// </summary>
        /// <param name="currentView">View that is displayed.</param>
        public void SetCurrentView(string currentView)
        {
            SetCurrentView(currentView, true);
        }

        public void SetCurrentView(string currentView, Boolean Status)
        {
            // When Status is false the view name is ignored and the whole status bar is reset to
            // Default, no filter, no sort and zero counts.
            if (Status)
            {
                toolStripDropDownView.Text = "Current View: " + currentView;
                toolStripDropDownView.ToolTipText = "Current View: " + currentView;
            }
            else
            {
                toolStripDropDownView.Text = "Current View: Default";
                toolStripDropDownView.ToolTipText = "Current View: Default";

                toolStripStatusLabelFilter.Text = "Filter: None";
                toolStripStatusLabelFilter.ToolTipText = "Filter: None";

                toolStripStatusLabelSort.Text = "Sort: None";
                toolStripStatusLabelSort.ToolTipText = "Sort: None";

                toolStripStatusLabelSelected.Text = "Selected Items: 0";
                toolStripStatusLabelSelected.ToolTipText = "Selected Items: 0";

                toolStripStatusLabelTotal.Text = "Total Items: 0";
                toolStripStatusLabelTotal.ToolTipText = "Total Items: 0";
            }
        }

        /// <summary>
        /// Sets the focus on the list view items.
        /// </summary>
        public void SetFocusItems()
        {
            grdViewGrid.Focus();
        }

        public IView View
        {
            get
            {
                return m_oView;
            }
        }

        public bool StatusHold
        {
            get
            {
                return m_StatusHold;
            }
        }

        /// <summary>
        /// Set new column sorting to the schedules preference menu.
        /// </summary>
        /// <param name="alColumns">Array list of columns that are currently being displayed.</param>
        public void SaveUserPreferences(ArrayList alColumns)
        {
            // The given list becomes the override sort list and is written for the current
            // schedule and view, replacing any sort stored there before.
            this.m_alSorterObjects = alColumns;
            this.SavePreferences(this.m_alSorterObjects);
        }

        /// <summary>
        /// Returns the sort objects being use to sort the schedules list view objects (this is to allow us to
        /// transport the information between modules.
        /// </summary>
        public ArrayList SorterObjects
        {
            get
            {
                return this.m_alSorterObjects;
            }
        }

        public void SetItems(ArrayList ArrayListItemID)
        {
            // Selects every row whose tag's SequenceID is in the list; ArrayList.Contains compares
            // with Equals, so the list must hold values of the same type as SequenceID.
            m_oAdapter.SelectItems(match => ArrayListItemID.Contains(match.Tag.SequenceID));
        }

        /// <summary>
        /// Set the text of the progress bar item.
        /// </summary>
        /// <param name="Value">Text of progress bar item.</param>
        public void ProgressBar(String Value)
        {
            // The text picks the loading state. Exactly "Searching data  ..." (two spaces, any
            // case) clears the grid and starts loading with "Searching..."; any other text
            // beginning with "Searching" (case-sensitive) starts loading and keeps the rows;
            // anything else ends loading. Either way the text is shown on the view drop-down, so
            // the caller must restore the view name afterwards, as PopulateListViewNew does.
            if (String.Equals(Value, "Searching data  ...", StringComparison.OrdinalIgnoreCase))
            {
                m_oAdapter.Clear();
                m_oAdapter.BeginLoading("Searching...");
            }
            else if (Value.StartsWith("Searching"))
            {
                m_oAdapter.BeginLoading();
            }
            else
            {
                m_oAdapter.EndLoading();
            }

            toolStripDropDownView.Text = Value;
            toolStripDropDownView.ToolTipText = Value;
        }

        #endregion

        #region Private Methods
        /// <summary>
        /// Initialize the components:
        ///		- the context menu
        ///		- the select items pref
        /// </summary>
        private void InitializeControls()
        {
            // Called from Initialize and from EnableMenu; the select-next pass runs second so its
            // visibility of miSelectNext50 wins over SetContextMenu's.
            this.SetContextMenu();
            this.InitializeSelectedItemPref();
        }

        /// <summary>
        /// Initializes the select item preference 
        /// </summary>
        private void InitializeSelectedItemPref()
        {
            // Example: m_nSelectNext of 25 shows "Select Next 25"; a zero count hides that item
            // while Select Next... stays visible so the user can set a count.
            if (m_nSelectNext != 0)
            {
                miSelectNext50.Text = "Select Next " + m_nSelectNext.ToString();
                this.miSelectNext50.Visible = true;
                this.miSelectNext.Visible = true;
            }
            else
            {
                this.miSelectNext50.Visible = false;
                this.miSelectNext.Visible = true;
            }
        }

        public void StartSearch()
        {
            // Unchecking means the next Apply Filter click takes a fresh snapshot of the view
            // before applying the search.
            menuItemSearchFilter.Checked = false;
        }

        /// <summary>
        /// Saves the current state of the control to the local preference file
        /// </summary>
        private void SavePreferences()
        {
            // Passing an empty list means the stored sort columns for this schedule are cleared,
            // so changing the view, the select-next count or the favorites also drops any saved
            // override sort.
            SavePreferences(new ArrayList());
        }

        /// <summary>
        /// Saves the current state of the control to the local preference file
        /// </summary>
        private void SavePreferences(ArrayList alColumns)
        {
            // Writes the select-next count, current view and sort columns for the current schedule
            // under the node for m_eCurrentStatus. Statuses outside the five cases write no node
            // at all. Any exception, including a failed write, is only written to the console, so
            // callers never learn of it.
            try
            {
                // With an existing file the DOM is edited in place, keeping other statuses,
                // schedules and favorites; without one a new document holding only this status's
                // node is written.
                if (File.Exists(m_sPreferenceFile))
                {
                    XmlDocument objXMLDoc = new XmlDocument();
                    objXMLDoc.XmlResolver = null;
                    objXMLDoc.Load(m_sPreferenceFile);
                    // The file is removed before saving because it is kept hidden, and Windows
                    // refuses to open a hidden file for overwrite with FileMode.Create; the loaded
                    // document keeps all content in memory until Save writes it back.
                    File.Delete(m_sPreferenceFile);

                    XmlNode root_node = objXMLDoc.DocumentElement;
                    switch (m_eCurrentStatus)
                    {
                        case Scheduling.AssemblyStatus.Pending:
                            this.SaveCurrentNode(objXMLDoc, root_node, alColumns, "PendingControlView");
                            break;
                        case Scheduling.AssemblyStatus.Batched:
                            this.SaveCurrentNode(objXMLDoc, root_node, alColumns, "BatchedControlView");
                            break;
                        case Scheduling.AssemblyStatus.WIP:
                            this.SaveCurrentNode(objXMLDoc, root_node, alColumns, "WIPControlView");
                            break;
                        case Scheduling.AssemblyStatus.Complete:
                            this.SaveCurrentNode(objXMLDoc, root_node, alColumns, "CompleteControlView");
                            break;
                        case Scheduling.AssemblyStatus.Shipped:
                            this.SaveCurrentNode(objXMLDoc, root_node, alColumns, "AllControlView");
                            break;
                    }

                    objXMLDoc.Save(m_sPreferenceFile);
                    File.SetAttributes(m_sPreferenceFile, FileAttributes.Hidden);
                }
                else
                {

                    // A new file is written with ASCII encoding and indentation, and
                    // BaseSchedulesModulePreferences as its root element.
                    XmlTextWriter postWriter = new XmlTextWriter(m_sPreferenceFile, System.Text.Encoding.ASCII);
                    postWriter.Formatting = Formatting.Indented;
                    postWriter.WriteStartDocument();
                    postWriter.WriteStartElement("BaseSchedulesModulePreferences");

                    switch (m_eCurrentStatus)
                    {
                        case Scheduling.AssemblyStatus.Pending:
                            this.SaveNewNode(postWriter, alColumns, "PendingControlView");
                            break;
                        case Scheduling.AssemblyStatus.Batched:
                            this.SaveNewNode(postWriter, alColumns, "BatchedControlView");
                            break;
                        case Scheduling.AssemblyStatus.WIP:
                            this.SaveNewNode(postWriter, alColumns, "WIPControlView");
                            break;
                        case Scheduling.AssemblyStatus.Complete:
                            this.SaveNewNode(postWriter, alColumns, "CompleteControlView");
                            break;
                        case Scheduling.AssemblyStatus.Shipped:
                            this.SaveNewNode(postWriter, alColumns, "AllControlView");
                            break;
                    }

                    postWriter.WriteEndElement();
                    postWriter.WriteEndDocument();
                    postWriter.Close();

                    // Marked hidden after every write; the delete-then-save sequence in the other
                    // branch and in toolStripMenuItemManage_Click depends on this.
                    File.SetAttributes(m_sPreferenceFile, FileAttributes.Hidden);
                }
            }
            catch (Exception exc)
            {
                Console.WriteLine(exc.Message);
            }
        }

        private void SaveNewNode(XmlTextWriter postWriter, ArrayList alColumns, String nodeName)
        {
            // Writes the status node for a new file: always SelectedItems, and an AssemblyViews
            // entry for the current schedule only when a schedule is loaded. Favorites are never
            // written by this path, even while a favorite is being added.
            postWriter.WriteStartElement(nodeName);

            postWriter.WriteElementString("SelectedItems", m_nSelectNext.ToString());

            if (m_gScheduleID != Guid.Empty.ToString() && m_gScheduleID != "0")
            {
                postWriter.WriteStartElement("AssemblyViews");
                postWriter.WriteStartElement("AssemblyView");
                postWriter.WriteAttributeString("ScheduleID", m_gScheduleID.ToString());
                // m_oView must be set here, since its ID and Name are read without a check.
                postWriter.WriteElementString("id", m_oView.ID.ToString());
                postWriter.WriteElementString("name", m_oView.Name);
                SaveColumnSortOrder(postWriter, alColumns);
                postWriter.WriteEndElement();
                postWriter.WriteEndElement();
            }
            postWriter.WriteEndElement();
        }

        private void SaveCurrentNode(XmlDocument myXmlDocument, XmlNode rootNode, ArrayList alColumns, String nodeName)
        {

            // Finds or creates the status node, stores SelectedItems, then finds or creates the
            // AssemblyView whose ScheduleID attribute equals the current schedule and updates its
            // view id, name and sort orders. Unlike SaveNewNode there is no schedule guard, so an
            // unloaded schedule is stored under the empty GUID text.
            XmlNode currentNode = rootNode.SelectSingleNode(nodeName);
            if (currentNode != null)
            {
                this.SaveSelectedItemsPref(myXmlDocument, currentNode);
            }
            else
            {
                XmlElement newSavedNode = myXmlDocument.CreateElement(nodeName);
                rootNode.AppendChild(newSavedNode);
                currentNode = newSavedNode;
                this.SaveSelectedItemsPref(myXmlDocument, newSavedNode);
            }
            XmlNode currentTypeNode = currentNode.SelectSingleNode("AssemblyViews");
            if (currentTypeNode == null)
            {
                XmlElement newNode = myXmlDocument.CreateElement("AssemblyViews");
                currentNode.AppendChild(newNode);
                currentTypeNode = newNode;
            }

            // The schedule ID is spliced into the XPath inside double quotes, so each schedule has
            // at most one AssemblyView that this query finds and updates.
            string selectQuery = "AssemblyView[@ScheduleID=\"" + m_gScheduleID.ToString() + "\"]";
            XmlNode defaultViewNode = currentTypeNode.SelectSingleNode(selectQuery);

            if (defaultViewNode != null)
            {
                this.SaveColumnSortOrder(myXmlDocument, defaultViewNode, alColumns);
                currentNode = defaultViewNode.SelectSingleNode("id");
                if (currentNode != null)
                {
                    currentNode.InnerXml = m_oView.ID.ToString();
                }
                currentNode = defaultViewNode.SelectSingleNode("name");
                if (currentNode != null)
                {
                    currentNode.InnerXml = m_oView.Name.ToString();
                }
            }
            else
            {
                XmlElement newAssemblyView = myXmlDocument.CreateElement("AssemblyView");
                XmlAttribute newAssemblyViewAttrib;
                newAssemblyViewAttrib = myXmlDocument.CreateAttribute("ScheduleID");
                newAssemblyViewAttrib.Value = m_gScheduleID.ToString();
                newAssemblyView.Attributes.Append(newAssemblyViewAttrib);
                currentTypeNode.AppendChild(newAssemblyView);
                XmlElement newAssemblyViewID = myXmlDocument.CreateElement("id");
                newAssemblyViewID.InnerText = m_oView.ID.ToString();
                newAssemblyView.AppendChild(newAssemblyViewID);
                newAssemblyViewID = myXmlDocument.CreateElement("name");
                newAssemblyViewID.InnerText = m_oView.Name.ToString();
                newAssemblyView.AppendChild(newAssemblyViewID);
                this.SaveColumnSortOrder(myXmlDocument, newAssemblyView, alColumns);
            }

            // Favorites are appended without checking for an existing View with the same ViewID;
            // toolStripMenuItemAddView_Click avoids duplicates by checking the drop-down before
            // setting the flag.
            if (this.m_AddingFavoriteView)
            {
                currentNode = rootNode.SelectSingleNode(nodeName);
                XmlNode favoriteViews = currentNode.SelectSingleNode("FavoriteViews");
                if (favoriteViews == null)
                {
                    // Create a new element node.
                    XmlElement newNode = myXmlDocument.CreateElement("FavoriteViews");
                    currentNode.AppendChild(newNode);
                    favoriteViews = newNode;
                }

                // Given a series of nodes get a group of nodes or siblings
                selectQuery = "Schedules[@ScheduleID=\"" + m_gScheduleID + "\"]";
                XmlNode scheduleNode = favoriteViews.SelectSingleNode(selectQuery);

                if (scheduleNode != null)
                {
                    XmlElement viewNode = myXmlDocument.CreateElement("View");
                    XmlAttribute viewAttrib = myXmlDocument.CreateAttribute("ViewID");
                    viewAttrib.Value = m_oView.ID;
                    viewNode.Attributes.Append(viewAttrib);
                    scheduleNode.AppendChild(viewNode);

                    XmlElement viewNameNode = myXmlDocument.CreateElement("ViewName");
                    viewNameNode.InnerText = m_oView.Name;

                    viewNode.AppendChild(viewNameNode);
                    return;
                }
                else
                {
                    // Create a new element node.
                    XmlElement newNode = myXmlDocument.CreateElement("Schedules");
                    XmlAttribute scheduleAttrib = myXmlDocument.CreateAttribute("ScheduleID");
                    scheduleAttrib.Value = m_gScheduleID;
                    newNode.Attributes.Append(scheduleAttrib);

                    // Create a new element node.
                    XmlElement viewNode = myXmlDocument.CreateElement("View");
                    XmlAttribute viewAttrib = myXmlDocument.CreateAttribute("ViewID");
                    viewAttrib.Value = m_oView.ID;
                    viewNode.Attributes.Append(viewAttrib);
                    newNode.AppendChild(viewNode);

                    XmlElement viewNameNode = myXmlDocument.CreateElement("ViewName");
                    viewNameNode.InnerText = m_oView.Name;

                    viewNode.AppendChild(viewNameNode);
                    favoriteViews.AppendChild(newNode);
                }
            }
        }

        private void SaveSelectedItemsPref(XmlDocument myXmlDocument, XmlNode rootNode)
        {
            // Overwrites the SelectedItems value of the status node or creates it, so the node
            // always holds exactly one count after saving.
            XmlNode currentNode = rootNode.SelectSingleNode("SelectedItems");

            //Resetting the preferences
            if (currentNode != null)
            {
                currentNode.InnerXml = this.m_nSelectNext.ToString();
            }
            else
            {
                XmlElement SelectedItems = myXmlDocument.CreateElement("SelectedItems");
                SelectedItems.InnerText = this.m_nSelectNext.ToString();
                rootNode.AppendChild(SelectedItems);
            }
        }

        private void SaveColumnSortOrder(XmlDocument myXmlDocument, XmlNode rootNode, ArrayList alColumns)
        {
            // Existing sort entries are wiped before writing, so the stored sort always equals the
            // given list; an empty list leaves an empty SortOrders element.
            XmlNode currentNode = rootNode.SelectSingleNode("SortOrders");
            XmlNode sortorderNode = null;
            if (currentNode != null)
            {
                //			Resetting the preferences
                currentNode.InnerXml = "";
            }
            else
            {
                currentNode = myXmlDocument.CreateElement("SortOrders");
                rootNode.AppendChild(currentNode);
            }
            // Each entry writes ColumnNumber, OrderBy and Type in that order, because
            // LoadColumnSortOrder reads the attributes by position. OrderBy is 1 for ascending and
            // 2 for descending; entries of any other type are skipped.
            for (int i = 0; i < alColumns.Count; i++)
            {
                ISortByViewColumn sortByColumn = (ISortByViewColumn)alColumns[i];
                if (sortByColumn is SortByViewColumn)
                {
                    SortByViewColumn sortObject = (SortByViewColumn)sortByColumn;
                    sortorderNode = myXmlDocument.CreateElement("SortOrder");
                    XmlAttribute sortorderAttrib;
                    sortorderAttrib = myXmlDocument.CreateAttribute("ColumnNumber");
                    sortorderAttrib.Value = sortObject.SortField.ToString();
                    sortorderNode.Attributes.Append(sortorderAttrib);

                    sortorderAttrib = myXmlDocument.CreateAttribute("OrderBy");
                    sortorderAttrib.Value = (1).ToString();		//Ascending
                    sortorderNode.Attributes.Append(sortorderAttrib);

                    sortorderAttrib = myXmlDocument.CreateAttribute("Type");
                    sortorderAttrib.Value = sortByColumn.ColumnType.FullName;
                    sortorderNode.Attributes.Append(sortorderAttrib);

                    currentNode.AppendChild(sortorderNode);
                }
                else
                {
                    if (sortByColumn is SortByViewColumnDesc)
                    {
                        SortByViewColumnDesc sortObject = (SortByViewColumnDesc)sortByColumn;
                        sortorderNode = myXmlDocument.CreateElement("SortOrder");
                        XmlAttribute sortorderAttrib;
                        sortorderAttrib = myXmlDocument.CreateAttribute("ColumnNumber");
                        sortorderAttrib.Value = sortObject.SortField.ToString();
                        sortorderNode.Attributes.Append(sortorderAttrib);

                        sortorderAttrib = myXmlDocument.CreateAttribute("OrderBy");
                        sortorderAttrib.Value = (2).ToString();		//Decending
                        sortorderNode.Attributes.Append(sortorderAttrib);

                        sortorderAttrib = myXmlDocument.CreateAttribute("Type");
                        sortorderAttrib.Value = sortByColumn.ColumnType.FullName;
                        sortorderNode.Attributes.Append(sortorderAttrib);

                        currentNode.AppendChild(sortorderNode);
                    }
                }
            }
        }

        /// <summary>
        /// Save the colum sort to the resource file.
        /// </summary>
        private void SaveColumnSortOrder(XmlTextWriter postWriter, ArrayList alColumns)
        {

            // Writer form used for new files. The SortOrder element is opened before the type
            // test, so an entry of neither sort type leaves an empty SortOrder element with no
            // attributes.
            postWriter.WriteStartElement("SortOrders");
            for (int i = 0; i < alColumns.Count; i++)
            {
                postWriter.WriteStartElement("SortOrder");
                ISortByViewColumn sortByColumn = (ISortByViewColumn)alColumns[i];
                if (sortByColumn is SortByViewColumn)
                {
                    SortByViewColumn sortObject = (SortByViewColumn)sortByColumn;
                    postWriter.WriteAttributeString("ColumnNumber", sortObject.SortField.ToString());
                    postWriter.WriteAttributeString("OrderBy", (1).ToString());	//Ascending
                    postWriter.WriteAttributeString("Type", sortObject.ColumnType.FullName);
                }
                else
                {
                    if (sortByColumn is SortByViewColumnDesc)
                    {
                        SortByViewColumnDesc sortObject = (SortByViewColumnDesc)sortByColumn;
                        postWriter.WriteAttributeString("ColumnNumber", sortObject.SortField.ToString());
                        postWriter.WriteAttributeString("OrderBy", (2).ToString()); //Decending
                        postWriter.WriteAttributeString("Type", sortObject.ColumnType.FullName);
                    }
                }
                postWriter.WriteEndElement();
            }
            postWriter.WriteEndElement();
        }

        /// <summary>
        /// Loads the colum sort from the resource file.
        /// </summary>
        private void LoadColumnSortOrder(XmlNode viewNode)
        {
            // The override list is replaced on every load, so a view without a SortOrders element
            // ends with no override sort.
            m_alSorterObjects = new ArrayList();

            XmlNode sortNode = viewNode.SelectSingleNode("SortOrders");
            ArrayList alColumns = m_alSorterObjects;
            if (sortNode != null)
            {
                for (int i = 0; i < sortNode.ChildNodes.Count; i++)
                {
                    XmlNode columnNode = sortNode.ChildNodes[i];
                    int columnNumber = int.Parse(this.GetAttrValue(columnNode, 0));
                    // OrderBy is parsed and cast to SortOrder; the 1 and 2 that the save methods
                    // write match Ascending and Descending here, and other values are read but add
                    // nothing. Example: ColumnNumber="3" OrderBy="2" adds a descending sorter for
                    // column 3. A non-numeric attribute throws, which LoadPreferences catches by
                    // falling back to the default view.
                    SortOrder sortOrder = (SortOrder)int.Parse(this.GetAttrValue(columnNode, 1));
                    System.Type columnType = ZALDETIA.View.ViewField.GetColumnTypeFromString(this.GetAttrValue(columnNode, 2));
                    if (sortOrder == SortOrder.Ascending)
                    {
                        SortByViewColumn sortAscObject = new SortByViewColumn(columnNumber, columnType);
                        alColumns.Add(sortAscObject);
                    }
                    else
                        if (sortOrder == SortOrder.Descending)
                    {
                        SortByViewColumnDesc sortAscObject = new SortByViewColumnDesc(columnNumber, columnType);
                        alColumns.Add(sortAscObject);
                    }
                }
            }
            // Sorts are applied to m_oView, so the saved view must already be set, as
            // LoadCurrentNode does by calling SetView first.
            if (alColumns.Count > 0)
            {
                m_oView.AddSortColumns(alColumns);
            }
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            // Reads an attribute by position, not by name; XmlNamedNodeMap.Item returns null past
            // the last attribute, so reading Value then throws.
            XmlNamedNodeMap attrList = node.Attributes;
            return attrList.Item(Count).Value;
        }

        /// <summary>
        /// Gets saved information from local resource file to reinitialize the 
        /// control to the previous state
        /// </summary>
        private void LoadPreferences(bool loadDefaultPref)
        {
            // Passes true, so the saved view name is shown on the drop-down.
            LoadPreferences(loadDefaultPref, true);
        }

        /// <summary>
        /// Gets saved information from local resource file to reinitialize the 
        /// control to the previous state
        /// </summary>
        private void LoadPreferences(bool loadDefaultPref, Boolean Status)
        {
            // Reads the node for m_eCurrentStatus, restores the saved view and sort for the
            // current schedule, rebuilds favorites and reads the select-next count. Any XML or
            // parse error, or no view found, falls back to the default. With no file, defaults
            // load only when loadDefaultPref is true, so GetViewPreference, which passes false
            // after nulling m_oView, gets null then.
            if (File.Exists(m_sPreferenceFile))
            {
                XmlNode viewNode;
                try
                {
                    XmlTextReader postReader = new XmlTextReader(m_sPreferenceFile);
                    postReader.XmlResolver = null;
                    XmlDocument postDocument = new XmlDocument();
                    postDocument.Load(postReader);

                    XmlNode rootNode = postDocument.DocumentElement;

                    switch (m_eCurrentStatus)
                    {
                        case Scheduling.AssemblyStatus.Pending:
                            viewNode = rootNode.SelectSingleNode("PendingControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNode(viewNode, Status);
                                // SelectedItems is read after LoadCurrentNode, so the select-next
                                // count is restored even when no saved view applies; Shipped reads
                                // the AllControlView node.
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.Batched:
                            viewNode = rootNode.SelectSingleNode("BatchedControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNode(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.WIP:
                            viewNode = rootNode.SelectSingleNode("WIPControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNode(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.Complete:
                            viewNode = rootNode.SelectSingleNode("CompleteControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNode(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.Shipped:
                            viewNode = rootNode.SelectSingleNode("AllControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNode(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                    }

                    postReader.Close();
                    postReader = null;
                    postDocument = null;

                    // m_oView is only set by LoadCurrentNode when the schedule has a saved,
                    // non-empty view ID; otherwise the built-in default fills it here.
                    if (this.m_oView == null)
                    {
                        this.LoadDefaultPreferences();
                    }
                }
                catch (Exception exc)
                {
                    Console.WriteLine(exc.Message);
                    // A damaged file is left on disk untouched; only the view falls back, so the
                    // next save rewrites this status's node inside the same document.
                    this.LoadDefaultPreferences();
                }
            }
            else
            {
                if (loadDefaultPref)
                {
                    this.LoadDefaultPreferences();
                    return;
                }
            }

        }

        /// <summary>
        /// Gets saved information from local resource file to reinitialize the 
        /// control to the previous state
        /// </summary>
        private void LoadPreferencesRelatedSchedule(bool loadDefaultPref, Boolean Status)
        {
            // Same flow as LoadPreferences, but the view comes from
            // LoadCurrentNodeRelatedSchedule, which leaves the favorites drop-down as it is.
            if (File.Exists(m_sPreferenceFile))
            {
                XmlNode viewNode;
                try
                {
                    XmlTextReader postReader = new XmlTextReader(m_sPreferenceFile);
                    postReader.XmlResolver = null;
                    XmlDocument postDocument = new XmlDocument();
                    postDocument.Load(postReader);

                    XmlNode rootNode = postDocument.DocumentElement;

                    switch (m_eCurrentStatus)
                    {
                        case Scheduling.AssemblyStatus.Pending:
                            viewNode = rootNode.SelectSingleNode("PendingControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNodeRelatedSchedule(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.Batched:
                            viewNode = rootNode.SelectSingleNode("BatchedControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNodeRelatedSchedule(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.WIP:
                            viewNode = rootNode.SelectSingleNode("WIPControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNodeRelatedSchedule(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.Complete:
                            viewNode = rootNode.SelectSingleNode("CompleteControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNodeRelatedSchedule(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                        case Scheduling.AssemblyStatus.Shipped:
                            viewNode = rootNode.SelectSingleNode("AllControlView");
                            if (viewNode != null)
                            {
                                this.LoadCurrentNodeRelatedSchedule(viewNode, Status);
                                XmlNode nextSelectedItems = viewNode.SelectSingleNode("SelectedItems");
                                if (nextSelectedItems != null)
                                    this.m_nSelectNext = int.Parse(nextSelectedItems.InnerText);
                            }
                            break;
                    }

                    postReader.Close();
                    postReader = null;
                    postDocument = null;

                    if (this.m_oView == null)
                    {
                        this.LoadDefaultPreferences();
                    }
                }
                catch (Exception exc)
                {
                    Console.WriteLine(exc.Message);
                    this.LoadDefaultPreferences();
                }
            }
            else
            {
                if (loadDefaultPref)
                {
                    this.LoadDefaultPreferences();
                    return;
                }
            }
        }

        /// <summary>
        /// Loads the selected, status and refresh information stored for that specific control
        /// </summary>
        /// <param name="viewNode">
        /// Current xml preference node
        /// </param>
        private void LoadCurrentNode(XmlNode viewNode, Boolean Status)
        {
            // Applies the AssemblyView saved for the current schedule: SetView first, then the
            // sort columns, which are added to that view. A stored id of the empty GUID text or
            // "0" leaves m_oView untouched, so the caller's default applies.
            XmlNode currentNode = viewNode.SelectSingleNode("AssemblyViews");
            if (currentNode != null)
            {
                // With no schedule loaded, this returns before the favorites are rebuilt, but only
                // when the status node has an AssemblyViews element; otherwise the favorites part
                // below still runs.
                if (m_gScheduleID == Guid.Empty.ToString() || m_gScheduleID == "0")
                {
                    return;
                }
                // Given a series of nodes get a group of nodes or siblings
                String selectQuery = "AssemblyView[@ScheduleID=\"" + m_gScheduleID.ToString() + "\"]";
                currentNode = currentNode.SelectSingleNode(selectQuery);
                if (currentNode != null)
                {
                    XmlNode defaultViewIDNode = currentNode.SelectSingleNode("id");
                    string defaultViewID = defaultViewIDNode.InnerText;
                    if (defaultViewID != Guid.Empty.ToString() && defaultViewID != "0")
                    {
                        XmlNode defaultViewNameNode = currentNode.SelectSingleNode("name");
                        String defaultViewName = defaultViewNameNode.InnerText;
                        this.SetView(defaultViewID, Status);
                        this.LoadColumnSortOrder(currentNode);
                    }
                }
            }

            //Favorites
            List<ToolStripMenuItem> Items = new List<ToolStripMenuItem>();
            // Old favorite entries are removed: each item whose exact type is ToolStripMenuItem,
            // except the three fixed entries matched by their designer text. Changing those texts
            // would make the fixed items vanish here. They are gathered first because removing
            // from DropDownItems while enumerating it would break the loop; separators are another
            // type and stay.
            foreach (ToolStripItem tsi in toolStripDropDownView.DropDownItems)
            {
                if (typeof(ToolStripMenuItem) == tsi.GetType()
                    && (tsi.Text != "Add Current View to Favorites" && tsi.Text != "Manage Favorites..." && tsi.Text != "Change Current View..."))
                {
                    Items.Add((ToolStripMenuItem)tsi);
                }
            }
            foreach (ToolStripMenuItem item in Items)
            {
                toolStripDropDownView.DropDownItems.Remove(item);
            }

            // Favorites are stored per schedule as FavoriteViews, then Schedules with a ScheduleID
            // attribute, then View elements carrying a ViewID attribute and a ViewName child.
            currentNode = viewNode.SelectSingleNode("FavoriteViews");
            if (currentNode != null)
            {
                if (m_gScheduleID != Guid.Empty.ToString() && m_gScheduleID != "0")
                {
                    // Given a series of nodes get a group of nodes or siblings
                    String selectQuery = "Schedules[@ScheduleID=\"" + m_gScheduleID.ToString() + "\"]";
                    currentNode = currentNode.SelectSingleNode(selectQuery);
                    if (currentNode != null)
                    {
                        XmlNodeList viewNodes = currentNode.SelectNodes("View");
                        foreach (XmlNode node in viewNodes)
                        {
                            XmlAttribute viewAttrib = node.Attributes["ViewID"];
                            string viewID = viewAttrib.Value;

                            XmlNode viewNameNode = node.SelectSingleNode("ViewName");
                            string viewName = viewNameNode.InnerText;

                            // The Tag holds the view ID; mnuViewFavorite_Click loads the view from
                            // it and toolStripMenuItemAddView_Click uses it to avoid adding a
                            // duplicate.
                            ToolStripMenuItem newMenuItem = new ToolStripMenuItem(viewName);
                            newMenuItem.Tag = viewID;
                            newMenuItem.Click += new EventHandler(this.mnuViewFavorite_Click);
                            toolStripDropDownView.DropDownItems.AddRange(new ToolStripItem[] { newMenuItem });
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Loads the selected, status and refresh information stored for that specific control
        /// for the related schedule
        /// </summary>
        /// <param name="viewNode">
        /// Current xml preference node
        /// </param>
        private void LoadCurrentNodeRelatedSchedule(XmlNode viewNode, Boolean Status)
        {
            // Applies the saved view and sort for the current schedule exactly as LoadCurrentNode
            // does, but skips schedules with no ID without returning early and never touches the
            // favorites menu.
            XmlNode currentNode = viewNode.SelectSingleNode("AssemblyViews");
            if (currentNode != null)
            {
                if (m_gScheduleID != Guid.Empty.ToString() && m_gScheduleID != "0")
                {
                    // Given a series of nodes get a group of nodes or siblings
                    String selectQuery = "AssemblyView[@ScheduleID=\"" + m_gScheduleID.ToString() + "\"]";
                    currentNode = currentNode.SelectSingleNode(selectQuery);
                    if (currentNode != null)
                    {
                        XmlNode defaultViewIDNode = currentNode.SelectSingleNode("id");
                        string defaultViewID = defaultViewIDNode.InnerText;
                        if (defaultViewID != Guid.Empty.ToString() && defaultViewID != "0")
                        {
                            XmlNode defaultViewNameNode = currentNode.SelectSingleNode("name");
                            String defaultViewName = defaultViewNameNode.InnerText;
                            this.SetViewRelatedSchedule(defaultViewID, Status);
                            this.LoadColumnSortOrder(currentNode);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// This option will load the default preferences for the current control to be setted up
        /// </summary>
        private void LoadDefaultPreferences()
        {
            // The WorkOrder view type gets the default work-order view and every other type the
            // default assembly view. The schema flag comes from the data access object's
            // configuration, whereas mnuViewFavorite_Click reads it from
            // m_schedulerConfigurationObject and tests for Assembly instead.
            if (m_eViewType == ViewTypes.WorkOrder)
            {
                this.m_oView = WorkOrderView.GenerateDefaultView(this.m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema);
            }
            else
            {
                this.m_oView = AssemblyView.GenerateDefaultView(this.m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema);
            }
        }

        private void SetView(string viewID)
        {
            SetView(viewID, true);
        }
        private void SetView(string viewID, Boolean Status)
        {
            // GetView must return a view, since its Name is read at once; Status passes through to
            // SetCurrentView, where false resets the status bar instead of showing the name.
            this.m_oView = m_oDataAccess.GetView(viewID);
            this.SetCurrentView(this.m_oView.Name, Status);
        }
        private void SetViewRelatedSchedule(string viewID, Boolean Status)
        {
            // Same steps as SetView; kept apart so the related-schedule loading path calls its own
            // method.
            this.m_oView = m_oDataAccess.GetView(viewID);
            this.SetCurrentView(this.m_oView.Name, Status);
        }
        /// <summary>
        /// Set the count of the list view control.
        /// </summary>
        private void UpdateCount()
        {
            // The total comes from the view's Paging.ItemCount rather than from the rows on the
            // grid, while the selected count comes from the adapter; both need m_oView and
            // m_oAdapter to be set.
            toolStripStatusLabelTotal.Text = "Total Items: " + this.m_oView.Paging.ItemCount.ToString();
            toolStripStatusLabelTotal.ToolTipText = "Total Items: " + this.m_oView.Paging.ItemCount.ToString();
            int i = m_oAdapter.GetSelectedItems().Count;
            toolStripStatusLabelSelected.Text = "Selected Items: " + i;
            toolStripStatusLabelSelected.ToolTipText = "Selected Items: " + i;
        }

        private void SelectNextItems(int totalItems)
        {
            // The adapter decides which rows follow the current selection; the count is the stored
            // m_nSelectNext.
            m_oAdapter.SelectNext(totalItems);
        }

        /// <summary>
        /// Sets the context menu on the right click depending on the current status 
        /// of the schedules display.
        /// </summary>
        private void SetContextMenu()
        {
            // Lays out the menu for the current status and source type. Pending shows the date,
            // purchased-parts and edit actions; WIP adds bin location, move-to-pending and
            // scan-complete; every other status keeps only view and selection entries. It runs on
            // each menu opening, so it undoes earlier visibility changes.
            this.miSelectNext.Visible = true;
            this.miSelectNext50.Visible = true;
            if (this.m_eCurrentStatus == Scheduling.AssemblyStatus.Pending)
            {
                this.menuItemChangeCompletionDate.Visible = true;
                this.menuItemChangeLoadDate.Visible = true;
                this.menuItemChangePlanShipDate.Visible = true;
                // A null m_SourceType, before DisableMenu or EnableMenu was ever called, matches
                // neither branch, so these items keep the visibility they had.
                if (m_SourceType == "Child")
                {
                    this.miChangeStart.Visible = true;
                    this.miMarkAsRush.Visible = true;
                }
                else if (m_SourceType == "Parent")
                {
                    this.miChangeStart.Visible = false;
                    this.miMarkAsRush.Visible = false;
                }
                this.miPurchasedParts.Visible = true;
                this.miSetBinLocation.Visible = false;
                this.miMoveToPending.Visible = false;
                this.miMarkScanComplete.Visible = false;
                this.miUpdateWorkcenterStatus.Visible = false;
                this.menuItem1.Visible = true;
                this.miChangeCurrentView.Visible = true;
                this.menuItem2.Visible = true;
                this.miSelectAll.Visible = true;
                this.miDeselectAll.Visible = true;
                if (m_SourceType == "Child")
                {
                    this.menuItemMove.Visible = true;
                    this.menuItemRemove.Visible = true;
                    this.menuItemAdd.Visible = true;
                    this.menuItemHold.Visible = true;
                    this.menuItemUnHold.Visible = true;
                }
                else if (m_SourceType == "Parent")
                {
                    this.menuItemMove.Visible = false;
                    this.menuItemRemove.Visible = false;
                    this.menuItemAdd.Visible = false;
                    this.menuItemHold.Visible = false;
                    this.menuItemUnHold.Visible = false;
                }
                // Load Balance and Boneyard follow the configuration only in Pending; other
                // statuses always hide them.
                this.miLoadBalance.Visible = m_schedulerConfigurationObject.LoadBalancing;
                this.tsmnuBoneyardMatch.Visible = m_schedulerConfigurationObject.Boneyard;
            }
            else
            {
                if (this.m_eCurrentStatus == Scheduling.AssemblyStatus.WIP)
                {
                    this.menuItemChangeCompletionDate.Visible = true;
                    this.menuItemChangeLoadDate.Visible = true;
                    this.menuItemChangePlanShipDate.Visible = true;
                    this.miChangeStart.Visible = false;
                    if (m_SourceType == "Child")
                    {
                        this.miMarkAsRush.Visible = true;
                    }
                    else if (m_SourceType == "Parent")
                    {
                        this.miMarkAsRush.Visible = false;
                    }
                    this.miPurchasedParts.Visible = false;
                    if (m_SourceType == "Child")
                    {
                        this.miSetBinLocation.Visible = true;
                        this.miMoveToPending.Visible = true;
                    }
                    else if (m_SourceType == "Parent")
                    {
                        this.miSetBinLocation.Visible = false;
                        this.miMoveToPending.Visible = false;
                    }
                    this.miMarkScanComplete.Visible = true;
                    this.miUpdateWorkcenterStatus.Visible = false;
                    this.menuItem1.Visible = true;
                    this.miChangeCurrentView.Visible = true;
                    this.menuItem2.Visible = true;
                    this.miSelectAll.Visible = true;
                    this.miDeselectAll.Visible = true;
                    this.menuItemMove.Visible = false;
                    this.menuItemRemove.Visible = false;
                    this.menuItemAdd.Visible = false;
                    this.menuItemHold.Visible = false;
                    this.menuItemUnHold.Visible = false;
                    this.miLoadBalance.Visible = false;
                    this.tsmnuBoneyardMatch.Visible = false;
                }
                else
                {
                    // Batched, Complete, Shipped and any other status land here: only Change
                    // Current View, the second separator and Select All or Deselect All remain
                    // from this set.
                    this.menuItemChangeCompletionDate.Visible = false;
                    this.menuItemChangeLoadDate.Visible = false;
                    this.menuItemChangePlanShipDate.Visible = false;
                    this.miChangeStart.Visible = false;
                    this.miMarkAsRush.Visible = false;
                    this.miPurchasedParts.Visible = false;
                    this.miSetBinLocation.Visible = false;
                    this.miMoveToPending.Visible = false;
                    this.miMarkScanComplete.Visible = false;
                    this.miUpdateWorkcenterStatus.Visible = false;
                    this.menuItem1.Visible = false;
                    this.miChangeCurrentView.Visible = true;
                    this.menuItem2.Visible = true;
                    this.miSelectAll.Visible = true;
                    this.miDeselectAll.Visible = true;
                    this.menuItemMove.Visible = false;
                    this.menuItemRemove.Visible = false;
                    this.menuItemAdd.Visible = false;
                    this.menuItemHold.Visible = false;
                    this.menuItemUnHold.Visible = false;
                    this.miLoadBalance.Visible = false;
                    this.tsmnuBoneyardMatch.Visible = false;
                }
            }
        }
        private void SetUserSecurity()
        {
            // The first call applies the flags as they stand, all false on a first run, so with no
            // application object every guarded item ends disabled; the second call applies the
            // rights just read.
            this.SetSecurityToControl();

            if (this.m_clsAppObject != null)
            {
                this.m_bChangeStart = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchChgStDate");
                this.m_bItemChangeCompletionDate = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchChgCompDate");
                this.m_bMarkAsRush = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchMrkRush");
                this.m_bSetBinLocation = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchSetBinLoc");
                this.m_bMoveToPending = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchRollBackWIPToPending");
                this.m_bMarkScanComplete = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchMrkScanComp");
                this.m_bViewEditFilter = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPViewEdit");
                this.m_bViewApplyFilter = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPViewApplyFilter");
                // Either the view or the edit work order right enables the edit item; the flag is
                // only ever set, never cleared, by this method.
                if (BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPViewWO") || BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPEditWO"))
                {
                    this.m_bItemEditWO = true;
                }
                this.m_bItemMove = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchMoveSch");
                this.m_bItemAdd = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchAddSch");
                this.m_bItemRemove = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchRemoveSch");
                this.m_bItemChangeView = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchChgCurVw");
                this.m_bWorkOrderNumber = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPTrackSearchWO");
                this.m_bSequenceNumber = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPTrackSearchSeqNumber");
                this.m_bChangePlanShipDate = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchChgPlanShipDate");
                this.m_bSetToHold = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchSetWorkordersToHold");
                // Load Balance is always allowed when an application object exists; whether it
                // appears still depends on the configuration in SetContextMenu.
                this.m_bLoadBalance = true;
            }

            this.SetSecurityToControl();
        }

        private void SetSecurityToControl()
        {
            this.miChangeStart.Enabled = this.m_bChangeStart;
            this.menuItemChangeCompletionDate.Enabled = this.m_bItemChangeCompletionDate;
            this.miMarkAsRush.Enabled = this.m_bMarkAsRush;
            this.miSetBinLocation.Enabled = this.m_bSetBinLocation;
            this.miMoveToPending.Enabled = this.m_bMoveToPending;
            this.miMarkScanComplete.Enabled = this.m_bMarkScanComplete;
            this.menuItemEditWorkOrder.Enabled = this.m_bItemEditWO;
            this.menuItemMove.Enabled = this.m_bItemMove;
            this.menuItemAdd.Enabled = this.m_bItemAdd;
            this.menuItemRemove.Enabled = this.m_bItemRemove;
            // Enabled if either tracking search right is held; menuItemViewOrder_Click checks the
            // specific right against the selected item's tag.
            this.menuItemViewOrder.Enabled = (this.m_bWorkOrderNumber || this.m_bSequenceNumber);
            this.miChangeCurrentView.Enabled = this.m_bItemChangeView;
            // Requires the edit right and a view whose name is not "default" in any case; m_oView
            // must already be loaded. The Opening handler recomputes this with an additional
            // per-user check on the view.
            this.menuItemEditFilter.Enabled = (this.m_bViewEditFilter && this.m_oView.Name.ToString().ToLower() != "Default".ToLower());
            this.menuItemSearchFilter.Enabled = this.m_bViewApplyFilter;
            this.menuItemChangePlanShipDate.Enabled = this.m_bChangePlanShipDate;
            this.menuItemHold.Enabled = m_bSetToHold;
            this.menuItemUnHold.Enabled = m_bSetToHold;
            this.miLoadBalance.Enabled = this.m_bLoadBalance;
        }

        #region Populate Listview

        private void PopulateListViewNew(bool CreateDummy, int PageNumber)
        {
            // Neither progress text starts with "Searching", so both calls end the adapter's
            // loading state; the second leaves the view name on the drop-down after the page
            // loads.
            this.ProgressBar("Processing data page " + PageNumber.ToString());
            this.m_oAdapter.LoadDataPage(this.m_oView, PageNumber);
            this.ProgressBar("Current View: " + this.m_oView.Name);

            this.UpdateCount();

            // Only when CreateDummy is true are the sort and filter labels rebuilt; the counts
            // above are refreshed on every page.
            if (CreateDummy)
            {
                string strFilters = String.Empty;
                string strSorts = String.Empty;
                bool blnSortFromColumnHeader = false;
                // An override sort lists the field of each sorter in order. Example: sorters
                // ascending on 0 and descending on 2 over fields A, B, C show "A, C" marked
                // overridden. Sorters whose index is past the last field are skipped, and any
                // sorter that is not SortByViewColumn is cast to SortByViewColumnDesc.
                if (m_alSorterObjects.Count > 0)
                {
                    blnSortFromColumnHeader = true;
                    menuItemClearOverridenSort.Enabled = true;
                    foreach (IComparer i in m_alSorterObjects)
                    {
                        if (i is SortByViewColumn)
                        {
                            if (((ZALDETIA.View.SortByViewColumn)(i)).SortField <= m_oView.Fields.Count - 1)
                            {
                                if (strSorts != string.Empty)
                                {
                                    strSorts = strSorts + ", " + m_oView.Fields[((ZALDETIA.View.SortByViewColumn)(i)).SortField].ToString();
                                }
                                else
                                {
                                    strSorts = strSorts + m_oView.Fields[((ZALDETIA.View.SortByViewColumn)(i)).SortField].ToString();
                                }
                            }
                        }
                        else
                        {
                            if (((ZALDETIA.View.SortByViewColumnDesc)(i)).SortField <= m_oView.Fields.Count - 1)
                            {
                                if (strSorts != string.Empty)
                                {
                                    strSorts = strSorts + ", " + m_oView.Fields[((ZALDETIA.View.SortByViewColumnDesc)(i)).SortField].ToString();
                                }
                                else
                                {
                                    strSorts = strSorts + m_oView.Fields[((ZALDETIA.View.SortByViewColumnDesc)(i)).SortField].ToString();
                                }
                            }
                        }
                    }
                }

                else
                {
                    // Without an override the view's default sort is shown, and Clear Overridden
                    // Sort is disabled since nothing is overridden.
                    menuItemClearOverridenSort.Enabled = false;
                    if (((ZALDETIA.View.BaseView)m_oView).DefaultSortFields.Count > 0)
                    {
                        // Arrays are sized by DefaultSortFields.Count and filled from fields whose
                        // DefaultSortIndex is zero or more, so the two counts must agree for the
                        // arrays to be filled exactly.
                        string[] sarray = new string[((ZALDETIA.View.BaseView)m_oView).DefaultSortFields.Count];
                        int[] iarray = new int[((ZALDETIA.View.BaseView)m_oView).DefaultSortFields.Count];
                        int j = 0;
                        foreach (ViewField field in m_oView.Fields)
                        {
                            if (field.DefaultSortIndex >= 0)
                            {
                                iarray[j] = field.DefaultSortIndex;
                                sarray[j] = field.Name;
                                j++;
                            }
                        }

                        // sort the default sort order and names --- bubble sort
                        for (int k = iarray.Length - 1; k > 0; k--)
                        {
                            // Bubble sort on the default indexes, moving names in step. Example: A
                            // with index 2 and C with index 0 give iarray [2,0] and sarray [A,C],
                            // swapped to [0,2] and [C,A], so the label reads "C, A".
                            string tempString = "";
                            int tempInt = 0;
                            for (int m = 0; m < k; m++)
                            {
                                if (iarray[m] > iarray[m + 1])
                                {
                                    tempInt = iarray[m + 1];
                                    iarray[m + 1] = iarray[m];
                                    iarray[m] = tempInt;

                                    tempString = sarray[m + 1];
                                    sarray[m + 1] = sarray[m];
                                    sarray[m] = tempString;
                                }
                            }
                        }

                        // compose the string
                        for (int p = 0; p < sarray.Length; p++)
                        {
                            if (strSorts != string.Empty)
                            {
                                strSorts = strSorts + ", " + sarray[p];
                            }
                            else
                            {
                                strSorts = strSorts + sarray[p];
                            }
                        }
                    }
                    else
                    {
                        strSorts = "None";
                    }
                }

                // Builds one bracketed group per filtered field, joined by the later field's
                // operand in upper case. Example: Status with filter "= 'Open'" then Qty with ">
                // 5" and operand And gives "(Status = 'Open' ) AND (Qty > 5 )".
                foreach (ViewField viewfield in m_oView.Fields)
                {
                    if (viewfield.Filters.Count > 0)
                    {
                        if (strFilters.Length > 0)
                        {
                            strFilters = strFilters + " " + viewfield.FilterOperand.ToString().ToUpper() + " ";
                        }

                        strFilters += "(";

                        strFilters += viewfield.Name + " ";

                        foreach (string strFilter in viewfield.Filters)
                        {
                            strFilters += strFilter.Trim() + " ";
                        }

                        strFilters += ")";
                    }
                }

                if (strFilters != string.Empty)
                {
                    toolStripStatusLabelFilter.Text = "Filter: " + strFilters;
                    toolStripStatusLabelFilter.ToolTipText = "Filter: " + strFilters;
                }
                else
                {
                    toolStripStatusLabelFilter.Text = "Filter: None";
                    toolStripStatusLabelFilter.ToolTipText = "Filter: None";
                }

                // The default branch always yields text or "None", so the sort label is kept as it
                // was only when every override sorter pointed past the last field.
                if (strSorts != string.Empty)
                {
                    SetStatusSort(strSorts, blnSortFromColumnHeader);
                }
            }
        }

        private void SetStatusSort(string sSorts, bool bIsSortOverriden)
        {
            // The overridden marker tells the user a header or saved sort replaces the view's
            // default; header sorts pass true through grdViewGrid_AfterContentsSorted.
            if (bIsSortOverriden)
            {
                toolStripStatusLabelSort.Text = "Sort [overridden]: " + sSorts;
                toolStripStatusLabelSort.ToolTipText = "Sort [overridden]: " + sSorts;
            }
            else
            {
                toolStripStatusLabelSort.Text = "Sort: " + sSorts;
                toolStripStatusLabelSort.ToolTipText = "Sort: " + sSorts;
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// Designer-built layout: the context menu items in display order with their click
        /// handlers, the view drop-down holding three fixed entries and a separator after which
        /// LoadCurrentNode appends favorites, the status bar labels, and the grid with multi-row
        /// selection that uses ContextMenuStrip1. The menu's Opening event runs
        /// ContextMenuStrip1_Opening, which sets per-status visibility each time.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseListViewControl));
            this.columnHeaderWONumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAssNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAssName = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderQuantity = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderStartDate = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderShift = new System.Windows.Forms.ColumnHeader();
            this.ContextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miChangeStart = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemChangeCompletionDate = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemChangeLoadDate = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemChangePlanShipDate = new System.Windows.Forms.ToolStripMenuItem();
            this.miMarkAsRush = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemHold = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemUnHold = new System.Windows.Forms.ToolStripMenuItem();
            this.miPurchasedParts = new System.Windows.Forms.ToolStripMenuItem();
            this.miSetBinLocation = new System.Windows.Forms.ToolStripMenuItem();
            this.miMoveToPending = new System.Windows.Forms.ToolStripMenuItem();
            this.miMarkScanComplete = new System.Windows.Forms.ToolStripMenuItem();
            this.miUpdateWorkcenterStatus = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemEditFilter = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemEditWorkOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemViewEditWorkOrderComment = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemSearchFilter = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemViewOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemMove = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemSort = new System.Windows.Forms.ToolStripMenuItem();
            this.miLoadBalance = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemClearOverridenSort = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.miChangeCurrentView = new System.Windows.Forms.ToolStripMenuItem();
            this.miManageFavorites = new System.Windows.Forms.ToolStripMenuItem();
            this.miAddToFavorites = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItem2 = new System.Windows.Forms.ToolStripSeparator();
            this.miSelectNext = new System.Windows.Forms.ToolStripMenuItem();
            this.miSelectNext50 = new System.Windows.Forms.ToolStripMenuItem();
            this.miSelectAll = new System.Windows.Forms.ToolStripMenuItem();
            this.miDeselectAll = new System.Windows.Forms.ToolStripMenuItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.statusStripSchedule = new System.Windows.Forms.StatusStrip();
            this.toolStripDropDownView = new System.Windows.Forms.ToolStripDropDownButton();
            this.toolStripMenuItemAddView = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemManage = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItemChangeCurrent = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripStatusLabelSort = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelFilter = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSelected = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelTotal = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
            this.tsmnuBoneyardMatch = new System.Windows.Forms.ToolStripMenuItem();
            this.groupGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.groupGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.groupGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.grdViewGrid = new DorroTo.GroupGrid.GroupGridControl("YOUR_GRID_LICENSE_KEY");
            this.ContextMenuStrip1.SuspendLayout();
            this.statusStripSchedule.SuspendLayout();
            this.toolStripContainer1.BottomToolStripPanel.SuspendLayout();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdViewGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // columnHeaderWONumber
            // 
            this.columnHeaderWONumber.Text = "WorkOrder#";
            this.columnHeaderWONumber.Width = 100;
            // 
            // columnHeaderAssNumber
            // 
            this.columnHeaderAssNumber.Text = "Assembly#";
            this.columnHeaderAssNumber.Width = 80;
            // 
            // columnHeaderAssName
            // 
            this.columnHeaderAssName.Text = "Assembly Name";
            this.columnHeaderAssName.Width = 100;
            // 
            // columnHeaderQuantity
            // 
            this.columnHeaderQuantity.Text = "Quantity";
            // 
            // columnHeaderStartDate
            // 
            this.columnHeaderStartDate.Text = "Start Date";
            this.columnHeaderStartDate.Width = 80;
            // 
            // columnHeaderShift
            // 
            this.columnHeaderShift.Text = "Shift";
            // 
            // ContextMenuStrip1
            // 
            this.ContextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miChangeStart,
            this.menuItemChangeCompletionDate,
            this.menuItemChangeLoadDate,
            this.menuItemChangePlanShipDate,
            this.miMarkAsRush,
            this.menuItemHold,
            this.menuItemUnHold,
            this.miPurchasedParts,
            this.miSetBinLocation,
            this.miMoveToPending,
            this.miMarkScanComplete,
            this.miUpdateWorkcenterStatus,
            this.menuItemEditFilter,
            this.menuItemEditWorkOrder,
            this.menuItemViewEditWorkOrderComment,
            this.tsmnuBoneyardMatch,
            this.menuItemSearchFilter,
            this.menuItemViewOrder,
            this.menuItemMove,
            this.menuItemRemove,
            this.menuItemAdd,
            this.menuItemSort,
            this.miLoadBalance,
            this.menuItemClearOverridenSort,
            this.menuItem1,
            this.miChangeCurrentView,
            this.miManageFavorites,
            this.miAddToFavorites,
            this.menuItem2,
            this.miSelectNext,
            this.miSelectNext50,
            this.miSelectAll,
            this.miDeselectAll});
            this.ContextMenuStrip1.Name = "ContextMenuStrip1";
            this.ContextMenuStrip1.Size = new System.Drawing.Size(255, 676);
            this.ContextMenuStrip1.Opened += new System.EventHandler(this.ContextMenuStrip1_Popup);
            this.ContextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.ContextMenuStrip1_Opening);
            // 
            // miChangeStart
            // 
            this.miChangeStart.MergeIndex = 0;
            this.miChangeStart.Name = "miChangeStart";
            this.miChangeStart.Size = new System.Drawing.Size(251, 22);
            this.miChangeStart.Text = "Change Start...";
            this.miChangeStart.Visible = false;
            this.miChangeStart.Click += new System.EventHandler(this.miChangeStart_Click);
            // 
            // menuItemChangeCompletionDate
            // 
            this.menuItemChangeCompletionDate.MergeIndex = 1;
            this.menuItemChangeCompletionDate.Name = "menuItemChangeCompletionDate";
            this.menuItemChangeCompletionDate.Size = new System.Drawing.Size(251, 22);
            this.menuItemChangeCompletionDate.Text = "Change Plan Completion Date...";
            this.menuItemChangeCompletionDate.Visible = false;
            this.menuItemChangeCompletionDate.Click += new System.EventHandler(this.menuItemChangeCompletionDate_Click);
            // 
            // menuItemChangeLoadDate
            // 
            this.menuItemChangeLoadDate.MergeIndex = 2;
            this.menuItemChangeLoadDate.Name = "menuItemChangeLoadDate";
            this.menuItemChangeLoadDate.Size = new System.Drawing.Size(251, 22);
            this.menuItemChangeLoadDate.Text = "Change Load Date...";
            this.menuItemChangeLoadDate.Visible = false;
            this.menuItemChangeLoadDate.Click += new System.EventHandler(this.menuItemChangeLoadDate_Click);
            // 
            // menuItemChangePlanShipDate
            // 
            this.menuItemChangePlanShipDate.MergeIndex = 3;
            this.menuItemChangePlanShipDate.Name = "menuItemChangePlanShipDate";
            this.menuItemChangePlanShipDate.Size = new System.Drawing.Size(251, 22);
            this.menuItemChangePlanShipDate.Text = "Change Plan Ship Date...";
            this.menuItemChangePlanShipDate.Visible = false;
            this.menuItemChangePlanShipDate.Click += new System.EventHandler(this.menuItemChangePlanShipDate_Click);
            // 
            // miMarkAsRush
            // 
            this.miMarkAsRush.MergeIndex = 4;
            this.miMarkAsRush.Name = "miMarkAsRush";
            this.miMarkAsRush.Size = new System.Drawing.Size(251, 22);
            this.miMarkAsRush.Text = "Mark As Rush...";
            this.miMarkAsRush.Click += new System.EventHandler(this.miMarkAsRush_Click);
            // 
            // menuItemHold
            // 
            this.menuItemHold.MergeIndex = 5;
            this.menuItemHold.Name = "menuItemHold";
            this.menuItemHold.Size = new System.Drawing.Size(251, 22);
            this.menuItemHold.Text = "Hold...";
            this.menuItemHold.Click += new System.EventHandler(this.menuItemHold_Click);
            // 
            // menuItemUnHold
            // 
            this.menuItemUnHold.MergeIndex = 6;
            this.menuItemUnHold.Name = "menuItemUnHold";
            this.menuItemUnHold.Size = new System.Drawing.Size(251, 22);
            this.menuItemUnHold.Text = "Unhold...";
            this.menuItemUnHold.Click += new System.EventHandler(this.menuItemUnHold_Click);
            // 
            // miPurchasedParts
            // 
            this.miPurchasedParts.MergeIndex = 7;
            this.miPurchasedParts.Name = "miPurchasedParts";
            this.miPurchasedParts.Size = new System.Drawing.Size(251, 22);
            this.miPurchasedParts.Text = "View All Parts...";
            this.miPurchasedParts.Click += new System.EventHandler(this.miPurchasedParts_Click);
            // 
            // miSetBinLocation
            // 
            this.miSetBinLocation.MergeIndex = 8;
            this.miSetBinLocation.Name = "miSetBinLocation";
            this.miSetBinLocation.Size = new System.Drawing.Size(251, 22);
            this.miSetBinLocation.Text = "Set Bin Location...";
            this.miSetBinLocation.Click += new System.EventHandler(this.miSetBinLocation_Click);
            // 
            // miMoveToPending
            // 
            this.miMoveToPending.MergeIndex = 9;
            this.miMoveToPending.Name = "miMoveToPending";
            this.miMoveToPending.Size = new System.Drawing.Size(251, 22);
            this.miMoveToPending.Text = "Move To Pending...";
            this.miMoveToPending.Click += new System.EventHandler(this.miMoveToPending_Click);
            // 
            // miMarkScanComplete
            // 
            this.miMarkScanComplete.MergeIndex = 10;
            this.miMarkScanComplete.Name = "miMarkScanComplete";
            this.miMarkScanComplete.Size = new System.Drawing.Size(251, 22);
            this.miMarkScanComplete.Text = "Mark / Scan Complete...";
            this.miMarkScanComplete.Click += new System.EventHandler(this.miMarkScanComplete_Click);
            // 
            // miUpdateWorkcenterStatus
            // 
            this.miUpdateWorkcenterStatus.MergeIndex = 11;
            this.miUpdateWorkcenterStatus.Name = "miUpdateWorkcenterStatus";
            this.miUpdateWorkcenterStatus.Size = new System.Drawing.Size(251, 22);
            this.miUpdateWorkcenterStatus.Text = "Update Workcenter Status...";
            this.miUpdateWorkcenterStatus.Visible = false;
            this.miUpdateWorkcenterStatus.Click += new System.EventHandler(this.miUpdateWorkcenterStatus_Click);
            // 
            // menuItemEditFilter
            // 
            this.menuItemEditFilter.MergeIndex = 12;
            this.menuItemEditFilter.Name = "menuItemEditFilter";
            this.menuItemEditFilter.Size = new System.Drawing.Size(251, 22);
            this.menuItemEditFilter.Text = "View/Edit Filter...";
            this.menuItemEditFilter.Click += new System.EventHandler(this.menuItemEditFilter_Click);
            // 
            // menuItemEditWorkOrder
            // 
            this.menuItemEditWorkOrder.MergeIndex = 13;
            this.menuItemEditWorkOrder.Name = "menuItemEditWorkOrder";
            this.menuItemEditWorkOrder.Size = new System.Drawing.Size(251, 22);
            this.menuItemEditWorkOrder.Text = "View/Edit Work Order...";
            this.menuItemEditWorkOrder.Click += new System.EventHandler(this.menuItemEditWorkOrder_Click);
            // 
            // menuItemViewEditWorkOrderComment
            // 
            this.menuItemViewEditWorkOrderComment.MergeIndex = 14;
            this.menuItemViewEditWorkOrderComment.Name = "menuItemViewEditWorkOrderComment";
            this.menuItemViewEditWorkOrderComment.Size = new System.Drawing.Size(251, 22);
            this.menuItemViewEditWorkOrderComment.Text = "View/Edit Work Order Comment...";
            this.menuItemViewEditWorkOrderComment.Click += new System.EventHandler(this.menuItemViewEditWorkOrderComment_Click);
            // 
            // menuItemSearchFilter
            // 
            this.menuItemSearchFilter.MergeIndex = 15;
            this.menuItemSearchFilter.Name = "menuItemSearchFilter";
            this.menuItemSearchFilter.Size = new System.Drawing.Size(251, 22);
            this.menuItemSearchFilter.Text = "Apply Filter...";
            this.menuItemSearchFilter.Click += new System.EventHandler(this.menuItemSearchFilter_Click);
            // 
            // menuItemViewOrder
            // 
            this.menuItemViewOrder.MergeIndex = 16;
            this.menuItemViewOrder.Name = "menuItemViewOrder";
            this.menuItemViewOrder.Size = new System.Drawing.Size(251, 22);
            this.menuItemViewOrder.Text = "View Order...";
            this.menuItemViewOrder.Click += new System.EventHandler(this.menuItemViewOrder_Click);
            // 
            // menuItemMove
            // 
            this.menuItemMove.MergeIndex = 17;
            this.menuItemMove.Name = "menuItemMove";
            this.menuItemMove.Size = new System.Drawing.Size(251, 22);
            this.menuItemMove.Text = "Move...";
            this.menuItemMove.Click += new System.EventHandler(this.menuItemMove_Click);
            // 
            // menuItemRemove
            // 
            this.menuItemRemove.MergeIndex = 18;
            this.menuItemRemove.Name = "menuItemRemove";
            this.menuItemRemove.Size = new System.Drawing.Size(251, 22);
            this.menuItemRemove.Text = "Remove...";
            this.menuItemRemove.Click += new System.EventHandler(this.menuItemRemove_Click);
            // 
            // menuItemAdd
            // 
            this.menuItemAdd.MergeIndex = 19;
            this.menuItemAdd.Name = "menuItemAdd";
            this.menuItemAdd.Size = new System.Drawing.Size(251, 22);
            this.menuItemAdd.Text = "Add...";
            this.menuItemAdd.Click += new System.EventHandler(this.menuItemAdd_Click);
            // 
            // menuItemSort
            // 
            this.menuItemSort.MergeIndex = 20;
            this.menuItemSort.Name = "menuItemSort";
            this.menuItemSort.Size = new System.Drawing.Size(251, 22);
            this.menuItemSort.Text = "Sort...";
            this.menuItemSort.Click += new System.EventHandler(this.menuItemSort_Click);
            // 
            // miLoadBalance
            // 
            this.miLoadBalance.Name = "miLoadBalance";
            this.miLoadBalance.Size = new System.Drawing.Size(254, 22);
            this.miLoadBalance.Text = "Load Balance...";
            this.miLoadBalance.Click += new System.EventHandler(this.miLoadBalance_Click);
            // 
            // menuItemClearOverridenSort
            // 
            this.menuItemClearOverridenSort.Enabled = false;
            this.menuItemClearOverridenSort.MergeIndex = 21;
            this.menuItemClearOverridenSort.Name = "menuItemClearOverridenSort";
            this.menuItemClearOverridenSort.Size = new System.Drawing.Size(251, 22);
            this.menuItemClearOverridenSort.Text = "Clear Overridden Sort";
            this.menuItemClearOverridenSort.Click += new System.EventHandler(this.menuItemClearOverridenSort_Click);
            // 
            // menuItem1
            // 
            this.menuItem1.Name = "menuItem1";
            this.menuItem1.Size = new System.Drawing.Size(248, 6);
            // 
            // miChangeCurrentView
            // 
            this.miChangeCurrentView.MergeIndex = 23;
            this.miChangeCurrentView.Name = "miChangeCurrentView";
            this.miChangeCurrentView.Size = new System.Drawing.Size(251, 22);
            this.miChangeCurrentView.Text = "Change Current View...";
            this.miChangeCurrentView.Click += new System.EventHandler(this.miChangeCurrentView_Click);
            // 
            // miManageFavorites
            // 
            this.miManageFavorites.Name = "miManageFavorites";
            this.miManageFavorites.Size = new System.Drawing.Size(251, 22);
            this.miManageFavorites.Text = "Manage Favorite Views...";
            this.miManageFavorites.Click += new System.EventHandler(this.toolStripMenuItemManage_Click);
            // 
            // miAddToFavorites
            // 
            this.miAddToFavorites.Name = "miAddToFavorites";
            this.miAddToFavorites.Size = new System.Drawing.Size(251, 22);
            this.miAddToFavorites.Text = "Add Current View to Favorites";
            this.miAddToFavorites.Click += new System.EventHandler(this.toolStripMenuItemAddView_Click);
            // 
            // menuItem2
            // 
            this.menuItem2.Name = "menuItem2";
            this.menuItem2.Size = new System.Drawing.Size(248, 6);
            // 
            // miSelectNext
            // 
            this.miSelectNext.MergeIndex = 25;
            this.miSelectNext.Name = "miSelectNext";
            this.miSelectNext.Size = new System.Drawing.Size(251, 22);
            this.miSelectNext.Text = "Select Next...";
            this.miSelectNext.Click += new System.EventHandler(this.miSelectNext_Click);
            // 
            // miSelectNext50
            // 
            this.miSelectNext50.MergeIndex = 26;
            this.miSelectNext50.Name = "miSelectNext50";
            this.miSelectNext50.Size = new System.Drawing.Size(251, 22);
            this.miSelectNext50.Text = "Select Next 50";
            this.miSelectNext50.Click += new System.EventHandler(this.miSelectNext50_Click);
            // 
            // miSelectAll
            // 
            this.miSelectAll.MergeIndex = 27;
            this.miSelectAll.Name = "miSelectAll";
            this.miSelectAll.Size = new System.Drawing.Size(251, 22);
            this.miSelectAll.Text = "Select All";
            this.miSelectAll.Click += new System.EventHandler(this.miSelectAll_Click);
            // 
            // miDeselectAll
            // 
            this.miDeselectAll.MergeIndex = 28;
            this.miDeselectAll.Name = "miDeselectAll";
            this.miDeselectAll.Size = new System.Drawing.Size(251, 22);
            this.miDeselectAll.Text = "Deselect All";
            this.miDeselectAll.Click += new System.EventHandler(this.miDeselectAll_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
            this.imageList1.Images.SetKeyName(3, "");
            this.imageList1.Images.SetKeyName(4, "XPRush.ico");
            this.imageList1.Images.SetKeyName(5, "XPRework.ico");
            this.imageList1.Images.SetKeyName(6, "XPRushRework.ico");
            // 
            // statusStripSchedule
            // 
            this.statusStripSchedule.Dock = System.Windows.Forms.DockStyle.None;
            this.statusStripSchedule.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripDropDownView,
            this.toolStripStatusLabelSort,
            this.toolStripStatusLabelFilter,
            this.toolStripStatusLabelSelected,
            this.toolStripStatusLabelTotal});
            this.statusStripSchedule.Location = new System.Drawing.Point(0, 0);
            this.statusStripSchedule.Name = "statusStripSchedule";
            this.statusStripSchedule.ShowItemToolTips = true;
            this.statusStripSchedule.Size = new System.Drawing.Size(728, 22);
            this.statusStripSchedule.SizingGrip = false;
            this.statusStripSchedule.TabIndex = 2;
            // 
            // toolStripDropDownView
            // 
            this.toolStripDropDownView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripDropDownView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItemAddView,
            this.toolStripMenuItemManage,
            this.toolStripMenuItemChangeCurrent,
            this.toolStripSeparator1});
            this.toolStripDropDownView.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownView.Image")));
            this.toolStripDropDownView.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownView.Name = "toolStripDropDownView";
            this.toolStripDropDownView.Size = new System.Drawing.Size(124, 20);
            this.toolStripDropDownView.Text = "Current View: Default";
            // 
            // toolStripMenuItemAddView
            // 
            this.toolStripMenuItemAddView.Name = "toolStripMenuItemAddView";
            this.toolStripMenuItemAddView.Size = new System.Drawing.Size(230, 22);
            this.toolStripMenuItemAddView.Text = "Add Current View to Favorites";
            this.toolStripMenuItemAddView.Click += new System.EventHandler(this.toolStripMenuItemAddView_Click);
            // 
            // toolStripMenuItemManage
            // 
            this.toolStripMenuItemManage.Name = "toolStripMenuItemManage";
            this.toolStripMenuItemManage.Size = new System.Drawing.Size(230, 22);
            this.toolStripMenuItemManage.Text = "Manage Favorites...";
            this.toolStripMenuItemManage.Click += new System.EventHandler(this.toolStripMenuItemManage_Click);
            // 
            // toolStripMenuItemChangeCurrent
            // 
            this.toolStripMenuItemChangeCurrent.Name = "toolStripMenuItemChangeCurrent";
            this.toolStripMenuItemChangeCurrent.Size = new System.Drawing.Size(230, 22);
            this.toolStripMenuItemChangeCurrent.Text = "Change Current View...";
            this.toolStripMenuItemChangeCurrent.Click += new System.EventHandler(this.miChangeCurrentView_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(227, 6);
            // 
            // toolStripStatusLabelSort
            // 
            this.toolStripStatusLabelSort.BackColor = System.Drawing.SystemColors.ControlLight;
            this.toolStripStatusLabelSort.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left;
            this.toolStripStatusLabelSort.Name = "toolStripStatusLabelSort";
            this.toolStripStatusLabelSort.Size = new System.Drawing.Size(208, 17);
            this.toolStripStatusLabelSort.Spring = true;
            this.toolStripStatusLabelSort.Text = "Sort: None";
            this.toolStripStatusLabelSort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolStripStatusLabelSort.ToolTipText = "Sort: None";
            // 
            // toolStripStatusLabelFilter
            // 
            this.toolStripStatusLabelFilter.BackColor = System.Drawing.SystemColors.Control;
            this.toolStripStatusLabelFilter.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left;
            this.toolStripStatusLabelFilter.Name = "toolStripStatusLabelFilter";
            this.toolStripStatusLabelFilter.Size = new System.Drawing.Size(208, 17);
            this.toolStripStatusLabelFilter.Spring = true;
            this.toolStripStatusLabelFilter.Text = "Filter: None";
            this.toolStripStatusLabelFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolStripStatusLabelFilter.ToolTipText = "Filter: None";
            // 
            // toolStripStatusLabelSelected
            // 
            this.toolStripStatusLabelSelected.BackColor = System.Drawing.SystemColors.ControlLight;
            this.toolStripStatusLabelSelected.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left;
            this.toolStripStatusLabelSelected.Name = "toolStripStatusLabelSelected";
            this.toolStripStatusLabelSelected.Size = new System.Drawing.Size(95, 17);
            this.toolStripStatusLabelSelected.Text = "Selected Items: 0";
            this.toolStripStatusLabelSelected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolStripStatusLabelSelected.ToolTipText = "Selected Items: 0";
            // 
            // toolStripStatusLabelTotal
            // 
            this.toolStripStatusLabelTotal.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left;
            this.toolStripStatusLabelTotal.Name = "toolStripStatusLabelTotal";
            this.toolStripStatusLabelTotal.Size = new System.Drawing.Size(78, 17);
            this.toolStripStatusLabelTotal.Text = "Total Items: 0";
            this.toolStripStatusLabelTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.toolStripStatusLabelTotal.ToolTipText = "Total Items: 0";
            // 
            // toolStripContainer1
            // 
            // 
            // toolStripContainer1.BottomToolStripPanel
            // 
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.statusStripSchedule);
            // 
            // toolStripContainer1.ContentPanel
            // 
            this.toolStripContainer1.ContentPanel.Controls.Add(this.grdViewGrid);
            this.toolStripContainer1.ContentPanel.Size = new System.Drawing.Size(728, 505);
            this.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolStripContainer1.Location = new System.Drawing.Point(0, 0);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.Size = new System.Drawing.Size(728, 552);
            this.toolStripContainer1.TabIndex = 4;
            this.toolStripContainer1.Text = "toolStripContainer1";
            // 
            // tsmnuBoneyardMatch
            // 
            this.tsmnuBoneyardMatch.Name = "tsmnuBoneyardMatch";
            this.tsmnuBoneyardMatch.Size = new System.Drawing.Size(251, 22);
            this.tsmnuBoneyardMatch.Text = "Find matching boneyard records...";
            this.tsmnuBoneyardMatch.Click += new System.EventHandler(this.tsmnuBoneyardMatch_Click);
            // 
            // grdViewGrid
            // 
            this.grdViewGrid.CheckBoxBehavior = new DorroTo.GroupGrid.CheckBoxBehavior(false);
            this.grdViewGrid.Columns = null;
            this.grdViewGrid.ContextMenuStrip = this.ContextMenuStrip1;
            // 
            // grdViewGrid.DefaultCol
            // 
            this.grdViewGrid.DefaultCol.AllowGrouping = false;
            this.grdViewGrid.DefaultCol.CellStyle = this.groupGrid1DefaultCellStyle;
            this.grdViewGrid.DefaultCol.ColHdrStyle = this.groupGrid1DefaultColHdrStyle;
            this.grdViewGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grdViewGrid.ForeColor = System.Drawing.SystemColors.WindowText;
            this.grdViewGrid.GridLines.Horizontal = new TenTec.Windows.iGridLib.iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.grdViewGrid.GridLines.HorizontalLastRow = new TenTec.Windows.iGridLib.iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.grdViewGrid.GridLines.Vertical = new TenTec.Windows.iGridLib.iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.grdViewGrid.GridLines.VerticalLastCol = new TenTec.Windows.iGridLib.iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.grdViewGrid.Header.Height = 19;
            this.grdViewGrid.Location = new System.Drawing.Point(0, 0);
            this.grdViewGrid.ManageGroupBox = true;
            this.grdViewGrid.Name = "grdViewGrid";
            this.grdViewGrid.RowFormatter = null;
            this.grdViewGrid.RowMode = true;
            // 
            // grdViewGrid.RowTextCol
            // 
            this.grdViewGrid.RowTextCol.CellStyle = this.groupGrid1RowTextColCellStyle;
            this.grdViewGrid.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
            this.grdViewGrid.Size = new System.Drawing.Size(728, 503);
            this.grdViewGrid.SummaryRowColors = new System.Drawing.Color[] {
        System.Drawing.Color.LightBlue,
        System.Drawing.Color.LightGreen,
        System.Drawing.Color.LightYellow,
        System.Drawing.Color.LightSkyBlue,
        System.Drawing.Color.LightSeaGreen,
        System.Drawing.Color.LightGoldenrodYellow};
            this.grdViewGrid.TabIndex = 2;
            this.grdViewGrid.TreeCol = null;
            this.grdViewGrid.TreeLines.Color = System.Drawing.SystemColors.WindowText;
            // 
            // BaseListViewControl
            // 
            this.Controls.Add(this.toolStripContainer1);
            this.Name = "BaseListViewControl";
            this.Size = new System.Drawing.Size(728, 552);
            this.ContextMenuStrip1.ResumeLayout(false);
            this.statusStripSchedule.ResumeLayout(false);
            this.statusStripSchedule.PerformLayout();
            this.toolStripContainer1.BottomToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.BottomToolStripPanel.PerformLayout();
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdViewGrid)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Works on the selection without held items; an empty result, such as when every selected
        /// Pending item is held, shows the warning and stops. No date is picked here:
        /// DateTime.MinValue and an empty string go to the subscriber with the items.
        /// </summary>
        private void miChangeStart_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangeStartEvent != null)
            {
                this.ChangeStartEvent.Invoke(alItems, DateTime.MinValue, string.Empty);
            }
        }

        /// <summary>
        /// Held Pending items are left out by GetSelectedItems; the remaining tags go to the
        /// MarkAsRush subscriber.
        /// </summary>
        private void miMarkAsRush_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.MarkAsRushEvent != null)
            {
                this.MarkAsRushEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Passes true, so held Pending items are included when viewing parts.
        /// </summary>
        private void miPurchasedParts_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems(true);
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ViewPurchasedPartsEvent != null)
            {
                this.ViewPurchasedPartsEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Parent lists only work-order views; Child lists the current user's views filtered by
        /// view type. A chosen view flagged Default is swapped for the schedule's stored default
        /// view when one is set. The choice is saved, which also clears the stored sort, and
        /// ChangeView is raised. With no source type set, nothing happens.
        /// </summary>
        private void miChangeCurrentView_Click(object sender, System.EventArgs e)
        {
            switch (this.m_SourceType)
            {
                case "Parent":
                    ArrayList alViews = m_oDataAccess.GetAllViews(ViewTypes.WorkOrder);
                    using (FormChangeView frmChangeView = new FormChangeView(alViews))
                    {
                        frmChangeView.Text = "Change View";
                        frmChangeView.SelectedView = m_oView;
                        frmChangeView.ShowDialog(this);
                        if (frmChangeView.DialogResult == DialogResult.OK)
                        {
                            m_oView = frmChangeView.SelectedView;
                            if (m_oView.Default)
                            {
                                // Parent mode resolves the default through
                                // GetParentMasterSchedule; an empty GUID text or "0" keeps the
                                // view chosen in the dialog.
                                string defaultViewID = m_oDataAccess.GetParentMasterSchedule(m_gScheduleID).DefaultViewID.ToString();
                                if (defaultViewID != Guid.Empty.ToString() && defaultViewID != "0")
                                {
                                    m_oView = m_oDataAccess.GetView(defaultViewID);
                                }
                            }
                            SavePreferences();
                            // The override sort is dropped only after SavePreferences has already
                            // written an empty sort list for this schedule.
                            m_alSorterObjects = new ArrayList();
                            if (this.ChangeViewEvent != null)
                            {
                                this.ChangeViewEvent.Invoke((IView)m_oView);
                            }
                        }
                    }
                    break;
                case "Child":
                    ArrayList alAllViews = m_oDataAccess.GetAllViews(m_clsAppObject.User.UserID.ToString(), false);
                    using (FormChangeView frmChangeView = new FormChangeView(alAllViews, m_eViewType))
                    {
                        frmChangeView.Text = "Change View";
                        frmChangeView.SelectedView = m_oView;
                        frmChangeView.ShowDialog(this);
                        if (frmChangeView.DialogResult == DialogResult.OK)
                        {
                            m_oView = frmChangeView.SelectedView;
                            if (m_oView.Default)
                            {
                                //here we need to get the right view ID based on the default schedule view
                                string defaultViewID = m_oDataAccess.GetMasterSchedule(m_gScheduleID).DefaultViewID.ToString();
                                if (defaultViewID != Guid.Empty.ToString() && defaultViewID != "0")
                                {
                                    m_oView = m_oDataAccess.GetView(defaultViewID);
                                }
                            }
                            SavePreferences();
                            m_alSorterObjects = new ArrayList();
                            if (this.ChangeViewEvent != null)
                            {
                                this.ChangeViewEvent.Invoke(m_oView);
                            }
                        }
                    }
                    break;
            }
        }

        private void miSelectNext_Click(object sender, System.EventArgs e)
        {
            // Only an OK result applies the new count: it selects that many rows, updates the
            // Select Next item text and saves the count to the preference file.
            using (FormSetSelectedItems frmSetSelectedItems = new FormSetSelectedItems())
            {
                frmSetSelectedItems.Initialize(m_nSelectNext);
                DialogResult result = frmSetSelectedItems.ShowDialog(this);
                if (result == DialogResult.OK)
                {
                    m_nSelectNext = frmSetSelectedItems.SelectedItems;
                    this.SelectNextItems(m_nSelectNext);
                    this.InitializeSelectedItemPref();
                    this.SavePreferences();
                }
            }
        }

        private void miSelectNext50_Click(object sender, System.EventArgs e)
        {
            // Uses the stored count, whatever number the item's text shows.
            SelectNextItems(m_nSelectNext);
        }

        private void miSelectAll_Click(object sender, System.EventArgs e)
        {
            this.SelectAllItems();
        }

        private void SelectAllItems()
        {
            m_oAdapter.SelectAllItems();
        }

        private void miDeselectAll_Click(object sender, System.EventArgs e)
        {
            // Only the adapter's selection is cleared; the Selected Items label follows through
            // grdViewGrid_SelectionChanged.
            m_oAdapter.ClearSelection();
        }

        private void SetToolTip()
        {
            // The tooltip is cleared first, then shows the hold comment of the first selected held
            // item with a non-blank comment; with none it stays empty.
            toolTip1.SetToolTip(grdViewGrid, string.Empty);
            foreach (ViewItem item in m_oAdapter.GetSelectedItems())
            {
                if (item.Tag != null && item.Tag.Hold && item.Tag.CommentHold.Trim().Length > 0)
                {
                    toolTip1.SetToolTip(grdViewGrid, "Credit Hold Comment :" + Environment.NewLine + item.Tag.CommentHold);
                    break;
                }
            }
        }

        /// <summary>
        /// Held Pending items are excluded; the tags go to the SetBinLocation subscriber.
        /// </summary>
        private void miSetBinLocation_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.SetBinLocationEvent != null)
            {
                this.SetBinLocationEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Uses the selection without held items and passes it to the ReleaseToPending subscriber.
        /// </summary>
        private void miMoveToPending_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ReleaseToPendingEvent != null)
            {
                this.ReleaseToPendingEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Uses the selection without held items and passes it to the ReleaseToComplete subscriber.
        /// </summary>
        private void miMarkScanComplete_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ReleaseToCompleteEvent != null)
            {
                this.ReleaseToCompleteEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Uses the selection without held items and passes it to the ChangeWorkcenterStatus
        /// subscriber.
        /// </summary>
        private void miUpdateWorkcenterStatus_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangeWorkcenterStatusEvent != null)
            {
                this.ChangeWorkcenterStatusEvent.Invoke(alItems);
            }
        }

        private void menuItemEditWorkOrder_Click(object sender, System.EventArgs e)
        {
            // Exactly one item, held ones included, and a subscriber are required; zero items,
            // several items or no subscriber all show the same "only select one" message.
            ArrayList alItems = GetSelectedItems(true);
            if (alItems.Count == 1 && this.ViewEditWorkOrderEvent != null)
            {
                IViewTag tag = (IViewTag)alItems[0];
                this.ViewEditWorkOrderEvent.Invoke(tag);
            }
            else
            {
                MessageBox.Show("Please only select one item!", "Schedules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void menuItemSort_Click(object sender, System.EventArgs e)
        {
            // Carries no data; the host decides how to sort, and may report the result back
            // through SaveUserPreferences.
            if (this.OnSortEvent != null)
            {
                this.OnSortEvent.Invoke();
            }
        }

        /// <summary>
        /// Uses the selection without held items and passes it to the MoveItem subscriber.
        /// </summary>
        private void menuItemMove_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.OnMoveItemEvent != null)
            {
                this.OnMoveItemEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Uses the selection without held items and passes it to the RemoveItem subscriber.
        /// </summary>
        private void menuItemRemove_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }
            if (this.OnRemoveItemEvent != null)
            {
                this.OnRemoveItemEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Uses the selection without held items and passes it to the AddItem subscriber.
        /// </summary>
        private void menuItemAdd_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.OnAddItemEvent != null)
            {
                this.OnAddItemEvent.Invoke(alItems);
            }
        }

        /// <summary>
        /// Like Change Start, no date is chosen here; DateTime.MinValue goes to the subscriber with
        /// the items.
        /// </summary>
        private void menuItemChangeCompletionDate_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangeCompletionEvent != null)
            {
                this.ChangeCompletionEvent.Invoke(alItems, DateTime.MinValue);
            }
        }

        private void menuItemClearOverridenSort_Click(object sender, System.EventArgs e)
        {
            // Empties the override list and resets the grid sort before telling the host; the menu
            // item is disabled again on the next PopulateListViewNew with dummy text, once the
            // list is empty.
            m_alSorterObjects.Clear();
            m_oAdapter.ResetSort();
            if(OnRemoveOverridenSortEvent != null)
            {
                OnRemoveOverridenSortEvent.Invoke();
            }
        }
        private void miLoadBalance_Click(object sender, System.EventArgs e)
        {
            // Passes true, so held Pending items take part in load balancing.
            ArrayList alItems = GetSelectedItems(true);
            if (alItems == null || alItems.Count <= 0)
            {
                MessageBox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.LoadBalanceEvent != null)
            {
                this.LoadBalanceEvent.Invoke(alItems);
            }


        }
        private void menuItemViewOrder_Click(object sender, System.EventArgs e)
        {
            // ViewDisplay starts at 1, so a tag of any other type is treated like a work order.
            int ViewDisplay = 1;
            string strNumber = "";

            ArrayList alItems = GetSelectedItems(true);
            if (alItems == null || alItems.Count <= 0)
            {
                MessageBox.Show("Please select one item !", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // Exactly one item is required; zero items stop above and several items reach the
            // message at the end.
            if (alItems.Count == 1)
            {
                IViewTag viewTag = (IViewTag)alItems[0];
                strNumber = viewTag.Number;
                if (viewTag is AssemblyViewTag ||
                    viewTag is AssemblyToScheduleViewTag ||
                    viewTag is AssemblyToWorkcenterViewTag)
                {
                    ViewDisplay = 2;
                }
                else
                    if (viewTag is WorkOrderViewTag ||
                    viewTag is WorkOrderToScheduleViewTag ||
                    viewTag is WorkOrderToWorkcenterViewTag)
                {
                    ViewDisplay = 1;
                }
                // && binds tighter than ||, so this reads as an assembly tag with the sequence
                // right, or a work-order display with the work-order right. Example: an
                // AssemblyViewTag with only the work-order right gets the privilege message naming
                // Sequence Number.
                if (ViewDisplay == 2 && m_bSequenceNumber || ViewDisplay == 1 && m_bWorkOrderNumber)
                {
                    using (CompleteTrackingForm ctfForm = new CompleteTrackingForm())
                    {
                        // ParentForm.Icon is read, so the control must sit on a form when this
                        // runs.
                        ctfForm.Initialize(m_oDataAccess, m_schedulerConfigurationObject, this.ParentForm.Icon, m_clsAppObject, m_InvAppObject.BusinessLogic);
                        ctfForm.SelectTrackingDisplay(ViewDisplay, strNumber);
                        ctfForm.ShowDialog(this);
                        ctfForm.Close();
                        ctfForm.Dispose();
                    }
                }
                else
                {
                    MessageBox.Show("Your user access doesn't have security privilege to view " + (ViewDisplay == 2 ? "Sequence Number" : "Work Order Number"), "Validation Warning", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                return;
            }
            MessageBox.Show("Please only select one item!", "Schedules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        private void menuItemChangeLoadDate_Click(object sender, System.EventArgs e)
        {
            // Uses the selection without held items; DateTime.MinValue goes to the ChangeLoad
            // subscriber with the items.
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangeLoadEvent != null)
            {
                this.ChangeLoadEvent.Invoke(alItems, DateTime.MinValue);
            }
        }

        private void ContextMenuStrip1_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            List<ViewItem> ListViewItems = m_oAdapter.GetSelectedItems();
            // Edit Filter needs the edit right, a view not named default and a per-user check on
            // the view ID; the result is set before SetContextMenu, which does not touch Enabled.
            menuItemEditFilter.Enabled = (m_bViewEditFilter && m_oView.Name.ToString().ToLower() != "Default".ToLower());
            menuItemEditFilter.Enabled = menuItemEditFilter.Enabled && m_oDataAccess.CheckUserByItemID(m_clsAppObject.User.UserID.ToString(), m_oView.ID, ZALDETIA.SchedulerNET.ToUser.ItemType.View);
            // Visibility is rebuilt from the status and source type every time the menu opens, so
            // the changes below only last until the next opening.
            this.SetContextMenu();
            // With nothing selected, only view and selection entries remain, plus any entries
            // SetContextMenu showed that are not hidden here, such as Load Balance in Pending.
            if (ListViewItems.Count == 0)
            {
                this.miSelectNext.Visible = false;
                this.miSelectNext50.Visible = false;
                this.menuItemEditWorkOrder.Visible = false;
                this.menuItemViewOrder.Visible = false;
                this.menuItemViewEditWorkOrderComment.Visible = false;
                this.menuItemChangeCompletionDate.Visible = false;
                this.menuItemChangeLoadDate.Visible = false;
                this.menuItemChangePlanShipDate.Visible = false;
                this.miChangeStart.Visible = false;
                this.miMarkAsRush.Visible = false;
                this.miPurchasedParts.Visible = false;
                this.miSetBinLocation.Visible = false;
                this.miMoveToPending.Visible = false;
                this.miMarkScanComplete.Visible = false;
                this.miUpdateWorkcenterStatus.Visible = false;
                this.menuItem1.Visible = false;
                this.miChangeCurrentView.Visible = true;
                this.menuItem2.Visible = true;
                this.miSelectAll.Visible = true;
                this.miDeselectAll.Visible = true;
                this.menuItemMove.Visible = false;
                this.menuItemRemove.Visible = false;
                this.menuItemAdd.Visible = false;
                this.menuItemHold.Visible = false;
                this.menuItemUnHold.Visible = false;
                this.tsmnuBoneyardMatch.Visible = false;
            }
            // Only the first selected item is checked (the loop breaks). Unhold shows when that
            // item is held; Set Bin Location shows for assembly tags only when a subscriber exists
            // and hides for work-order tags.
            if (this.m_eCurrentStatus == Scheduling.AssemblyStatus.Pending && ListViewItems.Count > 0)
            {
                foreach (ViewItem i in ListViewItems)
                {
                    IViewTag tag = i.Tag;
                    this.menuItemUnHold.Visible = tag.Hold;
                    if (tag is AssemblyViewTag ||
                        tag is AssemblyToScheduleViewTag ||
                        tag is AssemblyToWorkcenterViewTag)
                    {
                        this.miSetBinLocation.Visible = !(this.SetBinLocationEvent == null);
                    }
                    else
                        if (tag is WorkOrderViewTag ||
                        tag is WorkOrderToScheduleViewTag ||
                        tag is WorkOrderToWorkcenterViewTag)
                    {
                        this.miSetBinLocation.Visible = false;
                    }
                    break;
                }
            }
        }

        private void ContextMenuStrip1_Popup(object sender, System.EventArgs e)
        {
        }

        private void menuItemEditFilter_Click(object sender, System.EventArgs e)
        {
            try
            {
                // The snapshot kept by menuItemSearchFilter_Click is passed with m_oView by
                // reference and then dropped, and the search check mark is cleared, so the next
                // Apply Filter takes a fresh snapshot.
                m_oDataAccess.CloneViewNotSame(m_oViewClone, ref m_oView);
                m_oViewClone = null;

                menuItemSearchFilter.Checked = false;
                ArrayList viewList = new ArrayList();
                viewList.Add(this.m_oView);
                byte controlType = (byte)0;
                if (this.ViewEditFilterEvent != null)
                {
                    // controlType is passed by reference as 0; its value after the call is not
                    // read here.
                    ViewEditFilterEvent.Invoke((ArrayList)viewList, ref controlType);
                }
            }
            catch (Exception e1)
            {
                Console.WriteLine(e1);
                throw;
            }
        }

        private void menuItemSearchFilter_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Reads the search string saved for this view on the scheduler tab; empty means no
                // saved search.
                string customSearch = m_oDataAccess.LoadSearchFilter(m_oView.ID, CurrentTab.Scheduler);
                IView iviewobj = null;
                if (!menuItemSearchFilter.Checked)
                {
                    // The snapshot is taken only while the item is unchecked, so repeated searches
                    // keep the view from before the first one.
                    m_oDataAccess.CloneViewNotSame(m_oView, ref m_oViewClone);
                }
                m_oDataAccess.CreateNewView(ref m_oView, ref iviewobj, customSearch);
                byte controlType = (byte)0;
                if (this.SearchFilterEvent != null)
                {
                    SearchFilterEvent.Invoke((IView)m_oView, ref controlType);
                }

                // isFirstSearch is false only when a saved search exists and the subscriber left
                // controlType at 0; then the check mark, the saved search and SearchAgain are all
                // skipped. Example: no saved search always continues; a saved search with
                // controlType still 0 stops here.
                bool isFirstSearch = true;
                if (customSearch != string.Empty && controlType == (byte)0)
                    isFirstSearch = false;

                if (isFirstSearch)
                {
                    // The check mark follows the view's SearchFilter flag; while it is on, the
                    // serialized view is saved as this view's search.
                    menuItemSearchFilter.Checked = m_oView.SearchFilter;
                    if (m_oView.SearchFilter)
                    {
                        string viewSerialized = m_oView.GetSerialization();
                        m_oDataAccess.SaveSearchFilter(viewSerialized, m_oView.ID, false, CurrentTab.Scheduler);
                    }
                    else
                    {
                        // With the filter off, the saved search is cleared by storing an empty
                        // string and the view reverts to the snapshot taken before searching,
                        // which must exist at this point.
                        string viewSerialized = m_oViewClone.GetSerialization();
                        m_oDataAccess.SaveSearchFilter(string.Empty, m_oView.ID, true, CurrentTab.Scheduler);
                        m_oView = m_oViewClone;
                    }

                    if (this.SearchAgainFilterEvent != null)
                    {
                        SearchAgainFilterEvent.Invoke((IView)m_oView, ref controlType);
                    }
                    menuItemSearchFilter.Checked = m_oView.SearchFilter;
                }
            }
            catch (Exception e2)
            {
                Console.WriteLine(e2);
                throw;
            }

        }

        private void menuItemChangePlanShipDate_Click(object sender, System.EventArgs e)
        {
            // Uses the selection without held items; DateTime.MinValue goes to the
            // ChangePlanShipDate subscriber with the items.
            ArrayList alItems = GetSelectedItems();
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangePlanShipDateEvent != null)
            {
                this.ChangePlanShipDateEvent.Invoke(alItems, DateTime.MinValue);
            }
        }

        private void menuItemHold_Click(object sender, System.EventArgs e)
        {
            // Passes true so held items are included, and raises ChangeToHold with true; Unhold
            // below shares the event with false.
            ArrayList alItems = GetSelectedItems(true);
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangeHoldEvent != null)
            {
                this.ChangeHoldEvent.Invoke(alItems, true);
            }
        }

        private void menuItemUnHold_Click(object sender, System.EventArgs e)
        {
            // Same selection as Hold, including held items, but raises the event with false.
            ArrayList alItems = GetSelectedItems(true);
            if (alItems == null || alItems.Count <= 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return;
            }

            if (this.ChangeHoldEvent != null)
            {
                this.ChangeHoldEvent.Invoke(alItems, false);
            }
        }

        private void menuItemViewEditWorkOrderComment_Click(object sender, System.EventArgs e)
        {
            // Reads the adapter selection directly, so held items count here in every status;
            // exactly one item opens the comment form for its work order.
            List<ViewItem> ListviewItems = m_oAdapter.GetSelectedItems();
            if (ListviewItems == null || ListviewItems.Count <= 0)
            {
                MessageBox.Show("Please select at least one item.", "Schedules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            if (ListviewItems.Count == 1)
            {
                using (FormAddEditWorkOrderComment faewoc = new FormAddEditWorkOrderComment())
                {
                    faewoc.Initialize(m_oDataAccess, ListviewItems[0].Tag.WorkOrderID);
                    faewoc.ShowDialog();
                }
            }
            else
            {
                MessageBox.Show("Please only select one item.", "Schedules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void toolStripMenuItemAddView_Click(object sender, EventArgs e)
        {
            string ViewID = "";
            bool boolfound = false;
            // Needs a loaded schedule and a view; otherwise the click does nothing.
            if (this.m_gScheduleID != null && this.m_gScheduleID != "0" && this.m_gScheduleID != Guid.Empty.ToString() && m_oView != null)
            {
                foreach (ToolStripItem mi in toolStripDropDownView.DropDownItems)
                {
                    // Each drop-down Tag is read as a view ID; the fixed entries and separator
                    // have no Tag, so only favorites can match the current view.
                    ViewID = (string)mi.Tag;
                    if (ViewID != null && ViewID == m_oView.ID)
                    {
                        boolfound = true;
                        break;
                    }
                }
                if (!boolfound)
                {
                    ToolStripMenuItem newMenuItem = new ToolStripMenuItem(m_oView.Name);
                    newMenuItem.Tag = m_oView.ID;
                    newMenuItem.Click += new EventHandler(this.mnuViewFavorite_Click);
                    toolStripDropDownView.DropDownItems.AddRange(new ToolStripItem[] { newMenuItem });
                    // The flag is on only for this save so SaveCurrentNode appends the favorite;
                    // only the existing-file path of SavePreferences writes favorites, so on a
                    // first save the new file gets the view but no FavoriteViews entry.
                    m_AddingFavoriteView = true;
                    SavePreferences();
                    m_AddingFavoriteView = false;
                }
            }
        }

        /// <summary>
        /// Event for managing the various schedule views that were selected from the list
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="e">Event arguments</param>
        private void mnuViewFavorite_Click(object sender, System.EventArgs e)
        {
            string ViewID = "";
            ToolStripMenuItem miViewFavorite = (ToolStripMenuItem)sender;
            // The Tag was set to a view ID string by LoadCurrentNode or
            // toolStripMenuItemAddView_Click.
            ViewID = (string)miViewFavorite.Tag;


            // An empty GUID text or "0" means the built-in default: the Assembly view type gets
            // the assembly default and every other type the work-order default. Any other ID is
            // fetched through the data access object.
            if (ViewID == Guid.Empty.ToString() || ViewID == "0")
            {
                if (m_eViewType == ViewTypes.Assembly)
                {
                    this.m_oView = AssemblyView.GenerateDefaultView(m_schedulerConfigurationObject.UseFENMEROSchema);
                }
                else
                {
                    this.m_oView = WorkOrderView.GenerateDefaultView(m_schedulerConfigurationObject.UseFENMEROSchema);
                }
            }
            else
                this.m_oView = this.m_oDataAccess.GetView(ViewID);
            // Saving writes the chosen view with an empty sort list, and ChangeView lets the host
            // reload with it.
            SavePreferences();
            if (this.ChangeViewEvent != null)
            {
                this.ChangeViewEvent.Invoke((IView)m_oView);
            }
        }

        private void toolStripMenuItemManage_Click(object sender, EventArgs e)
        {
            XmlDocument objXMLDoc = null;
            try
            {
                // Favorites belong to a schedule, so a loaded schedule is required; otherwise a
                // message explains this.
                if (this.m_gScheduleID != null && this.m_gScheduleID != "0" && this.m_gScheduleID != Guid.Empty.ToString())
                {

                    XmlNode pendingNode = null;
                    XmlNode favoriteViews = null;

                    // Saving first guarantees there is a file to load; the load, delete, save and
                    // hide steps mirror SavePreferences.
                    if (!File.Exists(m_sPreferenceFile))
                    {
                        SavePreferences();
                    }
                    XmlNode currentNode = null;

                    objXMLDoc = new XmlDocument();
                    objXMLDoc.XmlResolver = null;
                    objXMLDoc.Load(m_sPreferenceFile);
                    File.Delete(m_sPreferenceFile);

                    XmlNode root_node = objXMLDoc.DocumentElement;
                    // Only Pending and WIP nodes are searched; for other statuses the form
                    // receives a null node.
                    switch (m_eCurrentStatus)
                    {
                        case Scheduling.AssemblyStatus.Pending:
                            currentNode = root_node.SelectSingleNode("PendingControlView");
                            break;
                        case Scheduling.AssemblyStatus.WIP:
                            currentNode = root_node.SelectSingleNode("WIPControlView");
                            break;
                    }
                    if (currentNode != null)
                    {
                        favoriteViews = currentNode.SelectSingleNode("FavoriteViews");
                        if (favoriteViews != null)
                        {
                            // Given a series of nodes get a group of nodes or siblings
                            string selectQuery = "Schedules[@ScheduleID=\"" + m_gScheduleID.ToString() + "\"]";
                            pendingNode = favoriteViews.SelectSingleNode(selectQuery);
                        }
                    }
                    // The form receives the schedule's favorites node, which belongs to objXMLDoc,
                    // and may edit it in place. The document is then saved and
                    // LoadPreferences(false) rebuilds the drop-down from it.
                    using (FormManageFavoriteViews frmManageFavoriteViews = new FormManageFavoriteViews())
                    {
                        frmManageFavoriteViews.Initialize(pendingNode);
                        frmManageFavoriteViews.ShowDialog();
                        objXMLDoc.Save(m_sPreferenceFile);
                        File.SetAttributes(m_sPreferenceFile, FileAttributes.Hidden);
                        LoadPreferences(false);
                    }
                }
                else
                {
                    MessageBox.Show("Please load a schedule first before managing your favorite views.", "Manage Favorite Views", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            catch (Exception exc)
            {
                using (ZALDETIA.Errorhandler.ErrorHandler objError = new ZALDETIA.Errorhandler.ErrorHandler(exc))
                {
                    objError.ShowDialog();
                }
            }
            finally
            {
                // If an error struck after the file was deleted, the loaded document is written
                // back so the preferences are not lost; after a normal save the file exists and
                // this is skipped.
                if (objXMLDoc != null && !File.Exists(m_sPreferenceFile))
                {
                    objXMLDoc.Save(m_sPreferenceFile);
                    File.SetAttributes(m_sPreferenceFile, FileAttributes.Hidden);
                }
            }
        }

        private void tsmnuBoneyardMatch_Click(object sender, System.EventArgs e)
        {
            ArrayList alItems = GetSelectedItems(true);
            if (alItems == null || alItems.Count <= 0)
            {
                MessageBox.Show("Please select at least one item.", "Schedules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // Only a single selected item opens the form; with several items the click does
            // nothing. The work order ID is converted to an int for the form.
            if (alItems.Count == 1)
            {
                ZALDETIA.View.IViewTag viewTag = (ZALDETIA.View.IViewTag)alItems[0];
                using (FormAvailableBoneyardRecords faewoc = new FormAvailableBoneyardRecords())
                {
                    faewoc.Initialize(m_oDataAccess, Convert.ToInt32(viewTag.WorkOrderID));
                    faewoc.ShowDialog();
                }
            }
        }
        #endregion
        #endregion

    }
}
