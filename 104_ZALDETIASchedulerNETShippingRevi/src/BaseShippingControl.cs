/*
 * A Windows Forms user control that lists work orders for shipping in a grouping grid, with a
 * search panel on the left and a status bar below. Initialize must run first: it wires the grid's
 * drag and sort events, stores the data access and configuration, loads the saved view, builds the
 * status choices and applies the user's rights. Each search from the panel reaches DoThreadSearch,
 * which prepares the server view and starts a background worker. The worker reads rows into the
 * view's item buffer, and the progress and completion handlers move that buffer into the grid page
 * by page under a lock on the view. Menu actions either raise events so the host can make the edit
 * and then search again, or open dialogs such as packing slips, shipping details and back-order
 * reasons.
 */
#region Using directives

using System;
using System.Data;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Globalization;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Xml;

using TenTec.Windows.iGridLib;

using ZALDETIA.View;
using ZALDETIA.View.ViewGridAdapter;
using ZALDETIA.InventoryManager;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using DorroTo.GroupGrid;
using ZALDETIA.SchedulerNET.ToUser;
using ReportChooser = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.ReportChooser;
using CompleteTrackingForm = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.CompleteTrackingForm;
#endregion

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class BaseShippingControl : System.Windows.Forms.UserControl
    {
        #region Members and constructors

        #region Delegates - Events

        /// <summary>
        /// Lets SetStatusBar(filters, sorts, overridden) call itself back through Control.Invoke
        /// when it is called from a thread other than the control's own.
        /// </summary>
        public delegate void PopulateStatusBar(string sFilters,
                                               string sSorts,
                                               bool bIsSortOverriden);

        /// <summary>
        /// The same as PopulateStatusBar, for the overload of SetStatusBar that updates only the
        /// sort text.
        /// </summary>
        public delegate void PopulateStatusBarSearch(string sSorts,
                                                     bool bIsSortOverriden);

        #endregion

        #region Delegates

        /// <summary>
        /// Raised after the current view changes, whether it was picked from the menu or loaded
        /// from preferences, so the host can react to the new view.
        /// </summary>
        public event OnChangeViewHandler ChangeView;

        /// <summary>
        /// The host performs the status change. A true return tells this control that data changed,
        /// and the search is run again.
        /// </summary>
        public event OnChangeStatusHandler ChangeStatus;

        /// <summary>
        /// Used for both ship dates. The bool argument is true for the actual ship date and false
        /// for the plan ship date, matching the two menu items that raise it.
        /// </summary>
        public event OnChangeShipDateHandler ChangeShipDate;

        public event OnChangeCompletionEventHandler ChangeCompletionDate;

        public event OnChangeLoadDateEventHandler ChangeLoadDate;

        /// <summary>
        /// The handler receives the filtered selection and sets the ref bool to ask for
        /// RefreshWorkOrders to be raised afterwards.
        /// </summary>
        public event OnSplitWorkOrdersHandler SplitWorkOrders;

        /// <summary>
        /// Raised when split or shipping-detail edits need the host to reload, instead of this
        /// control searching again on its own.
        /// </summary>
        public event OnRefreshWorkOrdersHandler RefreshWorkOrders;

        public event OnSplitAssembliesToShipment SplitAssembliesToShipment;

        #endregion

        #region Members

        /// <summary>
        /// A file name only. The constructor joins it to the folder of the assembly to build
        /// m_sPreferenceFile.
        /// </summary>
        private const string PREFERENCE_FILE_NAME = "BaseShippingModule.xml";

        private ShippingViewGridAdapter m_oViewAdapter;

        /// <summary>
        /// Supplied by the host through ExistWorkOrders and passed on to packing slip generation in
        /// GetPathFile.
        /// </summary>
        private System.Collections.ArrayList m_ExistWorkOrders;

        private System.Collections.ArrayList m_ExistLineItems;

        /// <summary>
        /// Permission flags. They stay false until SetUserSecurity reads the user's rights, so the
        /// matching menu items start disabled.
        /// </summary>
        private bool m_bViewEditWO;
        private bool m_bChangeStatus;
        private bool m_bDragDrop;
        private bool m_bChangeShipDate;
        private bool m_bChangePlanShipDate;
        private bool m_bSplitWorkOrder;
        private bool m_bChangeCompletionDate;
        private bool m_bChangeLoadDate;
        private bool m_bEditFilter;

        /// <summary>
        /// Set when a new search is asked for while the worker is still running. The worker's read
        /// loop stops at the next row, and RunWorkerCompleted clears the flag and searches again.
        /// </summary>
        private bool m_RestartSearch = false;

        /// <summary>
        /// The sum of WindowCount over every row read by the current search. It is reset in
        /// DoThreadSearch, written on the worker thread and shown by the progress and completion
        /// handlers.
        /// </summary>
        private int m_iTotalWindowCount;
        /// <summary>
        /// The page index passed to LoadDataPage. It restarts at 0 when the worker reports -1 at
        /// the start of each search.
        /// </summary>
        private int m_iPageNumber;

        private InventoryManager.ApplicationObject m_InvAppObject;
        private clsApplicationObject m_clsAppObject = null;
        private bool m_isPrintDisabled = false;

        /// <summary>
        /// Built in Initialize. It writes the packing slip data file that GetPathFile hands to the
        /// report engine.
        /// </summary>
        private Paperwork m_oPaperWork;
        /// <summary>
        /// The current view. It supplies the fields, the sorts, the server view name and the
        /// ViewItems buffer. Both the worker and the UI thread touch that buffer, so they lock on
        /// this object.
        /// </summary>
        private IView m_oView;
        private bool m_bAscending = true;
        /// <summary>
        /// The WHERE text for the current search. DoThreadSearch fills it before the worker starts,
        /// and the worker rebuilds it only if it is empty.
        /// </summary>
        private string m_sFilters = "";
        private string m_sPreferenceFile;

        /// <summary>
        /// A copy of the selection taken by PrintPackingSlip. GetPathFile reads it while the report
        /// chooser is open, so it must be set before any report is generated.
        /// </summary>
        WorkOrderList m_oSelectedWorkOrderList;

        private BaseDataAccess m_oDataAccess;
        private SchedulerConfiguration m_oConfig;
        private WorkOrderList m_alWorkOrders;
        /// <summary>
        /// The shipments built by PrintPackingSlip and read later by GetPathFile during report
        /// generation.
        /// </summary>
        private ShipmentList m_oShipmentList;
        private int m_iColumn;
        private System.Windows.Forms.SortOrder m_eSortOrder;
        private int m_iSearchingColumn;

        private System.Windows.Forms.ToolStrip ToolStrip1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.ToolStripButton btnPackingSlip;
        private System.Windows.Forms.ContextMenuStrip contextMenu1;
        private System.Windows.Forms.ToolStripMenuItem miSplitWorkOrder;
        private System.Windows.Forms.ToolStripMenuItem miChangeStatus;
        private System.Windows.Forms.ToolStripMenuItem miChangeShipDate;
        private System.Windows.Forms.ToolStripButton btnShippingDetails;
        private System.Windows.Forms.Splitter splitter2;
        private System.Windows.Forms.Panel panel2;
        private BaseSearchControl baseSearchControl1;
        private System.Windows.Forms.ToolStripMenuItem menuItem2;
        private System.Windows.Forms.ToolStripMenuItem miDefaultSort;
        private System.Windows.Forms.ToolStripMenuItem miCustomSort;
        private System.Windows.Forms.ToolStripMenuItem menuCompletionDate;
        private System.Windows.Forms.StatusStrip sbListView;
        private System.Windows.Forms.ToolStripStatusLabel sbpEmpty;
        private System.Windows.Forms.ToolStripStatusLabel sbpCheckedItems;
        private System.Windows.Forms.ToolStripStatusLabel sbpAllItems;
        private System.Windows.Forms.ToolStripButton btnPrint;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ToolStripMenuItem menuLoadDate;
        private System.Windows.Forms.ToolStripMenuItem menuItemPlanShipDate;
        private System.Windows.Forms.ToolStripStatusLabel sbpFilter;
        private System.Windows.Forms.ToolStripStatusLabel sbpSort;
        private System.Windows.Forms.ToolStripMenuItem menuItemChangeView;
        private System.Windows.Forms.ToolStripMenuItem menuItemEditFilter;
        private System.Windows.Forms.ToolStripDropDownButton btnViewFilter;
        private System.Windows.Forms.ToolStripMenuItem miAll;
        private System.Windows.Forms.ToolStripMenuItem miUnplanned;
        private System.Windows.Forms.ToolStripMenuItem miPlanned;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem mnuBackOrder;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private System.Windows.Forms.ToolStripProgressBar pbProgress;
        private System.Windows.Forms.ToolStripMenuItem tsmnuSplitAssemblies;
        private System.Windows.Forms.ToolStripMenuItem miViewEditWorkOrder;
        private DorroTo.GroupGrid.GroupGridControl groupGrid1;

        /// <summary>
        /// Mirrors panel1.Size. The SizeSearchControl property reads and writes it.
        /// </summary>
        private System.Drawing.Size m_SizeSearchControl;
        
        #endregion

        public BaseShippingControl()
        {
            InitializeComponent();
            // The preference file sits in the same folder as the assembly that holds
            // AdvancedShippingControl, under the fixed name BaseShippingModule.xml.
            string dllPath = typeof (AdvancedShippingControl).Assembly.Location;
            m_sPreferenceFile = System.IO.Path.GetDirectoryName(dllPath) + "\\" + PREFERENCE_FILE_NAME;
            m_alWorkOrders = new WorkOrderList();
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

            // This runs whether or not disposing is true. A running search is asked to cancel
            // before the worker is disposed.
            if (backgroundWorker1 != null)
            {
                if (backgroundWorker1.IsBusy)
                {
                    backgroundWorker1.CancelAsync();
                }
                backgroundWorker1.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion

        /// <summary>
        /// The getter reads panel1 each time, so it returns the size after any splitter drag. The
        /// setter resizes the search panel directly.
        /// </summary>
        public System.Drawing.Size SizeSearchControl
        {
            get
            {
                m_SizeSearchControl = panel1.Size;
                return m_SizeSearchControl;
            }
            set
            {
                m_SizeSearchControl = value;
                panel1.Size = m_SizeSearchControl;
            }
        }

        #region Initialize

        public void Initialize(clsApplicationObject ClsAppObject, BaseDataAccess dataAccess, SchedulerConfiguration config)
        {
            // The short overload leaves the grid's context menu in place.
            Initialize(ClsAppObject, dataAccess, config, false);    
        }
        public void Initialize(clsApplicationObject ClsAppObject, BaseDataAccess dataAccess, SchedulerConfiguration config, Boolean HideContextMenuStrip )
        {
            // The adapter wraps groupGrid1 and does all loading, grouping, selection and sort
            // description work for this control.
            m_oViewAdapter = new ShippingViewGridAdapter(this.groupGrid1);
            m_oViewAdapter.AutoGroup = true;


            m_oViewAdapter.HideGroupBox = config.GroupGridHideGroupBox;
            m_oViewAdapter.CollapseGroupsWhileLoading = config.GroupGridCollapseGroupsWhileLoading;

            // Drops are accepted from the start, but groupGrid1_DragDrop still checks m_bDragDrop,
            // and searches turn AllowDrop off while they load.
            groupGrid1.AllowDrop = true;
            this.groupGrid1.StartDragCell += new iGStartDragCellEventHandler(Grid_StartDragCell);
            this.groupGrid1.DragOver += new DragEventHandler(Grid_DragOver);
            this.groupGrid1.DragEnter += new DragEventHandler(Grid_DragEnter);
            this.groupGrid1.DragDrop += new DragEventHandler(groupGrid1_DragDrop);
            this.groupGrid1.AfterContentsSorted += new EventHandler(groupGrid1_AfterContentsSorted);


            // The grid's own toolbar buttons are appended after the designer buttons already in
            // ToolStrip1.
            this.ToolStrip1.Items.AddRange(this.groupGrid1.ToolBarButtons.ToArray());

            // The inventory application object is used later only for its BusinessLogic, when the
            // work order tracking form is opened.
            m_InvAppObject = new InventoryManager.ApplicationObject();
            m_InvAppObject.Initialize(config);

            // These fields must be set before LoadPreferences, because loading the view reads
            // m_oConfig and m_oDataAccess.
            m_clsAppObject = ClsAppObject;
            m_oDataAccess = dataAccess;
            m_oConfig = config;

           // Sets m_oView from the saved view name, or to the built-in default when the file is
           // missing or cannot be read. It may raise ChangeView.
           LoadPreferences();

            // Passes the data access and configuration to the search panel and hooks its
            // StartSearch event, so every search request comes to OnStartSearch.
            InitializeStatusSearch();

            // Runs after LoadPreferences because SetSecurityToControl reads m_oView.Name.
            SetUserSecurity();

            m_oPaperWork = new Paperwork(m_oDataAccess);

            // If no view has been set yet, the default view is built, choosing the dealer or
            // non-dealer layout from the configuration. Otherwise the status bar is filled for the
            // view that was loaded.
            if (m_oView == null)
            {
                if (m_oConfig.DealerSystem)
                    m_oView = ShippingView.GenerateDefaultDealerView(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema);
                else
                    m_oView = ShippingView.GenerateDefaultView(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema);
            }
            else
            {
                RefreshStatusBar();
            }

            m_oSelectedWorkOrderList = new WorkOrderList();

            // Removes the grid's context menu only. HideContextMenu clears a different property.
            if (HideContextMenuStrip)
                this.groupGrid1.ContextMenuStrip = null;
            // The Split Assemblies menu item is shown only when the configuration allows it.
            tsmnuSplitAssemblies.Visible = m_oConfig.AllowSplitAssemblies;

            m_oViewAdapter.BackOrderedColor = m_oConfig.BackOrderedColor;

            // The selection handler is hooked last, after the adapter and the data fields exist.
            this.groupGrid1.SelectionChanged += new EventHandler(groupGrid1_SelectionChanged);            
        }

       
        #endregion

        /// <summary>
        /// Event Handler for after the content gets sorted.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void groupGrid1_AfterContentsSorted(object sender, EventArgs e)
        {
            // After the user sorts by clicking the grid, only the sort text is updated, and it is
            // marked overridden. The filter text is left as it was.
            SetStatusBar(m_oViewAdapter.GetSortDescription(), true);            
        }

        /// <summary>
        /// Handles work order groups dragged in from a shipment. It reloads their work orders,
        /// refuses a closed shipment, asks through RemoveWorkOrders for the new status and
        /// shipment, then moves the groups. Afterwards it either records a back-order reason or
        /// cancels confirmations.
        /// </summary>
        void groupGrid1_DragDrop(object sender, DragEventArgs e)
        {
            if (m_bDragDrop && e.Data.GetDataPresent(typeof(WorkOrderGroupList)))
            {
                WorkOrderGroupList oldWOGroups = (WorkOrderGroupList)e.Data.GetData(typeof(WorkOrderGroupList));

                for (int i = 0; i < oldWOGroups.Count; i++)
                {
                    WorkOrderGroup oWorkOrderGroup = oldWOGroups[i];

                    // Each dropped group is emptied and refilled from the database, so the move
                    // works on the current work orders rather than the copies the drag source
                    // held.
                    if ((oWorkOrderGroup.WorkOrders).Count > 0)
                    {
                        (oWorkOrderGroup.WorkOrders).Clear();
                    }
                    (oWorkOrderGroup.WorkOrders).AddRange(m_oDataAccess.GetWorkOrdersForShippingConform(oWorkOrderGroup.ID));

                }
                // These defaults stay in place when the dropped list is empty: shipment ID "0",
                // status 0 and no name.
                string sShipmentName = "";
                string sShipmentID = "0";
                int iStatus = 0;




                // Only the first group's shipment is read. Its status, ID and name stand for the
                // whole drop.
                if (oldWOGroups.Count > 0)
                {
                    WorkOrderGroup oWOG = oldWOGroups[0];
                    iStatus = oWOG.ShipmentStatus;
                    sShipmentID = oWOG.ShipmentID.ToString();
                    sShipmentName = oWOG.ShipmentNumber.ToString() + " - " + oWOG.ShipmentName;

                    // Status 3 is the case the warning calls a closed shipment. The drop ends
                    // here, before any dialog is shown.
                    if (iStatus == 3)
                    {
                        ZALDETIABox.Show("You can't remove WorkOrder from Closed Shipment !", "Warning");
                        return;
                    }
                }


                RemoveWorkOrders oFormAskStatus = new RemoveWorkOrders();
                oFormAskStatus.Initialize(m_oDataAccess, oldWOGroups, sShipmentID, sShipmentName, iStatus);
                
                // A result of Yes is the only one that changes anything. Every other result leaves
                // the groups where they were.
                DialogResult dr = oFormAskStatus.ShowDialog(this);

                // The dialog's shipment ID is a string and is later passed through
                // Convert.ToInt32, so it must hold a whole number.
                string sShipmentIDDialog = oFormAskStatus.ShipmentID;
                byte bStatus = oFormAskStatus.StatusWorkOrders;

                if (oFormAskStatus == null)
                {
                    oFormAskStatus.Dispose();
                    oFormAskStatus.Close();
                    oFormAskStatus = null;
                }

                // Repaints the control after the modal dialog closes.
                this.Refresh();
                
                if (dr == DialogResult.Yes)
                {
                    // Both flags are set on the dragged data object itself, so the source control
                    // can see after DoDragDrop returns that the drop succeeded and where it
                    // landed.
                    oldWOGroups.DragNDropSuccess = true;
                    oldWOGroups.DragNDropTo = this.Name;

                    // Moves every dropped group to the chosen status and to the shipment chosen in
                    // the dialog.
                    oldWOGroups.MoveTo(bStatus, Convert.ToInt32(sShipmentIDDialog));

                    // A chosen back-order reason takes precedence, and confirmations are cancelled
                    // only when no reason was given. The reason is recorded against the shipment
                    // the groups came from, not the one chosen in the dialog.
                    if (oFormAskStatus.BackOrderReasonID > 0)
                    {
                        foreach (WorkOrderGroup oWorkOrderGroup in oldWOGroups)
                        {
                            m_oDataAccess.AddBackOrderReasonToWorkOrders(oWorkOrderGroup.WorkOrders, oFormAskStatus.BackOrderReasonID, oFormAskStatus.BackOrderComment, Convert.ToInt32(sShipmentID));
                        }

                    }
                    else if (m_oConfig.ConfirmationProcess)
                    {
                        foreach (WorkOrderGroup oWorkOrderGroup in oldWOGroups)
                        {
                            // For each group, every work order gets a history entry, and then that
                            // group's confirmations are cleared in one call.
                            List<string> lstWOIDs = new List<string>();

                            foreach (WorkOrder oWorkOrder in oWorkOrderGroup.WorkOrders)
                            {
                                lstWOIDs.Add(oWorkOrder.WorkOrderID.ToString());
                                m_oDataAccess.AddWorkOrdersHistory(oWorkOrder.WorkOrderID, "Work Order Confirmation Cancelled", "Work Order Confirmation Cancelled");
                            }
                            m_oDataAccess.UpdateWorkOrderConfirmations(lstWOIDs, false);
                        }
                    }
                }
            }
        }

        void groupGrid1_SelectionChanged(object sender, EventArgs e)
        {
            // Adds up WindowCount over the selected work orders. For example, two selected rows
            // with 3 and 5 windows show "Selected window count: 8". With no selection the count
            // shows 0.
            int iCountSelectedWoWindow = 0;
			if (groupGrid1.SelectedRows.Count > 0)
			{
				foreach (WorkOrder oWorkOrder in m_oViewAdapter.GetSelectedWorkOrders())
					iCountSelectedWoWindow += oWorkOrder.WindowCount;
			}

			sbpCheckedItems.Text = "Selected window count: " + iCountSelectedWoWindow.ToString();
        }

        //---------------------------------------------------------------------------------

        private void SetUserSecurity()
        {
            // The first call applies the current flags, which are all false before any rights are
            // read, so the menu starts locked. The rights are read only when an application object
            // was given. The second call applies what was read.
            SetSecurityToControl();
            if (m_clsAppObject != null)
            {
                m_bViewEditWO = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPEditWO");
                m_bChangeStatus = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpChgStatus");
                m_bChangeShipDate = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpChgShpDate");
                m_bChangePlanShipDate = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpChgPlanShpDate");
                m_bSplitWorkOrder = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpSplitWO");
                m_bChangeCompletionDate = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpChgCompDate");
                m_bChangeLoadDate = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpChgLoadDate");
                // Drag and drop is allowed if the user may either add or edit shipments.
                m_bDragDrop = (BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpAddShip") ||
                               BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpEditShip"));
                // Edit Filter also needs the view not to be named Default, and when the menu opens
                // it also needs a per-view check.
                m_bEditFilter = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPViewEdit");
                m_isPrintDisabled = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "ShpMayPrint");
            }
            SetSecurityToControl();

        }

        private void SetSecurityToControl()
        {
            // Copies each permission flag to its menu item. contextMenu1_Opening calls this again
            // whenever rows are selected.
            miViewEditWorkOrder.Enabled = m_bViewEditWO;
            miChangeStatus.Enabled = m_bChangeStatus;
            miChangeShipDate.Enabled = m_bChangeShipDate;
            menuItemPlanShipDate.Enabled = m_bChangePlanShipDate;
            miSplitWorkOrder.Enabled = m_bSplitWorkOrder;
            menuCompletionDate.Enabled = m_bChangeCompletionDate;
            menuLoadDate.Enabled = m_bChangeLoadDate;
            // The name is compared without regard to case, so a view named "DEFAULT" also keeps
            // Edit Filter disabled.
            menuItemEditFilter.Enabled = m_bEditFilter && m_oView.Name.ToString().ToLower() != "Default".ToLower();
            // Back Order is always enabled here. The context menu disables it only when no row is
            // selected.
            mnuBackOrder.Enabled = true;
        }

        public void RefreshControl()
        {
            // Asks the search panel to search again. Searches reach this control through the
            // panel's StartSearch event.
            baseSearchControl1.DoSearch();
        }

        public IView CurrentView
        {
            get { return m_oView; }
        }

        public void HideToolbar()
        {
            ToolStrip1.Visible = false;
        }

        public void HideContextMenu()
        {
            // This clears the control's own ContextMenu property, not the grid's ContextMenuStrip.
            // The grid menu can only be removed through the HideContextMenuStrip argument of
            // Initialize.
            this.ContextMenu = null;
        }

        public WorkOrderList GetCheckedWOs()
        {
            // Returns the work orders of the grid's selected rows. There are no check boxes
            // involved.
            return m_oViewAdapter.GetSelectedWorkOrders();
        }

        //---------------------------------------------------------------------------------

        private void InitializeStatusSearch()
        {
            // Builds the status choices for the search panel. "All" covers the nine statuses
            // listed; every other choice holds exactly one status.
            StatusSearchList oStatusSearches = new StatusSearchList();
            StatusSearch oStatusSearch = null;

            oStatusSearch = new StatusSearch("All");
            oStatusSearch.Status.Add((int)ScheduledStatus.Cancelled);
            oStatusSearch.Status.Add((int)ScheduledStatus.InProduction);
            oStatusSearch.Status.Add((int)ScheduledStatus.Invoiced);
            oStatusSearch.Status.Add((int)ScheduledStatus.Manufactured);
            oStatusSearch.Status.Add((int)ScheduledStatus.NotScheduled);
            oStatusSearch.Status.Add((int)ScheduledStatus.Scheduled);
            oStatusSearch.Status.Add((int)ScheduledStatus.Shipped);
            oStatusSearch.Status.Add((int)ScheduledStatus.OrphanFactoryBuild);
            oStatusSearch.Status.Add((int)ScheduledStatus.WaitingPart);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Not Scheduled");
            oStatusSearch.Status.Add((int)ScheduledStatus.NotScheduled);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Waiting For Parts");
            oStatusSearch.Status.Add((int)ScheduledStatus.WaitingPart);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Scheduled");
            oStatusSearch.Status.Add((int)ScheduledStatus.Scheduled);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("In Production");
            oStatusSearch.Status.Add((int)ScheduledStatus.InProduction);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Manufactured");
            oStatusSearch.Status.Add((int)ScheduledStatus.Manufactured);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Shipped");
            oStatusSearch.Status.Add((int)ScheduledStatus.Shipped);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Invoiced");
            oStatusSearch.Status.Add((int)ScheduledStatus.Invoiced);
            oStatusSearches.Add(oStatusSearch);

            oStatusSearch = new StatusSearch("Cancelled");
            oStatusSearch.Status.Add((int)ScheduledStatus.Cancelled);
            oStatusSearches.Add(oStatusSearch);



            // Gives the panel the choices, data access and configuration, shows every filter
            // option, and routes its searches to OnStartSearch.
            this.baseSearchControl1.Initialize(oStatusSearches, m_oDataAccess, m_oConfig);
            this.baseSearchControl1.ShowFilter = FilterOptions.All;
            this.baseSearchControl1.StartSearch += new OnSearchHandler(OnStartSearch);
        }

        //---------------------------------------------------------------------------------

        private WorkOrderList GetSelectedWorkOrders(ref string Warning)
        {
            // Collects the selected work orders that may be moved. An assembly without a BOM and
            // with a quantity of zero or less is left out, and its number is added to Warning. The
            // caller's Warning text is appended to, so it should start empty.
            WorkOrderList oWorkOrderList = new WorkOrderList();
            WorkOrderList oViewAdapterWorkOrderList = m_oViewAdapter.GetSelectedWorkOrders();
            if (oViewAdapterWorkOrderList.Count > 0)
            {
                foreach (WorkOrder oWorkOrder in oViewAdapterWorkOrderList)
                {

                    if (oWorkOrder.ConfiguratorType == ConfiguratorTypes.Assembly)
                    {
                        if (!oWorkOrder.HaveBOM)
                        {
                            if (oWorkOrder.WorkOrderQty > 0)
                            {
                                oWorkOrderList.Add(oWorkOrder);
                            }
                            else
                            {
                                Warning = Warning + oWorkOrder.WorkOrderNumber + ", ";
                            }
                        }
                        else
                        {
                            oWorkOrderList.Add(oWorkOrder);
                        }
                    }
                    else
                    {
                        oWorkOrderList.Add(oWorkOrder);
                    }

                }

                // Drops the trailing ", ". For example, rejected numbers 101 and 102 give "101,
                // 102, ", which becomes "101, 102".
                if (Warning.Length > 0)
                {
                    Warning = Warning.Substring(0, Warning.Length - 2);
                }


                {
                    // The message takes its configurator type from the first selected work order,
                    // which need not be one of the rejected ones. With no rejections, Warning is
                    // reset to empty.
                    WorkOrder oWorkOrder = oViewAdapterWorkOrderList[0];

                    if (oWorkOrder != null)
                    {
                        if (Warning.Length > 0)
                        {
                            Warning = "You can't move workorder (" + oWorkOrder.ConfiguratorType + ") # : " + Warning + " into this shipment, because this workorders is old or not split!";
                        }
                        else
                        {
                            Warning = "";
                        }
                    }
                }
            }

            return oWorkOrderList;
        }

        private WorkOrderList GetSelectedWorkOrdersForSplitWorkOrders()
        {
            // Keeps assembly and shipping assembly work orders always. Window-and-door and kit
            // child work orders are kept only when SplitFlag is false. Any other configurator type
            // is dropped.
            WorkOrderList oWorkOrderList = new WorkOrderList();
            WorkOrderList oViewAdapterWorkOrderList = m_oViewAdapter.GetSelectedWorkOrders();

            foreach (WorkOrder oWorkOrder in oViewAdapterWorkOrderList)
            {
                //split flag==true -> do not move -> Old line
                //old WorkOrder is not for split workorder
                if (((oWorkOrder.ConfiguratorType == ConfiguratorTypes.WindowAndDoor) && !oWorkOrder.SplitFlag) ||
                     (oWorkOrder.ConfiguratorType == ConfiguratorTypes.Assembly) ||
                     (oWorkOrder.ConfiguratorType == ConfiguratorTypes.ShippingAssembly) ||
                     ((oWorkOrder.ConfiguratorType == ConfiguratorTypes.KitChild) && !oWorkOrder.SplitFlag))
                {
                    oWorkOrderList.Add(oWorkOrder);
                }
            }

            return oWorkOrderList;
        }

        /// <summary>
        /// Builds the shipments whose packing slips are to be printed for the selected work orders.
        /// Work orders with no group (an empty-Guid group ID) are collected into a new, unsaved
        /// shipment added at the end. Work orders that have a group are looked up through their
        /// shipment, restricted to rows whose slip has not been printed yet. sPackingSlipWhere
        /// gets the filter for the matched work orders, or an empty string when none has a group.
        /// </summary>
        private ShipmentList GetShipmentListforWorkOrders(out string sPackingSlipWhere)
        {
            string sWOGroupsID = string.Empty;
            string sWhere = string.Empty;
            string sWOIDS = string.Empty;
            string sLineItems = string.Empty;
            string sIDsNotIn = string.Empty;
            string sConfigTypes = string.Empty;
            string sMarkAsPrinted = string.Empty;
            sPackingSlipWhere = string.Empty;

            ShipmentList oShipmentList = new ShipmentList();
            WorkOrderList oSelectedWorkOrder = m_oViewAdapter.GetSelectedWorkOrders();
            if (oSelectedWorkOrder.Count > 0)
            {
                // Work orders with no group are gathered into this new group. It goes into a new
                // shipment only at the end, if it is not empty.
                WorkOrderGroup oNewWOG = new WorkOrderGroup();
                foreach (WorkOrder oWorkOrder in oSelectedWorkOrder)
                {
                    if (oWorkOrder.WorkOrderGroupID == System.Guid.Empty)
                    {
                        oNewWOG.WorkOrders.Add(oWorkOrder);
                    }
                    else
                    {
                        if (oWorkOrder.WorkOrderGroupID != System.Guid.Empty)
                            sWOGroupsID += "'" + oWorkOrder.WorkOrderGroupID.ToString().Trim() + "',";

                        // A work order with ID 0 is identified by its line item ID instead. Each
                        // list ends with a comma, such as "'a','b',", and the Substring calls
                        // below remove that final comma.
                        if (oWorkOrder.WorkOrderID == 0)
                            sLineItems += "'" +oWorkOrder.LineItemID.ToString().Trim() + "',";
                        else
                        {
                            // Under the FENMERO schema, work order IDs are written unquoted, while the
                            // other schema quotes them like the other ID lists.
                            if (m_oConfig.UseFENMEROSchema)
                            {
                                sWOIDS += oWorkOrder.WorkOrderID.ToString().Trim() + ",";
                            }
                            else
                            {
                                sWOIDS += "'" + oWorkOrder.WorkOrderID.ToString().Trim() + "',";
                            }
                        }
                            
                    }

                }

                // The database is queried only when at least one selected work order has a group.
                // Otherwise only the new unsaved shipment can be returned.
                if (sWOGroupsID != string.Empty)
                {
                    if (m_oConfig.UseFENMEROSchema)
                    {
                        // Selects the shipments of the chosen groups that still hold unprinted
                        // work orders, narrowed to the selected line items OR work orders. Under
                        // the UseFENMEROSchema setting, groups reach work orders through a link
                        // table. The other branch joins them directly on WorkOrderGroupID. The
                        // finished clause has the shape WHERE ShipmentID IN (SELECT ... WHERE
                        // group IN (...) AND unprinted AND (line items OR work orders)).
                        sWhere = " WHERE ShipmentID IN (" +
                                 " SELECT WOG.ShipmentID FROM dbo.WorkOrderGroups WOG WITH (NOLOCK) " +
                                 " INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOTWOG WITH (NOLOCK) ON WOTWOG.WorkOrderGroupID = WOG.WorkOrderGroupID " +
                                 " INNER JOIN dbo.WorkOrders WO WITH (NOLOCK) ON WOTWOG.WorkOrderID = WO.WorkOrderID " +
                                 " WHERE WOG.WorkOrderGroupID IN (" + sWOGroupsID.Substring(0, sWOGroupsID.Length - 1) + ") ";
                        sWhere = sWhere + " AND (WO.PackingSlipPrinted IS NULL OR WO.PackingSlipPrinted = 0) ";
                        if (!string.IsNullOrEmpty(sLineItems) || !string.IsNullOrEmpty(sWOIDS))
                        {

                            sWhere = sWhere + " AND (";

                            if (!string.IsNullOrEmpty(sLineItems))
                            {
                                sWhere = sWhere + " WO.LineItemID IN (" + sLineItems.Substring(0, sLineItems.Length - 1) + ")";
                            }

                            if (!string.IsNullOrEmpty(sLineItems) && !string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " OR ";
                            }

                            if (!string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " WO.WorkOrderID IN (" + sWOIDS.Substring(0, sWOIDS.Length - 1) + ")";
                            }

                            sWhere = sWhere + ")";
                        }
                        sWhere = sWhere + ")";
                    }
                    else
                    {
                        sWhere = " Where ShipmentID in(SELECT WOG.ShipmentID FROM WorkOrderGroup WOG WITH (Nolock) " +
                                 " INNER JOIN WorkOrders WO WITH (NOLOCK) ON WOG.WorkOrderGroupID=WO.WorkOrderGroupID " +
                                 " WHERE WOG.WorkOrderGroupID in(" + sWOGroupsID.Substring(0, sWOGroupsID.Length - 1) + ") ";
                        sWhere = sWhere + " AND (WO.PackingSlipPrinted is null or WO.PackingSlipPrinted=0) ";
                        if (!string.IsNullOrEmpty(sLineItems) || !string.IsNullOrEmpty(sWOIDS))
                        {

                            sWhere = sWhere + " AND (";

                            if (!string.IsNullOrEmpty(sLineItems))
                            {
                                sWhere = sWhere + " WO.LineItemID IN (" + sLineItems.Substring(0, sLineItems.Length - 1) + ")";
                            }

                            if (!string.IsNullOrEmpty(sLineItems) && !string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " OR ";
                            }

                            if (!string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " WO.WorkOrderID IN (" + sWOIDS.Substring(0, sWOIDS.Length - 1) + ")";
                            }

                            sWhere = sWhere + ")";
                        }
                        sWhere = sWhere + ")";
                    }

                    
                    // Loads the shipments that match the clause built above.
                    oShipmentList = m_oDataAccess.GetShipmentWhereClause(sWhere, false);

                    for (int i = 0; i < oShipmentList.Count; i++)
                    {
                        Shipment oShipment = oShipmentList[i];
                        // Fills each shipment's groups, limited to the same group, line item and
                        // work order lists. Those lists are passed as built, trailing comma
                        // included.
                        m_oDataAccess.GetWOGroups(oShipment, null, false, true, sWOGroupsID, sLineItems, sWOIDS);


                    }
                    // A second filter on the work order rows themselves, with the same unprinted
                    // and ID limits. Under the UseFENMEROSchema setting the columns are qualified
                    // with WorkOrders.
                    sWhere = " WorkOrderGroupID in(" + sWOGroupsID.Substring(0, sWOGroupsID.Length - 1) + ")";
                    
                    sWhere = sWhere + " AND (PackingSlipPrinted is null or PackingSlipPrinted=0) ";
                    if (m_oConfig.UseFENMEROSchema)
                    {
                        if (!string.IsNullOrEmpty(sLineItems) || !string.IsNullOrEmpty(sWOIDS))
                        {
                            

                            sWhere = sWhere + " AND (";

                            if (!string.IsNullOrEmpty(sLineItems))
                            {
                                sWhere = sWhere + " WorkOrders.LineItemID IN (" + sLineItems.Substring(0, sLineItems.Length - 1) + ")";
                            }

                            if (!string.IsNullOrEmpty(sLineItems) && !string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " OR ";
                            }

                            if (!string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " WorkOrders.WorkOrderID IN (" + sWOIDS.Substring(0, sWOIDS.Length - 1) + ")";
                            }

                            sWhere = sWhere + ")";
                        }
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(sLineItems) || !string.IsNullOrEmpty(sWOIDS))
                        {

                            sWhere = sWhere + " AND (";

                            if (!string.IsNullOrEmpty(sLineItems))
                            {
                                sWhere = sWhere + " LineItemID IN (" + sLineItems.Substring(0, sLineItems.Length - 1) + ")";
                            }

                            if (!string.IsNullOrEmpty(sLineItems) && !string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " OR ";
                            }

                            if (!string.IsNullOrEmpty(sWOIDS))
                            {
                                sWhere = sWhere + " WorkOrderID IN (" + sWOIDS.Substring(0, sWOIDS.Length - 1) + ")";
                            }

                            sWhere = sWhere + ")";
                        }
                    }

                    // After the shipment list is built, the filter for the matched work orders
                    // is handed back so they are flagged PackingSlipPrinted=1 once the slip is
                    // printed.
                    sPackingSlipWhere = sWhere;
                }

                // Ungrouped work orders form one extra shipment, added after the shipments read
                // from the database.
                if (oNewWOG.WorkOrders.Count > 0)
                {
                    Shipment shipment = new Shipment();
                    shipment.WorkOrderGroups.Add(oNewWOG);
                    oShipmentList.Add(shipment);
                }
            }

            // The list is empty when the selected grouped work orders have no unprinted rows left
            // and none of the selected work orders is ungrouped. PrintPackingSlip reports that
            // case as all printed.
            return oShipmentList;
        }
        //---------------------------------------------------------------------------------

        private void PrintPackingSlip()
        {
            // The selection is kept in a field because GetPathFile reads it while the reports are
            // generated.
            m_oSelectedWorkOrderList = m_oViewAdapter.GetSelectedWorkOrders();
            if (m_oSelectedWorkOrderList.Count <= 0)
            {
                ZALDETIABox.Show("Please check WorkOrders.", "Information", MessageBoxButtons.OK);
                return;
            }

            string sPackingSlipWhere;
            m_oShipmentList = GetShipmentListforWorkOrders(out sPackingSlipWhere);

            // Nothing is left to print, so no report dialog is opened.
            if (m_oShipmentList.Count == 0)
            {
                ZALDETIABox.Show("All Item(s) have been printed.", "Information", MessageBoxButtons.OK);
                return;
            }
            // The user's default packing slip reports come first, followed by the standard active
            // ones. hasDefault and hasStandard report whether either lookup found a report.
            ArrayList alWO = m_oDataAccess.GetAllScheduleDefaultActiveReports(m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.PackingSlip);
            ArrayList lstReports = new ArrayList();
            bool hasDefault = false;
            bool hasStandard = false;
            lstReports = ViewReporting.GetReportAndSubReports(alWO, ref hasDefault, SchedulerActiveReportTypes.PackingSlip);
            alWO = m_oDataAccess.GetAllScheduleActiveReports(true, m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.PackingSlip);
            lstReports.AddRange(ViewReporting.GetReportAndSubReports(alWO, ref hasStandard, SchedulerActiveReportTypes.PackingSlip));

            this.Cursor = Cursors.Default;
            if (hasDefault || hasStandard)
            {
                this.Cursor = Cursors.WaitCursor;
                // For each report, the reporting logic calls GetPathFile to get a fresh XML data
                // file. The chooser then sends print and view requests to the variants that use
                // those files instead of building data themselves.
                ViewReportingLogic viewReportingLogic = new ViewReportingLogic(lstReports,m_oConfig);
                viewReportingLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(GetPathFile);
                ReportChooser rptChooser = new ReportChooser(lstReports);
                rptChooser.PrintReports += new ReportChooser.OnPrintReportsHandler(viewReportingLogic.PrintReportsWithoutCreatingData);

                rptChooser.ViewReportObject += new ReportChooser.OnViewReportHandlerObject(viewReportingLogic.ViewReportWithoutCreatingData);
                
                // && binds tighter than ||. Work orders are marked printed when both the chooser
                // and the logic returned OK, or whenever PrintClicked is set, whatever the chooser
                // returned.
                if (rptChooser.ShowDialog(this) == System.Windows.Forms.DialogResult.OK
                    && viewReportingLogic.DialogResult == System.Windows.Forms.DialogResult.OK || viewReportingLogic.PrintClicked)
                {
                    // Builds a group filter with each group ID listed once. For example, two work
                    // orders in group g1 and one in g2 give " WOWOG.WorkOrderGroupID IN
                    // ('g1','g2')".
                    List<string> lstWOGroup = new List<string>();
                    string sWoGroups = " WOWOG.WorkOrderGroupID IN (";
                    foreach (WorkOrder oWorkOrder in m_oSelectedWorkOrderList)
                    {
                        if (!lstWOGroup.Contains(oWorkOrder.WorkOrderGroupID.ToString()))
                        {
                            lstWOGroup.Add(oWorkOrder.WorkOrderGroupID.ToString());
                            sWoGroups += "'" + oWorkOrder.WorkOrderGroupID.ToString() + "',";
                        }
                    }
                    sWoGroups = sWoGroups.Substring(0, sWoGroups.Length - 1) + ")"; //to remove the extra ,
                    // The row filter from GetShipmentListforWorkOrders exists only when some
                    // selected work order had a group. The group-based update runs in every case.
                    if (sPackingSlipWhere != string.Empty)
                        m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sPackingSlipWhere, "PackingSlipPrinted=1");
                    m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sWoGroups, "PackingSlipPrinted=1");
                }
                rptChooser.Close();
                rptChooser.Dispose();
                rptChooser = null;

                // The temporary report data files are removed once the chooser has closed.
                viewReportingLogic.DeleteDataSourceFiles();
                viewReportingLogic = null;
                this.Cursor = Cursors.Default;
            }
            else
            {
                // Shown when neither the default nor the standard lookup found a packing slip
                // report.
                ZALDETIABox.Show("Could not find a Packing Slip report; check Setup->Reports to make sure that you have one defined.", "Error", MessageBoxButtons.OK);
            }
        }

        private string GetPathFile(int Type, ZALDETIA.CommonLibrary.IActiveReport oIActiveReport)
        {
            // Each call writes a new file, named with a fresh GUID, in the assembly's folder. The
            // packing slip is built from the shipments and selection kept by PrintPackingSlip, the
            // search panel's filters and status, and ExistWorkOrders. The file's path is returned.
            string dllPath = typeof(BaseShippingControl).Assembly.Location;
            string sPathFileXML = System.IO.Path.GetDirectoryName(dllPath) + "\\" + Guid.NewGuid().ToString() + ".xml";
            m_oPaperWork.GeneratePackingSlip(m_oShipmentList, sPathFileXML, oIActiveReport.ViewID.ToString(), Paperwork.PaperWorkLocation.Bottom, m_oSelectedWorkOrderList, this.baseSearchControl1.Filters, this.baseSearchControl1.CurrentStatus, this.ExistWorkOrders);
            return sPathFileXML;
        }

        //---------------------------------------------------------------------------------
        /// <summary>
        /// It will let usw view the shipping data of selcted WOs
        /// </summary>
        private void ViewShippingDetails()
        {
            // Opens the details form for the selection. RefreshWorkOrders is raised only if the
            // form closes with OK and reports that something changed. An empty selection does
            // nothing.
            WorkOrderList oWorkOrderList = this.m_oViewAdapter.GetSelectedWorkOrders();
			if (oWorkOrderList != null && oWorkOrderList.Count > 0)
			{
				FormWOsShippingDetails oForm = new FormWOsShippingDetails();
				oForm.Initialize(m_oDataAccess, oWorkOrderList, ShippingWOsViewTypes.ShippingDetails, m_oConfig);
				DialogResult dr = oForm.ShowDialog();

				if (dr == DialogResult.OK && oForm.IsDirty && RefreshWorkOrders != null)
					RefreshWorkOrders();
			}
        }

        //---------------------------------------------------------------------------------

        private void EditStatus()
        {
            // Every Edit method follows the same pattern: show the wait cursor, give the selection
            // to the host's handler, and search again only when the handler returns true. Without
            // a subscriber nothing changes.
            this.Cursor = Cursors.WaitCursor;

            WorkOrderList oWorkOrderList = this.m_oViewAdapter.GetSelectedWorkOrders();

            if (ChangeStatus != null)
            {
                if (ChangeStatus(oWorkOrderList))
                {
                    baseSearchControl1.DoSearch();
                }
            }

            this.Cursor = Cursors.Default;
        }



        private void EditCompletionDate()
        {
            this.Cursor = Cursors.WaitCursor;

            WorkOrderList oWorkOrderList = this.m_oViewAdapter.GetSelectedWorkOrders();
            // The null check comes first, so the handler is never invoked when no one has
            // subscribed.
            if (ChangeCompletionDate != null && ChangeCompletionDate(oWorkOrderList))
            {
                baseSearchControl1.DoSearch();
            }
            
            this.Cursor = Cursors.Default;
        }


        private void EditShipDate()
        {
            this.Cursor = Cursors.WaitCursor;

            WorkOrderList oWorkOrderList = this.m_oViewAdapter.GetSelectedWorkOrders();

            if (ChangeShipDate != null)
            {
                // true asks the host for the actual ship date, matching the "Change Actual Ship
                // Date" menu item.
                if (ChangeShipDate(oWorkOrderList, true))
                {
                    baseSearchControl1.DoSearch();
                }
            }
            
            this.Cursor = Cursors.Default;
        }

        private void EditPlanShipDate()
        {
            this.Cursor = Cursors.WaitCursor;

            WorkOrderList oWorkOrderList = this.m_oViewAdapter.GetSelectedWorkOrders();

            if (ChangeShipDate != null)
            {
                // false asks the host for the plan ship date, matching the "Change Plan Ship Date"
                // menu item.
                if (ChangeShipDate(oWorkOrderList, false))
                {
                    baseSearchControl1.DoSearch();
                }
            }
            this.Cursor = Cursors.Default;
        }

        private void EditLoadDate()
        {
            this.Cursor = Cursors.WaitCursor;

            WorkOrderList oWorkOrderList = this.m_oViewAdapter.GetSelectedWorkOrders();

            if (ChangeLoadDate != null)
            {
                if (ChangeLoadDate(oWorkOrderList))
                {
                    baseSearchControl1.DoSearch();
                }
            }

            this.Cursor = Cursors.Default;
        }

        private void SplitWorkOrder()
        {
            bool bRefreshWorkOrders = false;

            this.Cursor = Cursors.WaitCursor;
            // Only the work orders that GetSelectedWorkOrdersForSplitWorkOrders accepts reach the
            // handler. If none qualify, no event is raised.
            WorkOrderList oWorkOrderList = GetSelectedWorkOrdersForSplitWorkOrders();
            if (oWorkOrderList.Count > 0)
            {
                if (SplitWorkOrders != null)
                {
                    // The handler decides whether a reload is needed. A reload goes through
                    // RefreshWorkOrders, not through a local search.
                    SplitWorkOrders(oWorkOrderList, ref bRefreshWorkOrders);
                    if (bRefreshWorkOrders)
                    {
                        if (RefreshWorkOrders != null)
                            RefreshWorkOrders();
                    }
                }
            }
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Set by the host and passed on to packing slip generation.
        /// </summary>
        public System.Collections.ArrayList ExistWorkOrders
        {
            get { return m_ExistWorkOrders; }
            set { m_ExistWorkOrders = value; }
        }
        public System.Collections.ArrayList ExistLineItems
        {
            get { return m_ExistLineItems; }
            set { m_ExistLineItems = value; }
        }
        //#############################################################################

        #region "Preferences"
        private void LoadPreferences()
        {
            // With no preference file, the default view is used and ChangeView is raised.
            if (!System.IO.File.Exists(m_sPreferenceFile))
            {
                LoadDefaultPreferences();
                return;
            }

            try
            {
                XmlNode node;
                // Setting XmlResolver to null stops the document from resolving outside resources
                // such as a DTD while it loads.
                XmlTextReader rdr = new XmlTextReader(m_sPreferenceFile);
                rdr.XmlResolver = null;
                XmlDocument doc = new XmlDocument();
                doc.Load(rdr);
                XmlNode root = doc.DocumentElement;
                XmlNode viewNode = null;

                viewNode = root.SelectSingleNode("view");
                if (viewNode != null)
                {
                    // Only the name chooses the view. A view element that lacks id or name throws
                    // a NullReferenceException, which the catch turns into the default view.
                    node = viewNode.SelectSingleNode("id");
                    string id = node.InnerText;
                    node = viewNode.SelectSingleNode("name");
                    string name = node.InnerText;
                    SetViewByName(name);
                }
                rdr.Close();
            }
            catch (Exception ex)
            {
                // A file that cannot be read falls back to the default view. The error is only
                // written to the console.
                Console.WriteLine(ex.Message);
                LoadDefaultPreferences();
                return;
            }
        }

        private void SetViewByName(string ViewName)
        {
            // The default view is built first, so a name that matches nothing, or the name
            // "Default", ends on the default view.
            if (m_oConfig.DealerSystem)
                m_oView = ShippingView.GenerateDefaultDealerView(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema); //load the default view too
            else
                m_oView = ShippingView.GenerateDefaultView(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema); //load the default view too

            if (ViewName != "Default")
            {
                // The first shipping view whose name matches exactly, including case, replaces the
                // default.
                ArrayList alViews = m_oDataAccess.GetAllViews(ViewTypes.Shipping);
                for (int i = 0; i < alViews.Count; i++)
                {
                    ZALDETIA.View.IView oView = (ZALDETIA.View.IView)alViews[i];
                    if (oView.Name == ViewName)
					{
                        m_oView = oView;
						break;
					}
                }
            }

            // Refreshes the status bar and tells the host that the view changed.
            RefreshStatusBar();

            if (ChangeView != null)
                ChangeView();
        }

        private void LoadDefaultPreferences()
        {
            // The status bar is not refreshed here. Initialize refreshes it once m_oView is set.
            if (m_oConfig.DealerSystem)
                m_oView = ShippingView.GenerateDefaultDealerView(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema); //load the default view too
            else
                m_oView = ShippingView.GenerateDefaultView(m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema); //load the default view too

            if (ChangeView != null)
                ChangeView();
        }

        private void SavePreferences()
        {
            try
            {
                // The old file is deleted first because the file is left hidden, and creating over
                // a hidden file fails on Windows.
                if (System.IO.File.Exists(m_sPreferenceFile))
                    System.IO.File.Delete(m_sPreferenceFile);
                // The file is written as ASCII, so any non-ASCII character in a view name is saved
                // as '?'. The layout is BaseShippingModulePreferences, then view, then id and
                // name, which is what LoadPreferences reads.
                System.Xml.XmlTextWriter wr = new System.Xml.XmlTextWriter(m_sPreferenceFile, System.Text.Encoding.ASCII);
                wr.Formatting = System.Xml.Formatting.Indented;
                wr.WriteStartDocument();

                wr.WriteStartElement("BaseShippingModulePreferences");

                wr.WriteStartElement("view");
                wr.WriteElementString("id", m_oView.ID.ToString());
                wr.WriteElementString("name", m_oView.Name);
                wr.WriteEndElement();

                wr.WriteEndElement();
                wr.WriteEndDocument();
                wr.Close();
                // Marks the file hidden. That is the reason the next save deletes it before
                // writing.
                System.IO.File.SetAttributes(m_sPreferenceFile, System.IO.FileAttributes.Hidden);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }
        #endregion "Preferences"

        //#############################################################################
        //This function is for updating Status Window filter, both design and run-time operations
        private void RefreshStatusBar()
        {
            // Builds the sort text from the override sorts if there are any, otherwise from the
            // default sort fields, otherwise "None". It then joins every field filter, and passes
            // both strings to SetStatusBar.
            string filters = string.Empty;
            string sSorts = string.Empty;

            bool bIsSortOverriden = false;
            // The cast gives access to DefaultSortFields. A view that is not a BaseView throws
            // InvalidCastException here.
            BaseView oView = (BaseView)this.m_oView;

            sbpEmpty.Text = "Current View: " + m_oView.Name;

            // An override sort marks the text as overridden. Override columns whose index lies
            // beyond the field count are skipped.
            if (oView.ViewSortFields.Count > 0)
            {
                bIsSortOverriden = true;
                foreach (object viewSortfield in oView.ViewSortFields)
                {
                    if (viewSortfield is SortByViewColumn)
                    {
                        if (((SortByViewColumn)viewSortfield).SortField <= this.m_oView.Fields.Count - 1)
                        {
                            if (sSorts != string.Empty)
                            {
                                sSorts += ", " + this.m_oView.Fields[((SortByViewColumn)viewSortfield).SortField].ToString();
                            }
                            else
                            {
                                sSorts += this.m_oView.Fields[((SortByViewColumn)viewSortfield).SortField].ToString();
                            }
                        }
                    }
                    else
                    {
                        if (((SortByViewColumnDesc)viewSortfield).SortField <= this.m_oView.Fields.Count - 1)
                        {
                            if (sSorts != string.Empty)
                            {
                                sSorts += ", " + this.m_oView.Fields[((SortByViewColumnDesc)viewSortfield).SortField].ToString();
                            }
                            else
                            {
                                sSorts += this.m_oView.Fields[((SortByViewColumnDesc)viewSortfield).SortField].ToString();
                            }
                        }
                    }
                }
            }
            else if (oView.DefaultSortFields.Count > 0)
            {
                // Both arrays are sized by DefaultSortFields.Count but filled from fields with
                // DefaultSortIndex >= 0, so the code relies on those two counts being equal.
                string[] sDefaultSorts = new string[oView.DefaultSortFields.Count];
                int[] iIndexes = new int[oView.DefaultSortFields.Count];
                int iCount = 0;
                foreach (ViewField oField in this.m_oView.Fields)
                {
                    if (oField.DefaultSortIndex >= 0)
                    {
                        iIndexes[iCount] = oField.DefaultSortIndex;
                        sDefaultSorts[iCount] = oField.Name;
                        iCount++;
                    }
                }

                //sorting
                for (int j = iIndexes.Length - 1; j > 0; j--)
                {
                    string temp = "";
                    int itemp = 0;
                    for (int i = 0; i < j; i++)
                    {
                        if (iIndexes[i] > iIndexes[i + 1])
                        {
                            itemp = iIndexes[i + 1];
                            iIndexes[i + 1] = iIndexes[i];
                            iIndexes[i] = itemp;

                            temp = sDefaultSorts[i + 1];
                            sDefaultSorts[i + 1] = sDefaultSorts[i];
                            sDefaultSorts[i] = temp;
                        }
                    }
                }

                // The bubble sort above has put the names in DefaultSortIndex order. For example,
                // indexes [2,0,1] with names [C,A,B] become [0,1,2] and the text "A, B, C".
                for (int i = 0; i < sDefaultSorts.Length; i++)
                {
                    if (sSorts != string.Empty)
                    {
                        sSorts += ", " + sDefaultSorts[i]; ;
                    }
                    else
                    {
                        sSorts += sDefaultSorts[i];
                    }

                }
            }
            else
            {
                sSorts = "None";
            }

            //Get default ViewFilters
            foreach (ViewField oField in this.m_oView.Fields)
            {
                // Each filtered field adds "(Name filter ... )", and every field after the first
                // is led by its own operand in upper case. For example, A with "= 'X'" and B with
                // operand And and "> 5" give "(A = 'X' ) AND (B > 5 )".
                if (oField.Filters.Count > 0)
                {
                    if (filters.Length > 0)
                    {
                        filters += " " + oField.FilterOperand.ToString().ToUpper() + " ";
                    }

                    filters += "(" + oField.Name + " ";

                    foreach (string sFilter in oField.Filters)
                    {
                        filters += sFilter.Trim() + " ";
                    }

                    filters += ")";
                }
            }

            SetStatusBar(filters, sSorts, bIsSortOverriden);
        }

        //This function is for updating Status Window, only run-time usage
        private void SetStatusBar(string sFilters, string sSorts, bool bIsSortOverriden)
        {
            // A call from another thread is sent to the control's thread with Invoke, using the
            // same three arguments, and returns when that call ends.
            if (this.InvokeRequired == true)
            {
                PopulateStatusBar oTempDelegate =
                    new PopulateStatusBar(SetStatusBar);

                object[] arrArgs = new object[3];

                arrArgs[0] = sFilters;
                arrArgs[1] = sSorts;
                arrArgs[2] = bIsSortOverriden;

                this.Invoke(oTempDelegate, arrArgs);

                return;
            }

            //Only update at run-time
            if (sFilters != string.Empty)
            {
                sbpFilter.Text = "Filter : " + sFilters;
            }
            else
            {
                sbpFilter.Text = "Filter : None";
            }

            // An empty sort string leaves the sort label as it was.
            if (sSorts != string.Empty)
            {
                if (bIsSortOverriden == true)
                {
                    sbpSort.Text = "Sort [overridden] : " + sSorts;
                }
                else
                {
                    sbpSort.Text = "Sort : " + sSorts;
                }
            }
        }

        /// <summary>
        /// This function is for updating Status Window, only run-time usage
        /// It will just update Sort information in the status bar.
        /// </summary>
        /// <param name="sSorts"></param>
        /// <param name="bIsSortOverriden"></param>
        private void SetStatusBar(string sSorts,
                                  bool bIsSortOverriden)
        {
            // The same thread hand-off as the three-argument overload. The filter label is not
            // touched.
            if (this.InvokeRequired == true)
            {
                PopulateStatusBarSearch oTempDelegate =
                    new PopulateStatusBarSearch(SetStatusBar);

                object[] arrArgs = new object[2];

                arrArgs[0] = sSorts;
                arrArgs[1] = bIsSortOverriden;

                this.Invoke(oTempDelegate, arrArgs);

                return;
            }

            //Only update at run-time
            if (sSorts != string.Empty)
            {
                if (bIsSortOverriden == true)
                {
                    sbpSort.Text = "Sort [overridden] : " + sSorts;
                }
                else
                {
                    sbpSort.Text = "Sort : " + sSorts;
                }
            }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnPackingSlip = new System.Windows.Forms.ToolStripButton();
            this.btnShippingDetails = new System.Windows.Forms.ToolStripButton();
            this.btnViewFilter = new System.Windows.Forms.ToolStripDropDownButton();
            this.miAll = new System.Windows.Forms.ToolStripMenuItem();
            this.miPlanned = new System.Windows.Forms.ToolStripMenuItem();
            this.miUnplanned = new System.Windows.Forms.ToolStripMenuItem();
            this.btnPrint = new System.Windows.Forms.ToolStripButton();
            this.panel1 = new System.Windows.Forms.Panel();
            this.baseSearchControl1 = new ZALDETIA.SchedulerNET.ShippingRevised.BaseSearchControl();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.contextMenu1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miViewEditWorkOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.miChangeStatus = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemPlanShipDate = new System.Windows.Forms.ToolStripMenuItem();
            this.miChangeShipDate = new System.Windows.Forms.ToolStripMenuItem();
            this.menuCompletionDate = new System.Windows.Forms.ToolStripMenuItem();
            this.menuLoadDate = new System.Windows.Forms.ToolStripMenuItem();
            this.miSplitWorkOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuBackOrder = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuSplitAssemblies = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.menuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.miDefaultSort = new System.Windows.Forms.ToolStripMenuItem();
            this.miCustomSort = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemChangeView = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemEditFilter = new System.Windows.Forms.ToolStripMenuItem();
            this.splitter2 = new System.Windows.Forms.Splitter();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupGrid1 = new DorroTo.GroupGrid.GroupGridControl("YOUR_GROUPGRID_LICENSE_KEY");
            this.sbListView = new System.Windows.Forms.StatusStrip();
            this.sbpEmpty = new System.Windows.Forms.ToolStripStatusLabel();
            this.pbProgress = new System.Windows.Forms.ToolStripProgressBar();
            this.sbpFilter = new System.Windows.Forms.ToolStripStatusLabel();
            this.sbpSort = new System.Windows.Forms.ToolStripStatusLabel();
            this.sbpCheckedItems = new System.Windows.Forms.ToolStripStatusLabel();
            this.sbpAllItems = new System.Windows.Forms.ToolStripStatusLabel();
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.ToolStrip1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.contextMenu1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupGrid1)).BeginInit();
            this.sbListView.SuspendLayout();
            this.SuspendLayout();
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnPackingSlip,
            this.btnShippingDetails,
            this.btnViewFilter,
            this.btnPrint});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 0);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Size = new System.Drawing.Size(928, 25);
            this.ToolStrip1.TabIndex = 0;
            // 
            // btnPackingSlip
            // 
            this.btnPackingSlip.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPPackingSlip;
            this.btnPackingSlip.Name = "btnPackingSlip";
            this.btnPackingSlip.Size = new System.Drawing.Size(82, 22);
            this.btnPackingSlip.Text = "Packing Slip";
            this.btnPackingSlip.Click += new System.EventHandler(this.btnPackingSlip_Click);
            // 
            // btnShippingDetails
            // 
            this.btnShippingDetails.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPShippingDetails;
            this.btnShippingDetails.Name = "btnShippingDetails";
            this.btnShippingDetails.Size = new System.Drawing.Size(102, 22);
            this.btnShippingDetails.Text = "Shipping Details";
            this.btnShippingDetails.ToolTipText = "View Shipping Details";
            this.btnShippingDetails.Click += new System.EventHandler(this.btnShippingDetails_Click);
            // 
            // btnViewFilter
            // 
            this.btnViewFilter.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miAll,
            this.miPlanned,
            this.miUnplanned});
            this.btnViewFilter.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPViewOrder;
            this.btnViewFilter.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnViewFilter.Name = "btnViewFilter";
            this.btnViewFilter.Size = new System.Drawing.Size(58, 22);
            this.btnViewFilter.Text = "View";
            // 
            // miAll
            // 
            this.miAll.Name = "miAll";
            this.miAll.Size = new System.Drawing.Size(136, 22);
            this.miAll.Text = "All";
            this.miAll.Click += new System.EventHandler(this.miAll_Click);
            // 
            // miPlanned
            // 
            this.miPlanned.Name = "miPlanned";
            this.miPlanned.Size = new System.Drawing.Size(136, 22);
            this.miPlanned.Text = "Planned";
            this.miPlanned.Click += new System.EventHandler(this.miPlanned_Click);
            // 
            // miUnplanned
            // 
            this.miUnplanned.Checked = true;
            this.miUnplanned.CheckState = System.Windows.Forms.CheckState.Checked;
            this.miUnplanned.Name = "miUnplanned";
            this.miUnplanned.Size = new System.Drawing.Size(136, 22);
            this.miUnplanned.Text = "Unplanned";
            this.miUnplanned.Click += new System.EventHandler(this.miUnplanned_Click);
            // 
            // btnPrint
            // 
            this.btnPrint.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPPrintedFlag;
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(49, 22);
            this.btnPrint.Text = "Print";
            this.btnPrint.Visible = false;
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.Control;
            this.panel1.Controls.Add(this.baseSearchControl1);
            this.panel1.Controls.Add(this.splitter1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 25);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(256, 711);
            this.panel1.TabIndex = 1;
            // 
            // baseSearchControl1
            // 
            this.baseSearchControl1.AutoScroll = true;
            this.baseSearchControl1.BackColor = System.Drawing.SystemColors.Window;
            this.baseSearchControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.baseSearchControl1.Location = new System.Drawing.Point(0, 0);
            this.baseSearchControl1.Name = "baseSearchControl1";
            this.baseSearchControl1.Size = new System.Drawing.Size(256, 707);
            this.baseSearchControl1.StatusSearch = ZALDETIA.CommonLibrary.Scheduling.SchedulingStatusTypes.All;
            this.baseSearchControl1.TabIndex = 3;
            // 
            // splitter1
            // 
            this.splitter1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.splitter1.Location = new System.Drawing.Point(0, 707);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(256, 4);
            this.splitter1.TabIndex = 2;
            this.splitter1.TabStop = false;
            // 
            // contextMenu1
            // 
            this.contextMenu1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miViewEditWorkOrder,
            this.miChangeStatus,
            this.menuItemPlanShipDate,
            this.miChangeShipDate,
            this.menuCompletionDate,
            this.menuLoadDate,
            this.miSplitWorkOrder,
            this.mnuBackOrder,
            this.tsmnuSplitAssemblies,
            this.toolStripSeparator2,
            this.menuItem2,
            this.menuItemChangeView,
            this.menuItemEditFilter});
            this.contextMenu1.Name = "contextMenu1";
            this.contextMenu1.Size = new System.Drawing.Size(276, 274);
            this.contextMenu1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenu1_Opening);
            // 
            // miViewEditWorkOrder
            // 
            this.miViewEditWorkOrder.Name = "miViewEditWorkOrder";
            this.miViewEditWorkOrder.Size = new System.Drawing.Size(275, 22);
            this.miViewEditWorkOrder.Text = "View/Edit Work Order...";
            this.miViewEditWorkOrder.Click += new System.EventHandler(this.mnuViewEditWorkOrder_Click);
            // 
            // miChangeStatus
            // 
            this.miChangeStatus.MergeIndex = 5;
            this.miChangeStatus.Name = "miChangeStatus";
            this.miChangeStatus.Size = new System.Drawing.Size(275, 22);
            this.miChangeStatus.Text = "Change Status... ";
            this.miChangeStatus.Click += new System.EventHandler(this.miChangeStatus_Click);
            // 
            // menuItemPlanShipDate
            // 
            this.menuItemPlanShipDate.MergeIndex = 6;
            this.menuItemPlanShipDate.Name = "menuItemPlanShipDate";
            this.menuItemPlanShipDate.Size = new System.Drawing.Size(275, 22);
            this.menuItemPlanShipDate.Text = "Change Plan Ship Date...";
            this.menuItemPlanShipDate.Click += new System.EventHandler(this.menuItemPlanShipDate_Click);
            // 
            // miChangeShipDate
            // 
            this.miChangeShipDate.MergeIndex = 7;
            this.miChangeShipDate.Name = "miChangeShipDate";
            this.miChangeShipDate.Size = new System.Drawing.Size(275, 22);
            this.miChangeShipDate.Text = "Change Actual Ship Date...";
            this.miChangeShipDate.Click += new System.EventHandler(this.miChangeShipDate_Click);
            // 
            // menuCompletionDate
            // 
            this.menuCompletionDate.MergeIndex = 8;
            this.menuCompletionDate.Name = "menuCompletionDate";
            this.menuCompletionDate.Size = new System.Drawing.Size(275, 22);
            this.menuCompletionDate.Text = "Change Plan Completion Date...";
            this.menuCompletionDate.Click += new System.EventHandler(this.menuCompletionDate_Click);
            // 
            // menuLoadDate
            // 
            this.menuLoadDate.MergeIndex = 9;
            this.menuLoadDate.Name = "menuLoadDate";
            this.menuLoadDate.Size = new System.Drawing.Size(275, 22);
            this.menuLoadDate.Text = "Change Load Date...";
            this.menuLoadDate.Click += new System.EventHandler(this.menuLoadDate_Click);
            // 
            // miSplitWorkOrder
            // 
            this.miSplitWorkOrder.MergeIndex = 10;
            this.miSplitWorkOrder.Name = "miSplitWorkOrder";
            this.miSplitWorkOrder.Size = new System.Drawing.Size(275, 22);
            this.miSplitWorkOrder.Text = "Split Work Order... ";
            this.miSplitWorkOrder.Click += new System.EventHandler(this.miSplitWorkOrder_Click);
            // 
            // mnuBackOrder
            // 
            this.mnuBackOrder.Name = "mnuBackOrder";
            this.mnuBackOrder.Size = new System.Drawing.Size(275, 22);
            this.mnuBackOrder.Text = "Mark as Back Ordered...";
            this.mnuBackOrder.Click += new System.EventHandler(this.mnuBackOrder_Click);
            // 
            // tsmnuSplitAssemblies
            // 
            this.tsmnuSplitAssemblies.Name = "tsmnuSplitAssemblies";
            this.tsmnuSplitAssemblies.Size = new System.Drawing.Size(275, 22);
            this.tsmnuSplitAssemblies.Text = "Split Assemblies and Add to Shipment...";
            this.tsmnuSplitAssemblies.Click += new System.EventHandler(this.tsmnuSplitAssemblies_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(272, 6);
            // 
            // menuItem2
            // 
            this.menuItem2.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miDefaultSort,
            this.miCustomSort});
            this.menuItem2.MergeIndex = 12;
            this.menuItem2.Name = "menuItem2";
            this.menuItem2.Size = new System.Drawing.Size(275, 22);
            this.menuItem2.Text = "Sort";
            // 
            // miDefaultSort
            // 
            this.miDefaultSort.MergeIndex = 0;
            this.miDefaultSort.Name = "miDefaultSort";
            this.miDefaultSort.Size = new System.Drawing.Size(190, 22);
            this.miDefaultSort.Text = "Clear Overridden Sort";
            this.miDefaultSort.Click += new System.EventHandler(this.miDefaultSort_Click);
            // 
            // miCustomSort
            // 
            this.miCustomSort.MergeIndex = 1;
            this.miCustomSort.Name = "miCustomSort";
            this.miCustomSort.Size = new System.Drawing.Size(190, 22);
            this.miCustomSort.Text = "Custom Sort...";
            this.miCustomSort.Click += new System.EventHandler(this.miCustomSort_Click);
            // 
            // menuItemChangeView
            // 
            this.menuItemChangeView.MergeIndex = 13;
            this.menuItemChangeView.Name = "menuItemChangeView";
            this.menuItemChangeView.Size = new System.Drawing.Size(275, 22);
            this.menuItemChangeView.Text = "Change Current View...";
            this.menuItemChangeView.Click += new System.EventHandler(this.menuItemChangeView_Click);
            // 
            // menuItemEditFilter
            // 
            this.menuItemEditFilter.MergeIndex = 14;
            this.menuItemEditFilter.Name = "menuItemEditFilter";
            this.menuItemEditFilter.Size = new System.Drawing.Size(275, 22);
            this.menuItemEditFilter.Text = "View/Edit Filter...";
            this.menuItemEditFilter.Click += new System.EventHandler(this.menuItemEditFilter_Click);
            // 
            // splitter2
            // 
            this.splitter2.Location = new System.Drawing.Point(256, 25);
            this.splitter2.Name = "splitter2";
            this.splitter2.Size = new System.Drawing.Size(3, 711);
            this.splitter2.TabIndex = 2;
            this.splitter2.TabStop = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.groupGrid1);
            this.panel2.Controls.Add(this.sbListView);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(259, 25);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(669, 711);
            this.panel2.TabIndex = 3;
            // 
            // groupGrid1
            // 
            this.groupGrid1.ContextMenuStrip = this.contextMenu1;
            this.groupGrid1.DefaultCol.AllowGrouping = false;
            this.groupGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupGrid1.ForeColor = System.Drawing.SystemColors.WindowText;
            this.groupGrid1.GridLines.Horizontal = new iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.groupGrid1.GridLines.HorizontalLastRow = new iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.groupGrid1.GridLines.Vertical = new iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.groupGrid1.GridLines.VerticalLastCol = new iGPenStyle(System.Drawing.SystemColors.ControlDark, 0, System.Drawing.Drawing2D.DashStyle.Solid);
            this.groupGrid1.Header.Height = 19;
            this.groupGrid1.Location = new System.Drawing.Point(0, 0);
            this.groupGrid1.Name = "groupGrid1";
            this.groupGrid1.RowMode = true;
            this.groupGrid1.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
            this.groupGrid1.Size = new System.Drawing.Size(669, 689);
            this.groupGrid1.SummaryRowColors = new System.Drawing.Color[] {
        System.Drawing.Color.LightBlue,
        System.Drawing.Color.LightGreen,
        System.Drawing.Color.LightYellow,
        System.Drawing.Color.LightSkyBlue,
        System.Drawing.Color.LightSeaGreen,
        System.Drawing.Color.LightGoldenrodYellow};
            this.groupGrid1.TabIndex = 6;
            this.groupGrid1.TreeCol = null;
            this.groupGrid1.TreeLines.Color = System.Drawing.SystemColors.WindowText;
            // 
            // sbListView
            // 
            this.sbListView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.sbpEmpty,
            this.pbProgress,
            this.sbpFilter,
            this.sbpSort,
            this.sbpCheckedItems,
            this.sbpAllItems});
            this.sbListView.Location = new System.Drawing.Point(0, 689);
            this.sbListView.Name = "sbListView";
            this.sbListView.Size = new System.Drawing.Size(669, 22);
            this.sbListView.SizingGrip = false;
            this.sbListView.TabIndex = 4;
            // 
            // sbpEmpty
            // 
            this.sbpEmpty.Name = "sbpEmpty";
            this.sbpEmpty.Size = new System.Drawing.Size(341, 17);
            this.sbpEmpty.Spring = true;
            this.sbpEmpty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // pbProgress
            // 
            this.pbProgress.Name = "pbProgress";
            this.pbProgress.Size = new System.Drawing.Size(100, 16);
            this.pbProgress.Visible = false;
            // 
            // sbpFilter
            // 
            this.sbpFilter.Name = "sbpFilter";
            this.sbpFilter.Size = new System.Drawing.Size(31, 17);
            this.sbpFilter.Text = "Filter";
            // 
            // sbpSort
            // 
            this.sbpSort.Name = "sbpSort";
            this.sbpSort.Size = new System.Drawing.Size(27, 17);
            this.sbpSort.Text = "Sort";
            // 
            // sbpCheckedItems
            // 
            this.sbpCheckedItems.Name = "sbpCheckedItems";
            this.sbpCheckedItems.Size = new System.Drawing.Size(136, 17);
            this.sbpCheckedItems.Text = " Selected window count : 0";
            // 
            // sbpAllItems
            // 
            this.sbpAllItems.Name = "sbpAllItems";
            this.sbpAllItems.Size = new System.Drawing.Size(119, 17);
            this.sbpAllItems.Text = " Total window count : 0";
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.WorkerReportsProgress = true;
            this.backgroundWorker1.WorkerSupportsCancellation = true;
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorker1_RunWorkerCompleted);
            this.backgroundWorker1.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorker1_ProgressChanged);
            // 
            // BaseShippingControl
            // 
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.splitter2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.ToolStrip1);
            this.Name = "BaseShippingControl";
            this.Size = new System.Drawing.Size(928, 736);
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.contextMenu1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupGrid1)).EndInit();
            this.sbListView.ResumeLayout(false);
            this.sbListView.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        //-------------------------------------------------------------------
        #region Search Editor

        private void miChangeStatus_Click(object sender, System.EventArgs e)
        {
            // These menu handlers only call the matching Edit or Split method, which does the
            // work.
            EditStatus();
        }

        private void miChangeShipDate_Click(object sender, System.EventArgs e)
        {
            EditShipDate();
        }

        private void menuCompletionDate_Click(object sender, System.EventArgs e)
        {
            EditCompletionDate();
        }

        private void miSplitWorkOrder_Click(object sender, System.EventArgs e)
        {
            SplitWorkOrder();
        }

        private void OnStartSearch()
        {
            // A search request is ignored while the panel has no status chosen.
            if (this.baseSearchControl1.CurrentStatus == null)
                return;
            this.DoThreadSearch();
        }

        #endregion

        private void DoThreadSearch()
        {
            // While a search is running, a new one cannot start. The flag stops the worker's read
            // loop, and RunWorkerCompleted then searches again.
            if (backgroundWorker1.IsBusy == true)
            {
                m_RestartSearch = true;
                backgroundWorker1.CancelAsync();
                return;
            }

            pbProgress.Style = ProgressBarStyle.Marquee;
            pbProgress.MarqueeAnimationSpeed = 100;
            pbProgress.Visible = true;
            pbProgress.Invalidate();
            this.Cursor = Cursors.WaitCursor;
            // The counts and the view's item buffer are reset before the worker starts, so the old
            // results cannot mix with the new ones.
            m_iTotalWindowCount = 0;
            this.sbpCheckedItems.Text = "Selected window count : 0";
            this.sbpAllItems.Text = "Total window count : 0";
            if (m_oView != null && m_oView.ViewItems != null && m_oView.ViewItems.Count > 0)
            {
                m_oView.ViewItems.Clear();
            }
            // The View drop-down chooses the shipment filter: Unplanned gives unassigned, Planned
            // gives assigned, and All gives both.
            ShipmentViewStatus eStatus = ShipmentViewStatus.Both;
            ZALDETIA.CommonLibrary.Scheduling.FilterList oFilters = this.baseSearchControl1.Filters;
            if (miUnplanned.Checked == true)
            {
                eStatus = ShipmentViewStatus.Unassigned;
            }
            else if (miPlanned.Checked == true)
            {
                eStatus = ShipmentViewStatus.Assigned;
            }
            // The server view is prepared and the WHERE text is built on the UI thread, before the
            // worker reads anything.
            m_oDataAccess.CreateShippingView(m_oView, eStatus, false, false);
            m_sFilters = m_oDataAccess.GetShippingViewFilter(m_oView, oFilters, this.baseSearchControl1.CurrentStatus);
            pbProgress.Minimum = 0;
            // The bar's maximum is the row count. The worker reports the number of rows read as
            // its progress value, so the bar stays within range.
            pbProgress.Maximum = m_oDataAccess.GetShippingViewRowCount(m_oView.ServerViewName, m_sFilters);
            // Selection and drops stay off while rows load. RunWorkerCompleted turns them back on.
            this.groupGrid1.SelectionMode = iGSelectionMode.None;
            this.groupGrid1.AllowDrop = false;
            backgroundWorker1.RunWorkerAsync();
            this.Cursor = Cursors.Default;
        }

        public void AddWorkOrdersToListView(WorkOrderGroupList alWOGs)
        {           
            // With the Unplanned filter shown, groups whose StatusMove is Unassigned cause no new
            // search. Every other case searches again.
            if (miUnplanned.Checked && alWOGs.StatusMove == (Byte)ShippingWOGStatus.Unassigned)
                return;
            baseSearchControl1.DoSearch();
        }

        public void AddWorkOrdersToListView(WorkOrderList alWOs)
        {          
            baseSearchControl1.DoSearch();
        }

        private void miAll_Click(object sender, System.EventArgs e)
        {
            // The three View items behave as one choice. The Packing Slip button is enabled only
            // with Unplanned; All and Planned disable it.
            miAll.Checked = true;
            miPlanned.Checked = false;
            miUnplanned.Checked = false;
            this.btnPackingSlip.Enabled = false; 
            baseSearchControl1.DoSearch();
        }

        private void miPlanned_Click(object sender, System.EventArgs e)
        {
            miAll.Checked = false;
            miPlanned.Checked = true;
            miUnplanned.Checked = false;
            this.btnPackingSlip.Enabled = false;
            baseSearchControl1.DoSearch();
        }

        private void miUnplanned_Click(object sender, System.EventArgs e)
        {
            miAll.Checked = false;
            miPlanned.Checked = false;
            miUnplanned.Checked = true;
            this.btnPackingSlip.Enabled = true;
            baseSearchControl1.DoSearch();
        }

        private void miDefaultSort_Click(object sender, System.EventArgs e)
        {
            // Removes the override sort so the view's default sort applies again, then searches.
            m_oView.ClearSortColumns();
            baseSearchControl1.DoSearch();
        }

        private void miCustomSort_Click(object sender, System.EventArgs e)
        {
            // The form starts with every sortable field available and nothing selected. On OK, its
            // result replaces all override sort columns.
            ArrayList alAvailableFields = m_oView.GenerateSorterStructs();
            ArrayList alSelectedFields = new ArrayList();
            FormSort oFormSort = new FormSort(alAvailableFields, alSelectedFields);

            oFormSort.ShowDialog(this);

            if (oFormSort.DialogResult == DialogResult.OK)
            {
                ArrayList ar = oFormSort.ResultSet;
                m_oView.ClearSortColumns();
                m_oView.AddSortColumns(ar);
                baseSearchControl1.DoSearch();
            }
        }

        private void menuLoadDate_Click(object sender, System.EventArgs e)
        {
            EditLoadDate();
        }

        private void menuItemPlanShipDate_Click(object sender, System.EventArgs e)
        {
            EditPlanShipDate();
        }

        private void menuItemChangeView_Click(object sender, System.EventArgs e)
        {
            // Offers the shipping views available to this user. On OK, the choice is saved as the
            // preference, the grid is cleared, the search runs again, the status bar is refreshed
            // and ChangeView is raised.
            ArrayList alViews = m_oDataAccess.GetAllViews(ViewTypes.Shipping, m_clsAppObject.User.UserID.ToString());
            FormChangeView oForm = new FormChangeView(alViews, ViewTypes.Shipping);
            oForm.Text = "Change View";
            oForm.SelectedView = m_oView;

            oForm.ShowDialog(this);
            if (oForm.DialogResult == DialogResult.OK)
            {
                m_oView = oForm.SelectedView;
                SavePreferences();
				m_oViewAdapter.Clear(false);
                baseSearchControl1.DoSearch();
                RefreshStatusBar();

                if (ChangeView != null)
                    ChangeView();
            }
        }

        private void menuItemEditFilter_Click(object sender, System.EventArgs e)
        {
            // The view is reloaded from the database by ID before editing. m_oView takes the
            // reloaded copy even if the form is cancelled.
            this.m_oView = m_oDataAccess.GetView(m_oView.ID);

            FormSetupView oForm = new FormSetupView(this.m_oView, m_oDataAccess, m_clsAppObject.User, ViewTypes.Shipping);
            oForm.Text = "Edit View - " + m_oView.Name;
            oForm.ShowDialog(this);

            if (oForm.DialogResult == DialogResult.OK)
            {

                baseSearchControl1.DoSearch();
                RefreshStatusBar();
            }
        }

        private void btnPackingSlip_Click(object sender, System.EventArgs e)
        {
            PrintPackingSlip();
        }

        private void btnShippingDetails_Click(object sender, System.EventArgs e)
        {
            ViewShippingDetails();
        }
        private void contextMenu1_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // With rows selected, every permission flag is applied again. With none selected, the
            // row actions are turned off, while View/Edit Work Order and Split Assemblies keep
            // their state.
            if (groupGrid1.SelectedRows != null && groupGrid1.SelectedRows.Count > 0)
            {
                SetSecurityToControl();
            }
            else
            {
                miChangeStatus.Enabled = false;
                miChangeShipDate.Enabled = false;
                menuItemPlanShipDate.Enabled = false;
                menuCompletionDate.Enabled = false;
                menuLoadDate.Enabled = false;
                miSplitWorkOrder.Enabled = false;
                mnuBackOrder.Enabled = false;
            }
            this.menuItemEditFilter.Enabled = m_bEditFilter && m_oView.Name.ToString().ToLower() != "Default".ToLower();
            // Edit Filter also needs a per-user check on this view, which queries the database
            // each time the menu opens.
            menuItemEditFilter.Enabled = menuItemEditFilter.Enabled && m_oDataAccess.CheckUserByItemID(m_clsAppObject.User.UserID.ToString(), m_oView.ID, ItemType.View);
        }

        private void mnuBackOrder_Click(object sender, System.EventArgs e)
        {
            // On OK, the chosen reason and comment are recorded for the grid's current selection.
            // The form is disposed either way.
            FormBackOrderReason oForm = new FormBackOrderReason();
            oForm.Initialize(m_oDataAccess);

            if (oForm.ShowDialog() == DialogResult.OK)
            {
                WorkOrderList oSelectedWO = m_oViewAdapter.GetSelectedWorkOrders();
                // The shipment ID is 0: the reason is recorded on no shipment.
                m_oDataAccess.AddBackOrderReasonToWorkOrders(oSelectedWO, oForm.BackOrderReasonID, oForm.BackOrderComment, 0);
            }

            oForm.Dispose();
        }

        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            // The first report, -1, makes the UI thread clear the grid and show "Searching..."
            // before any row is read. This method runs on the worker thread.
            backgroundWorker1.ReportProgress(-1);
            ZALDETIA.CommonLibrary.Scheduling.FilterList oFilters = this.baseSearchControl1.Filters;
            StatusSearch oStatus = this.baseSearchControl1.CurrentStatus;
            // DoThreadSearch normally fills the filter already. It is rebuilt here only if it is
            // empty.
            if(m_sFilters.Length==0)
                m_sFilters = m_oDataAccess.GetShippingViewFilter(m_oView, oFilters, oStatus);
            SqlCommand oCommand = null;
            SqlConnection oConnection = null;
            SqlDataReader oViewReader = null;

            string sSQL = "";

            try
            {
                oConnection = new SqlConnection(m_oDataAccess.CalnovioConnectionString);
                oConnection.Open();
                // The query has the shape SELECT * FROM view [WHERE filter] ORDER BY sort. Without
                // a view sort it orders by QuoteNumber, then WorkOrderNumber.
                sSQL = "SELECT * FROM " + m_oView.ServerViewName;
                if (m_sFilters.Length > 0)
                {
                    sSQL += " WHERE " + m_sFilters;
                }
                string sShippingOrder = GetShippingViewSortOrder();
                if (sShippingOrder.Length > 0)
                    sShippingOrder = " ORDER BY " + sShippingOrder;
                else
                {
                    sShippingOrder = " ORDER BY QuoteNumber ASC, WorkOrderNumber ASC";
                }
                sSQL += sShippingOrder;

                oCommand = new SqlCommand(sSQL, oConnection);
                oCommand.CommandTimeout = m_oConfig.CommandTimeOut;
                oViewReader = oCommand.ExecuteReader();
                // A report of 0 after the query runs switches the bar from marquee to continuous.
                backgroundWorker1.ReportProgress(0);
                // The column names let optional columns such as Reorder and Location be checked
                // before they are read.
                List<string> oDataColumnCollection = m_oDataAccess.GetColumnsFromSqlDataReader(oViewReader);

                int count = 0;
                m_oView.ViewItems.Clear();
                // The loop stops early once a new search has set m_RestartSearch.
                while (!m_RestartSearch && oViewReader.Read())
                {
                    ViewItem item = new ViewItem();
                    ShippingViewTag itemTag = new ShippingViewTag();
                    WorkOrder oWorkOrder;
                    oWorkOrder = CreateWorkOrderFromReader(oViewReader, oDataColumnCollection);
                    itemTag.BackOrdered = oWorkOrder.BackOrdered;

                    itemTag.RushOrder = oWorkOrder.RushOrder;
                        
                    itemTag.WorkOrder = oWorkOrder;

                    // Reorder is read only if the column exists. "Yes" gives true, and any other
                    // non-null value gives false.
                    if (oDataColumnCollection.Contains("Reorder") && oViewReader["Reorder"] != DBNull.Value)
                    {
                        if (oViewReader["Reorder"].ToString() == "Yes")
                        {
                            itemTag.Reorder = true;
                        }
                        else
                        {
                            itemTag.Reorder = false;
                        }
                    }
                    // Every row read adds its windows to the total, including rows still waiting
                    // in the buffer.
                    m_iTotalWindowCount += oWorkOrder.WindowCount;

                    for (int i = 0; i < m_oView.Fields.Count; i++)
                    {
                        ViewField field = (ViewField)m_oView.Fields[i];
                        ViewValue value = new ViewValue();
                        // A field whose column exists and is not null takes the column's text. A
                        // QuoteHeader field with no column is read from the work order's quote
                        // header XML. Anything else shows "Not Found".
                        if (oDataColumnCollection.Contains(field.BackendName) && oViewReader[field.BackendName] != DBNull.Value)
                        {
                            if (m_oConfig.UseFENMEROSchema)
                            {
                                // Under the FENMERO schema these columns hold compressed bytes and
                                // must be unzipped before display. Every other column is shown as
                                // text, with an empty value shown as "Not Found".
                                if (field.BackendName.ToString() == "LIDescription" || field.BackendName.ToString() == "LineItems_ExtraData"
                                    || field.BackendName.ToString() == "WORoutingsXMLComp"
                                    || field.BackendName.ToString() == "LIRoom" || field.BackendName.ToString() == "Room" || field.BackendName.ToString() == "QuoteHeader")
                                {
                                    value.Value = Zip.UnZipData((byte[])oViewReader[field.BackendName]);
                                }
                                else
                                {
                                    value.Value = oViewReader[field.BackendName].ToString();
                                    if (value.Value == string.Empty)
                                    {
                                        value.Value = "Not Found";
                                    }
                                }
                            }
                            else
                            {
                                value.Value = oViewReader[field.BackendName].ToString();
                                if (value.Value == string.Empty)
                                {
                                    value.Value = "Not Found";
                                }
                            }
                        }
                        else if (field.DBTable == ViewFieldDBTable.QuoteHeader)
                        {
                            value.Value = m_oDataAccess.GetQuoteHeaderFieldValueByXML(oWorkOrder.QuoteHeader, field.BackendName);
                        }
                        else
                        {
                            value.Value = "Not Found";
                        }

                        // Rush and Rework are stored on the tag as booleans and shown as "True" or
                        // "False". The FENMERO schema holds Rework as a bit, while the other schema
                        // holds it as 0 or 1.
                        if (field.Name == "Rush" && value != null)
                        {
                            // When the column gave "Not Found", the tag keeps the RushOrder value
                            // taken from the work order. Otherwise 1 means true, so "1" shows as
                            // "True".
                            if (!"Not Found".Equals(value.Value))
                                itemTag.RushOrder = Convert.ToInt32(value.Value) == 1 ? true : false;
                            value.Value = itemTag.RushOrder.ToString();
                        }
                        else if (field.Name == "Rework" && value != null)
                        {
                            if (m_oConfig.UseFENMEROSchema)
                            {
                                itemTag.Rework = Convert.ToBoolean(value.Value);
                            }
                            else
                            {
                                itemTag.Rework = Convert.ToInt32(value.Value) == 1 ? true : false;
                            }
                            value.Value = itemTag.Rework.ToString();
                        }
                        else if (field.Name == "Configurator Type" && value != null)
                        {
                            // Numeric codes are shown as enum names. A number with no matching
                            // name prints as the number itself.
                            value.Value = ((ConfiguratorTypes)Convert.ToInt32(value.Value)).ToString();
                        }
                        else if (field.Name == "Manufactured Type" && value != null)
                        {
                            value.Value = ((ManufacturedType)Convert.ToInt32(value.Value)).ToString();
                        }
                        else if (field.Name == "Mfg Status" && value != null)
                        {
                            value.Value = ((ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)Convert.ToInt32(value.Value)).ToString();
                        }

                        item.Fields.Add(value);
                    }
                    item.Tag = itemTag;
                    // The progress handler reads and clears the same buffer under the same lock,
                    // so items are never lost between an add and a page load.
                    lock(m_oView)
                    {
                        m_oView.ViewItems.Add(item);
                        count++;
                        // A report goes out every 25 rows, for example at rows 25, 50 and 75. The
                        // progress value passed is the number of rows read so far.
                        if (count % 25 == 0)
                        {
                            backgroundWorker1.ReportProgress(count);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error dialog is shown from the worker thread. The reader and connection are
                // closed in every case.
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally
            {
                if (oViewReader != null)
                {
                    oViewReader.Close();
                }
                if (oConnection != null)
                {
                    oConnection.Close();
                }
            }
        }

        private WorkOrder CreateWorkOrderFromReader(SqlDataReader oReader, List<string> oDataColumnCollection)
        {
            // QuoteID, QuoteNumber, WorkOrderNumber and ManufacturingStatus are read without a
            // null check. Most other columns are checked for null but are still looked up by name,
            // so the view must contain them. Only Location, the tax-exempt columns and
            // QuoteHeaderComp are checked against the column list first.
            WorkOrder oWorkOrder = new WorkOrder();
            oWorkOrder.QuoteID = (Guid)oReader["QuoteID"];
            if (oReader["LineItemID"] != DBNull.Value)
            {
                oWorkOrder.LineItemID = (Guid)oReader["LineItemID"];
            }
            if (oReader["WorkOrderID"] != DBNull.Value)
            {
                oWorkOrder.WorkOrderID = Convert.ToInt32(oReader["WorkOrderID"]);
            }
            if (oReader["WorkOrderGroupID"] != DBNull.Value)
            {
                oWorkOrder.WorkOrderGroupID = new Guid(oReader["WorkOrderGroupID"].ToString());
            }
            if (oReader["ClientID"] != DBNull.Value)
            {
                oWorkOrder.ClientID = (Guid)oReader["ClientID"];
            }
            oWorkOrder.QuoteNumber = oReader["QuoteNumber"].ToString();
            // The sales order number is taken from the same QuoteNumber column.
            oWorkOrder.SalesOrderNumber = oReader["QuoteNumber"].ToString();
            oWorkOrder.WorkOrderNumber = oReader["WorkOrderNumber"].ToString();
            oWorkOrder.CurrentScheduledStatus = (ScheduledStatus)(oReader["ManufacturingStatus"]);
            // If the compressed quote header column exists, it is always unzipped. Otherwise the
            // plain QuoteHeader column is used when it is not null.
            if (oDataColumnCollection.Contains("QuoteHeaderComp"))
            {
                oWorkOrder.QuoteHeader = Zip.UnZipData((byte[])oReader["QuoteHeaderComp"]);
            }
            else if (oReader["QuoteHeader"] != DBNull.Value)
            {
                oWorkOrder.QuoteHeader = (oReader["QuoteHeader"]).ToString();
            }
            if (oReader["SplitFlag"] != DBNull.Value)
            {
                oWorkOrder.SplitFlag = Convert.ToBoolean(oReader["SplitFlag"]);
            }
            if (oReader["ConfiguratorType"] != DBNull.Value)
            {
                oWorkOrder.ConfiguratorType = (ConfiguratorTypes)(Convert.ToInt32(oReader["ConfiguratorType"]));
            }
            if (oReader["WOQuantity"] != DBNull.Value)
            {
                // The quantity passes through Convert.ToInt32 before becoming a double, so a
                // fractional value is rounded to a whole number.
                oWorkOrder.WorkOrderQty = (double)(Convert.ToInt32(oReader["WOQuantity"]));
            }
            // A split work order takes its window count from WOWindowCount, any other from
            // LIWindowCount. A value that cannot be converted leaves WindowCount at its default.
            if (oWorkOrder.SplitFlag)
            {
                if (oReader["WOWindowCount"] != System.DBNull.Value && oReader["WOWindowCount"] != string.Empty)
                {
                    try
                    {
                        oWorkOrder.WindowCount = Convert.ToInt32(oReader["WOWindowCount"]);
                    }
                    catch
                    {
                    }
                }

            }
            else
            {
                if (oReader["LIWindowCount"] != System.DBNull.Value && oReader["LIWindowCount"] != string.Empty)
                {
                    try
                    {
                        oWorkOrder.WindowCount = Convert.ToInt32(oReader["LIWindowCount"]);
                    }
                    catch
                    {
                    }
                }

            }


            if (oReader["LILIQuantity"] != DBNull.Value)
            {
                oWorkOrder.Quantity = (double)(Convert.ToInt32(oReader["LILIQuantity"]));
            }
            if (oReader["TrackingNumber"] != DBNull.Value)
            {
                oWorkOrder.TrackingNumber = oReader["TrackingNumber"].ToString();
            }
            if (oReader["WOShippingMethodID"] != DBNull.Value)
            {
                oWorkOrder.ShippingMethod2ID = new Guid(oReader["WOShippingMethodID"].ToString());
            }
            if (oReader["WOShippingZoneID"] != DBNull.Value)
            {
                oWorkOrder.ShippingZone2ID = (Guid)oReader["WOShippingZoneID"];
            }
            // The same completion date is kept twice: as a DateTime, and as a short date string in
            // the current culture.
            if (oReader["DateCompleted"] != DBNull.Value)
            {
                oWorkOrder.CompletedDate = Convert.ToDateTime(oReader["DateCompleted"], CultureInfo.InvariantCulture);
            }

            if (oReader["DateCompleted"] != DBNull.Value)
            {
                oWorkOrder.WOCompletedDate = Convert.ToDateTime(oReader["DateCompleted"], CultureInfo.InvariantCulture).ToShortDateString().ToString();
            }
            if (oReader["PlanShipDate"] != DBNull.Value)
            {
                oWorkOrder.PlanShipDate = Convert.ToDateTime(oReader["PlanShipDate"]);
            }

            if (oReader["IntegrationID"] != DBNull.Value)
            {
                oWorkOrder.ClientIntegrationID = oReader["IntegrationID"].ToString();
            }
            if (oReader["BillName"] != DBNull.Value)
            {
                oWorkOrder.ClientBillName = oReader["BillName"].ToString();
            }
            if (oReader["ShipmentNumber"] != DBNull.Value)
            {
                oWorkOrder.ShipmentNumber = Convert.ToInt32(oReader["ShipmentNumber"]);
            }
            if (oReader["Invoiced"] != DBNull.Value)
            {
                oWorkOrder.Invoiced = Convert.ToBoolean(oReader["Invoiced"]);
            }
            if (oReader["WOLoadDate"] != DBNull.Value)
            {
                oWorkOrder.WOLoadDate = oReader["WOLoadDate"].ToString();
            }
            if (oReader["TotalWindowCount"] != DBNull.Value)
            {
                oWorkOrder.TotalWindowCount = Convert.ToInt32(oReader["TotalWindowCount"]);
            }
            if (oReader["TotalArea"] != DBNull.Value)
            {
                oWorkOrder.TotalArea = Convert.ToDecimal(oReader["TotalArea"]);
            }
            if (oReader["TotalWeight"] != DBNull.Value)
            {
                oWorkOrder.TotalWeight = Convert.ToDouble(oReader["TotalWeight"]);
            }
            if (oReader["DropNumber"] != DBNull.Value)
            {
                oWorkOrder.DropNumber = Convert.ToInt32(oReader["DropNumber"]);
            }
            if (oReader["WOShippingMethod"] != DBNull.Value)
            {
                oWorkOrder.ShippingMethod2 = oReader["WOShippingMethod"].ToString();
                oWorkOrder.WOShippingMethod = oReader["WOShippingMethod"].ToString();
            }
            if (oReader["WOShippingZone"] != DBNull.Value)
            {
                oWorkOrder.WOShippingZone = oReader["WOShippingZone"].ToString();
                oWorkOrder.ShippingZone2 = oReader["WOShippingZone"].ToString();
            }
            if (oReader["BackOrdered"] != DBNull.Value)
            {
                string sBackOrdered = oReader["BackOrdered"].ToString();
                // Only the exact text "Yes" marks the work order as back ordered.
                if (sBackOrdered == "Yes")
                {
                    oWorkOrder.BackOrdered = true;
                }
            }
            if (oReader["LILineNumber"] != DBNull.Value && oReader["LIMLineNumber"] != DBNull.Value)
            {
                // Both line numbers must be present. For example, 3 and 12 give "3-12".
                oWorkOrder.LineNumber = oReader["LIMLineNumber"].ToString() + "-" + oReader["LILineNumber"].ToString();
            }
            if (oReader["HasSplitAssembly"] != DBNull.Value)
            {
                string sHasSplitAssembly = oReader["HasSplitAssembly"].ToString();
                // Only the exact text "1" marks the work order as having a split assembly.
                if (sHasSplitAssembly == "1")
                {
                    oWorkOrder.HasSplitAssembly = true;
                }
            }
            if (oReader["WOIndex"] != DBNull.Value)
            {
                oWorkOrder.WorkOrderIndex = Convert.ToDouble(oReader["WOIndex"].ToString());
            }
            // IsReturn is set only when the source line item master column is also not null.
            if (oReader["LIMReturnLIM"] != DBNull.Value && oReader["LIMSourceLineItemMaster"] != DBNull.Value)
            {
                oWorkOrder.IsReturn = Convert.ToBoolean(oReader["LIMReturnLIM"]);
            }
            if (oDataColumnCollection.Contains("Location") && oReader["Location"] != DBNull.Value)
            {
                oWorkOrder.Location = Convert.ToString(oReader["Location"]);
            }
            if (oDataColumnCollection.Contains("LIDealerTaxExempt") && oReader["LIDealerTaxExempt"] != DBNull.Value)
            {
                oWorkOrder.IsDealerTaxExempt = Convert.ToBoolean(oReader["LIDealerTaxExempt"]);
            }
            if (oDataColumnCollection.Contains("LITaxExempt") && oReader["LITaxExempt"] != DBNull.Value)
            {
                oWorkOrder.IsCustomerTaxExempt = Convert.ToBoolean(oReader["LITaxExempt"]);
            }

            return oWorkOrder;
        }

        private string GetShippingViewSortOrder()
        {
            // Without an override, every default sort field except QuoteHeader fields, which are
            // not view columns, is listed by DefaultSortIndex from 0 upward. For example, B at
            // index 0 ascending and A at index 1 descending give "B ASC,A DESC". An empty result
            // makes DoWork order by quote and work order number.
            string order = "";
            int maxIndex = -1;
            List<ViewField> defaultSortFields = new List<ViewField>();
            if (m_oView.DefaultSortOverridden() == false)
            {
                foreach (ViewField f in m_oView.Fields)
                {
                    if (f.DefaultSortIndex > -1 && f.DBTable != ViewFieldDBTable.QuoteHeader)
                    {
                        if (f.DefaultSortIndex > maxIndex)
                        {
                            maxIndex = f.DefaultSortIndex;
                        }
                        defaultSortFields.Add(f);
                    }
                }
                for (int i = 0; i <= maxIndex; i++)
                {
                    foreach (ViewField f in defaultSortFields)
                    {
                        if (f.DefaultSortIndex == i)
                        {
                            if (order.Length > 0)
                            {
                                order += ",";
                            }
                            order += f.BackendName;
                            if (f.DefaultSortOrder == System.Windows.Forms.SortOrder.Ascending)
                            {
                                order += " ASC";
                            }
                            else
                            {
                                order += " DESC";
                            }
                        }
                    }
                }
            }
            //Use the override sorting and not the default.
            else if (m_oView.ViewSortFields.Count > 0)
            {
                // With an override, only the first override column is used. An override on a
                // QuoteHeader field returns an empty string.
                if (m_oView.ViewSortFields[0] is SortByViewColumn)
                {
                    SortByViewColumn oSortByColumn = (SortByViewColumn)m_oView.ViewSortFields[0];
                    ViewField oSortField = (ViewField)m_oView.Fields[oSortByColumn.SortField];
                    if (oSortField.DBTable != ViewFieldDBTable.QuoteHeader)
                    {
                        order = oSortField.BackendName + " ASC ";
                    }
                }
                else
                {
                    SortByViewColumnDesc oSortByColumnDesc = (SortByViewColumnDesc)m_oView.ViewSortFields[0];
                    ViewField oSortField = (ViewField)m_oView.Fields[oSortByColumnDesc.SortField];
                    if (oSortField.DBTable != ViewFieldDBTable.QuoteHeader)
                    {
                        order = oSortField.BackendName + " DESC ";
                    }

                }
            }
            return order;
        }

        private void backgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // -1 starts a new load: marquee bar, the adapter cleared and set to "Searching...",
            // and the page number reset to 0.
            if (e.ProgressPercentage == -1)
            {
                pbProgress.Style = ProgressBarStyle.Marquee;
                pbProgress.MarqueeAnimationSpeed = 100;
                pbProgress.Visible = true;
                m_oViewAdapter.BeginLoading("Searching...");
                m_oViewAdapter.Clear();
                m_iPageNumber = 0;
            }
            else if (e.ProgressPercentage == 0)
            {
                // 0 arrives after the query runs and starts a continuous bar at zero.
                pbProgress.Style = ProgressBarStyle.Continuous;   
                pbProgress.Value = e.ProgressPercentage;
            }
            else
            {
                // For any other value, the bar shows the number of rows read. Once the buffer
                // holds 100 or more items, they are loaded as the next page and the buffer is
                // cleared. Reports come every 25 rows, so a page usually fills after four of them.
                m_oViewAdapter.BeginLoading();
                pbProgress.Value = e.ProgressPercentage;
                lock(m_oView)
                {
                    if (m_oView.ViewItems.Count >= 100)
                    {
                        m_oViewAdapter.LoadDataPage(m_oView, m_iPageNumber);
                        m_iPageNumber++;
                        m_oView.ViewItems.Clear();
                    }
                }
            }
            sbpAllItems.Text = "Total window count: " + m_iTotalWindowCount.ToString();
        }

        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            //Clean up
            
            pbProgress.Visible = false;
            // If a new search was requested, the rest of this result is dropped and the new search
            // starts. Selection and drops stay off until that search completes.
            if (m_RestartSearch == true)
            {
                m_RestartSearch = false;
                this.baseSearchControl1.DoSearch();
                return;
            }
            this.sbpAllItems.Text = "Total window count: " + m_iTotalWindowCount.ToString();

            RefreshStatusBar();
            
            // Whatever is still in the buffer after the last full page is loaded with page number
            // Int32.MaxValue.
            if (m_oView.ViewItems.Count > 0)
            {
                m_oViewAdapter.LoadDataPage(m_oView, Int32.MaxValue);
            }
            this.groupGrid1.SelectionMode = iGSelectionMode.MultiExtended;
            this.groupGrid1.AllowDrop = true;
            m_oViewAdapter.EndLoading();
        }

        private void Grid_DragEnter(object sender, DragEventArgs e)
        {
            // Move is shown only for dragged work order groups. Any other data keeps the default
            // effect, so it cannot be dropped.
            if (e.Data.GetDataPresent(typeof(WorkOrderGroupList)))
            {
                e.Effect = DragDropEffects.Move;
            }
        }

        private void Grid_DragOver(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(typeof(WorkOrderGroupList)))
            {
                e.Effect = DragDropEffects.Move;
            }
        }

        private void Grid_StartDragCell(object sender, iGStartDragCellEventArgs e)
        {
            // Drags the selected work orders. DoDragDrop blocks until the drop ends, and if the
            // target set DragNDropSuccess, this control searches again. Its own DragDrop handler
            // accepts only group lists, so a drop back onto this grid is not handled here.
            WorkOrderList selectedWorkOrders = m_oViewAdapter.GetSelectedWorkOrders();
            
            groupGrid1.DoDragDrop(selectedWorkOrders, DragDropEffects.Move);
            if (selectedWorkOrders.DragNDropSuccess)
            {
                baseSearchControl1.DoSearch();
            }
        }

        private void tsmnuSplitAssemblies_Click(object sender, EventArgs e)
        {
            WorkOrderList oSelectedWorkOrders = m_oViewAdapter.GetSelectedWorkOrders();
            // Raised only when rows are selected and the host has subscribed.
            if (oSelectedWorkOrders != null && oSelectedWorkOrders.Count > 0 && SplitAssembliesToShipment != null)
            {
                SplitAssembliesToShipment(oSelectedWorkOrders);
            }
        }

        private void mnuViewEditWorkOrder_Click(object sender, EventArgs e)
        {
            // With several rows selected, the last one in the list is opened. The tracking form is
            // shown without blocking and takes the parent form's icon, so the control must be on a
            // form.
            WorkOrderList oWorkOrders = GetCheckedWOs();
            WorkOrder oWorkOrder;
            if (oWorkOrders == null || oWorkOrders.Count <= 0)
            {
                ZALDETIABox.Show("You must select a work order.", "Warning", MessageBoxButtons.OK);
                return;
            }
            else
                oWorkOrder = oWorkOrders[oWorkOrders.Count - 1];

            CompleteTrackingForm oForm = new CompleteTrackingForm();
            oForm.Initialize(m_oDataAccess, m_oConfig, this.ParentForm.Icon, m_clsAppObject, m_InvAppObject.BusinessLogic);
            oForm.SelectTrackingDisplay(1, oWorkOrder.WorkOrderNumber); //Show workorder tracking page.

            oForm.Show();
        }
    }
}
