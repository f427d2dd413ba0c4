/*
 * Shows a grid of shipments beside an AddEditShipmentControl summary pane. It loads shipments from
 * BaseDataAccess by status view and search filters, and lets the user create, edit, delete,
 * complete and print shipments, or drop work orders and work order groups onto a shipment row.
 * Loaded shipments live in m_alShipments, and each grid row carries its Shipment in Tag;
 * PopulateShipments rebuilds every row from that list, PopulateShipment rewrites one row, and
 * selection changes feed the summary pane through RefreshShipmentSummary. Searches run on a
 * background thread that reaches the grid through Invoke. Printing stores the chosen shipments in
 * m_oShipmentListToPrint, and the report logic then calls GetPathFile, which writes the XML data
 * file for the requested report type.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Xml;
using System.Threading;
using System.Xml.Serialization;
using System.Data.SqlTypes;

using ZALDETIA.ApplicationObject;
using ZALDETIA.View;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.Errorhandler;
using MultiSite;
using ZALDETIA.SchedulerNET.ShippingRevised.Properties;
using ReportChooser = ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.ReportChooser;
using ActiveReport = ZALDETIA.CommonLibrary.ActiveReport;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Keeps three kinds of shared state. The first is the loaded list and the row shown in the
	/// summary (m_alShipments, m_oSelectedRow). The second is the permission flags, filled by
	/// SetUserSecurity. The third is the re-entrancy flags (m_RefreshShipmentSummary, m_IsLoading),
	/// which stop selection events from reloading the summary while rows are being added or hovered
	/// during a drag. Initialize must run before anything else, because most members read the data
	/// access, configuration and user objects it stores without checking them.
	/// </summary>
	public class AdvancedShippingControl : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Index chosen in cbxShipment (0 All, 1 Open, 2 Closed). It is stored by
        /// cbxShipment_SelectedIndexChanged and read by the search thread through SearchBy().
        /// </summary>
        private byte m_CurrentShipmentSearchCriteria;
        /// <summary>
        /// Background search thread started by DoSearch. DoSearch and Dispose abort it while it is
        /// still alive before replacing or dropping it.
        /// </summary>
        private Thread m_oThread = null;
		/// <summary>
		/// Guard flag: while it is true, dgvShipments_SelectionChanged does nothing.
		/// SelectionChanged sets it around its own refresh so that nested selection changes do not
		/// recurse. DragOver sets it around row.Selected so that hovering selects rows without a
		/// database reload for each row.
		/// </summary>
		private bool m_RefreshShipmentSummary = false;
		/// <summary>
		/// These four permission flags are read from the user's rights in SetUserSecurity. They
		/// stay false until then, which keeps the matching toolbar buttons disabled.
		/// </summary>
		private bool m_bAddShipment = false;
		private bool m_bEditShipment = false;
		private bool m_bDeleteShipment = false;
		private bool m_bCompleted = false;
		/// <summary>
		/// True when the user may add or edit shipments. Each drag handler checks it before
		/// offering or acting on a drop.
		/// </summary>
		private bool m_bDragDrop = false;
		/// <summary>
		/// Set by the host through CurrentView and passed to every GetShipment call made in this
		/// control.
		/// </summary>
		private IView m_oCurrentView = null;
		/// <summary>
		/// Report view last loaded by the XML generators when a report names a custom view; its
		/// fields are appended after the default packing slip fields.
		/// </summary>
		private IView oViewReport = null;
		private ApplicationObject.clsApplicationObject m_clsAppObject = null;
		/// <summary>
		/// Multi-site machine ID of this site. Initialize looks it up only when the configuration
		/// is multi-site. MarkComplete compares it with the receiving branch's machine ID to decide
		/// whether the shipment is synced.
		/// </summary>
		private string m_sSourceMachineID = "";
		private System.Windows.Forms.ToolStrip ToolStrip1;
		private System.Windows.Forms.ToolStripButton btnEditShipment;
		private System.Windows.Forms.ToolStripButton btnDeleteShipment;
		private System.Windows.Forms.ToolStripButton btnCompleted;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Panel panel2;
		/// <summary>
		/// Holds the result of the "ShpMayPrint" right and is assigned as is to btnPrint.Enabled,
		/// so a true value enables the Print menu.
		/// </summary>
		private bool m_isPrintDisabled;
        private ToolStripDropDownButton btnAddShipmentDropDown;
        private ToolStripMenuItem menuItemNewShipment;
        private ToolStripMenuItem menuItemWeeklyShipments;
        private ToolStripDropDownButton btnViewDropDown;
        private ToolStripMenuItem miViewAllShipments;
        private ToolStripMenuItem miViewOpenShipments;
        private ToolStripMenuItem miViewCloseShipments;
        private ToolStripDropDownButton btnPrint;
        private ToolStripMenuItem miPrintShipManifest;
        private ToolStripMenuItem miPrintExceptionReport;
        private ToolStripMenuItem miPackingSlip;
        private ToolStripMenuItem miProductionMasterLoad;
        private AddEditShipmentControl addEditShipmentControl1;
        /// <summary>
        /// Builds packing slip XML for GetPathFile; Initialize creates it from the same data access
        /// object.
        /// </summary>
        private Paperwork m_oPaperWork = null;
        private ToolStripButton btnAddShipment;
        private ToolStripButton btnView;
        private ComboBox cbxShipment;
        private Button btnSearch;
        private GroupBox gbxSearchOption;
        private Label lblStatus;
        private TextBox txtShipmentNumber;
        private TextBox txtShipmentName;
        private DateTimePicker txtShipmentLoadDate;
        private CheckBox cbxShipmentNumber;
        private CheckBox cbxShipmentName;
        private CheckBox cbxShipmentLoadDate;        
        private ToolTip toolTipShip;
        private LinkLabel linkOption;
        private System.ComponentModel.IContainer components;
        private ImageList imageList1;
        /// <summary>
        /// Raised through OnRefreshRemovedWorkOrderGroup whenever the embedded
        /// AddEditShipmentControl raises its own RefreshRemovedWorkOrderGroup. A host can therefore
        /// react to groups removed from a shipment without subscribing to the child control.
        /// </summary>
        public event ShippingEventHandler5 RefreshRemovedWorkOrderGroup
        {
            // Synchronized makes add and remove lock on this instance, so two threads subscribing
            // at once cannot lose a handler during the read, combine and write of the delegate
            // field.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            { m_RefreshRemovedWorkOrderGroup = (ShippingEventHandler5)Delegate.Combine(m_RefreshRemovedWorkOrderGroup, value); }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            { m_RefreshRemovedWorkOrderGroup = (ShippingEventHandler5)Delegate.Remove(m_RefreshRemovedWorkOrderGroup, value); }
        }       
		/// <summary>
		/// Data access object supplied to Initialize. Database reads and writes here go through it,
		/// apart from the direct connection in MultiSiteSyncShipment.
		/// </summary>
		private BaseDataAccess m_oDataAccess = null;
        /// <summary>
        /// Scheduler settings supplied to Initialize. They switch columns, warnings, print filters,
        /// menu items and the format of the no-branch value.
        /// </summary>
        private SchedulerConfiguration m_oConfig = null;       
        /// <summary>
        /// Shipments of the current view and filters. RefreshShipmentsView replaces the whole list,
        /// and the refresh methods swap single entries for freshly loaded copies. Delete and
        /// complete remove entries. PopulateShipments rebuilds the grid from this list.
        /// </summary>
        private ShipmentList m_alShipments = null;
        /// <summary>
        /// View chosen by SearchBy. RefreshShipmentsView picks its status query from it, and
        /// RefreshShipmentsViewMenu mirrors it in the View menu.
        /// </summary>
        private ShipmentView m_eCurrentView;
        private PlannedShipmentView m_ePlannedShipmentView;
        /// <summary>
        /// Shipments being printed. Each print method sets it before showing the report chooser,
        /// because GetPathFile reads it whenever the report logic asks for a data file.
        /// </summary>
        private ShipmentList m_oShipmentListToPrint = null;
        /// <summary>
        /// Backing value of SizeListShipment; the live size of panel1 is what the property returns.
        /// </summary>
        private Size m_SizeListShipment ;
		/// <summary>
		/// Branch filter passed to the shipment queries as text. It holds either the selected
		/// BranchID or the no-branch value, which is "0" when UseFENMEROSchema is set and the empty
		/// GUID otherwise.
		/// </summary>
		string m_sSelectedShippingBranchID;
		/// <summary>
		/// Public field that is also exposed through ChangeData; RefreshControl() does nothing
		/// unless it is true.
		/// </summary>
		public bool m_ChangeData = false;
        /// <summary>
        /// True while PopulateShipments adds rows, so SelectionChanged does not reload the summary
        /// as each row appears.
        /// </summary>
        private bool m_IsLoading = false;
        private System.Windows.Forms.ComboBox cboShippingBranch;
        private System.Windows.Forms.CheckBox chkShippingBranch;
        private System.Windows.Forms.DataGridView dgvShipments;
		/// <summary>
		/// Row whose shipment the summary pane shows. RefreshShipmentSummary, RefreshShipment and
		/// RefreshControl set it. SearchBy() reads it to fill the summary pane, and the group drop
		/// reads it as the source shipment row.
		/// </summary>
		DataGridViewRow m_oSelectedRow;
        private CheckBox chkInTransit;
        private DataGridViewImageColumn chIsInternal;
        private DataGridViewImageColumn chOverCapacity;
        private DataGridViewTextBoxColumn chShipmentNum;
        private DataGridViewTextBoxColumn chShipmentName;
        private DataGridViewTextBoxColumn chTrailerType;
        private DataGridViewTextBoxColumn chLoadDate;
        private DataGridViewTextBoxColumn chShipDate;
        private DataGridViewTextBoxColumn chStatus;
        private DataGridViewTextBoxColumn chWindowCount;
        private DataGridViewTextBoxColumn chShippingZone;
        private DataGridViewTextBoxColumn chShippingMethod;
        private DataGridViewTextBoxColumn chAvailableCapacity;
        private DataGridViewTextBoxColumn chAvailableAreaCapacity;
        private ToolStripMenuItem miShipDateCommunication;
        /// <summary>
        /// Makes linkOption_LinkClicked shrink the search group box only on the first opening when
        /// the In Transit option is hidden.
        /// </summary>
        private bool m_AdvancedSearchIsSet = false;
        /// <summary>
        /// Sort column and direction that PopulateShipments reapplies after each rebuild;
        /// RefreshShipmentsView copies the grid's current sort into them first. The constructor
        /// starts with index 1, descending, and index 1 is chOverCapacity in the designer column
        /// order.
        /// </summary>
        private int m_iSortedColumn;
        private ListSortDirection m_eSortDirection;
        /// <summary>
        /// Distinct quote IDs gathered from the selected shipments for the Ship Date Communication
        /// report. miShipDateCommunication_Click clears it at the start of each run.
        /// </summary>
        private List<Guid> m_alQuoteIDsToPrint;

        /// <summary>
        /// The getter reads the live size of panel1, so it also reflects splitter moves made by the
        /// user; the setter resizes panel1.
        /// </summary>
        public Size SizeListShipment { 
            get{
                m_SizeListShipment = this.panel1.Size;
                return m_SizeListShipment; 
            }
            set
            {
                m_SizeListShipment = value;
                this.panel1.Size = m_SizeListShipment; 
            }
        }
        public IView CurrentView { 
            get{
                return m_oCurrentView;
            }
            set{
                m_oCurrentView = value; 
                
            }
            
        }

        /// <summary>
        /// Set by the host; RefreshControl() acts only when it is true.
        /// </summary>
        public bool ChangeData
        {
            get
            {
                return m_ChangeData;
            }
            set
            {
                m_ChangeData = value;
            }
        }

		
		/// <summary>
		/// Sets defaults before the designer code runs: no branch filter (the empty GUID) and a
		/// descending sort on column 1. Initialize later replaces the branch ID.
		/// </summary>
		public AdvancedShippingControl()
		{
            m_sSourceMachineID = "";
            m_sSelectedShippingBranchID = System.Guid.Empty.ToString();
            m_iSortedColumn = 1;
            m_eSortDirection = ListSortDirection.Descending;
            m_alQuoteIDsToPrint = new List<Guid>();
            // This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
        
		/// <summary>
		/// After the designer components are disposed, a search thread that is still running is
		/// aborted and the reference is dropped, so the thread does not keep running after the
		/// control is gone.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}

            if (m_oThread!=null){
                if (m_oThread.IsAlive)
                {
                    m_oThread.Abort();
                }
                m_oThread = null;
            }
			base.Dispose( disposing );
		}

        /// <summary>
        /// Item order matters, because the selected index is cast to the byte that SearchBy(byte)
        /// switches on. Selecting "Open" raises cbxShipment_SelectedIndexChanged. That handler
        /// stores criterion 1, ticks the Open menu item and enables the search options.
        /// </summary>
        private void PopulateSearchBy()
        {
            cbxShipment.Items.Add("All");
            cbxShipment.Items.Add("Open");
            cbxShipment.Items.Add("Closed");
            cbxShipment.SelectedItem = "Open";
        }

		/// <summary>
		/// MUST BE THE FIRST FUNCTION CALLED BEFORE ANYTHING CAN RUN!
		/// </summary>
        public void Initialize(ApplicationObject.clsApplicationObject ClsAppObject, BaseDataAccess dataAccess, SchedulerConfiguration config)
        {
            // Order matters in this method. PopulateShippingBranches and SetUserSecurity need
            // m_clsAppObject. Nearly every later step needs the data access and configuration. The
            // empty list must exist before PopulateShipments runs.
            m_clsAppObject = ClsAppObject;
            PopulateSearchBy();
            
            m_oDataAccess = dataAccess;
            m_oConfig = config;
            m_alShipments = new ShipmentList();
            // With the new, empty list this only clears the grid and applies the saved sort;
            // shipments are first loaded by a search, not here.
            PopulateShipments();

            // Under the FENMERO schema, "0" is the no-branch value. PopulateShippingBranches then
            // replaces it with the user's default branch when one is set.
            if (m_oConfig.UseFENMEROSchema)
            {
                m_sSelectedShippingBranchID = "0";
            }
            // Needs m_clsAppObject and m_oDataAccess, both set above. It sets
            // m_sSelectedShippingBranchID in both of its branches: to the user's default branch,
            // or to the no-branch value.
            PopulateShippingBranches();

            // The summary pane shares the same application object, data access and configuration.
            // Its events are routed back into this control, so edits made there refresh the grid
            // and its print requests run here.
            addEditShipmentControl1.Initialize(m_clsAppObject, m_oDataAccess, m_oConfig, null, true, false);
            addEditShipmentControl1.ShowSummaryViewOnly();
            // Exception report requests from the pane print here, and ordering saves go through
            // OnSaveWorkOrderGroupOrdering.
            addEditShipmentControl1.PrintExceptionReport += new ShippingEventHandler4(OnPrintExceptionReport);
            addEditShipmentControl1.SaveWorkOrderGroupOrdering += new ShippingEventHandler4(OnSaveWorkOrderGroupOrdering);

            // OnRefreshListShip adds returned work orders to a shipment in the grid.
            // OnRefreshShipment reloads one row. The removed-group event is relayed to this
            // control's own subscribers.
            addEditShipmentControl1.OnRefreshListShip += new ShippingEventHandler5(OnRefreshListShip);
            addEditShipmentControl1.OnRefreshShipment += new ShippingEventHandler6(OnRefreshShipment);
            addEditShipmentControl1.RefreshRemovedWorkOrderGroup += new ShippingEventHandler5(OnRefreshRemovedWorkOrderGroup);

            // Matches the "Open" entry that PopulateSearchBy preselects.
            m_eCurrentView = ShipmentView.OpenShipments;
            m_ePlannedShipmentView = PlannedShipmentView.All;
            m_oSelectedRow = null;
            if (m_oConfig != null)
            {
                // Alternating rows take the configured colour.
                dgvShipments.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;
            }
            
            // Runs after m_clsAppObject is set; without a user object the permission flags stay
            // false.
            SetUserSecurity(); 
            // The packing slip generator uses the same data access object as the rest of the
            // control.
            m_oPaperWork = new Paperwork(m_oDataAccess);
            // m_sSourceMachineID stays empty when the site is not multi-site. MarkComplete only
            // compares it under that same setting.
            if (m_oConfig.MultiSite)
            {
                m_sSourceMachineID = m_oDataAccess.GetMultiSiteMachineIDByMultiSiteID(m_oConfig.MultiSiteID);
            }
            // The menu item is hidden in the designer and appears only when the configuration
            // sends ship date communications.
            miShipDateCommunication.Visible = m_oConfig.SendShipDateCommunication;
		}

		#region Helper Methods
		/// <summary>
		/// SetSecurityToControl runs twice. The first call applies the current flags, which are all
		/// false on a first call, so every guarded button starts disabled. The second call applies
		/// the flags read from the user's rights.
		/// </summary>
		private void SetUserSecurity()
		{
            SetSecurityToControl();

            if (m_clsAppObject != null)
            {
                // Each flag is one named right of the current user, checked through
                // BaseDataAccess.GetUserSecurity.
                m_bAddShipment = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpAddShip");
                m_bEditShipment = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpEditShip");
                m_bDeleteShipment = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpDeleteShip");
                m_bCompleted = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpMarkCompShip");
                // Drag and drop needs add or edit rights; delete and complete rights do not count.
                m_bDragDrop = m_bAddShipment || m_bEditShipment;                
                m_isPrintDisabled = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "ShpMayPrint");
            }
            SetSecurityToControl();
		}

		/// <summary>
		/// Maps each permission flag onto its toolbar button. The add button and its drop-down
		/// share one flag, and Print is enabled straight from m_isPrintDisabled.
		/// </summary>
		private void SetSecurityToControl()
		{
			this.btnAddShipment.Enabled = m_bAddShipment;
			this.btnAddShipmentDropDown.Enabled = m_bAddShipment;
			this.btnEditShipment.Enabled = m_bEditShipment;
			this.btnDeleteShipment.Enabled = m_bDeleteShipment;
			this.btnCompleted.Enabled = m_bCompleted;
            this.btnPrint.Enabled = m_isPrintDisabled;
		}

        /// <summary>
        /// Relays the child control's event; the null check means nothing happens when no one has
        /// subscribed.
        /// </summary>
        private void OnRefreshRemovedWorkOrderGroup(ZALDETIA.CommonLibrary.Scheduling.WorkOrderGroupList oWorkOrderGroupList, int ShipmentID)
        {
            if (m_RefreshRemovedWorkOrderGroup != null)
            {
                m_RefreshRemovedWorkOrderGroup(oWorkOrderGroupList, ShipmentID);
            }
        }
        /// <summary>
        /// Backing delegate of the RefreshRemovedWorkOrderGroup event; it changes only through the
        /// synchronized add and remove accessors.
        /// </summary>
        private ShippingEventHandler5 m_RefreshRemovedWorkOrderGroup;
        /// <summary>
        /// Adds the removed groups' work orders to the grid shipment with the given ID, then
        /// rebuilds the grid. AddWorkOrders is called once per group that holds work orders, with
        /// that group's whole list. Nothing happens when the ID is not in the grid.
        /// </summary>
        private void OnRefreshListShip(ZALDETIA.CommonLibrary.Scheduling.WorkOrderGroupList oWorkOrderGroupList, int ShipmentID)
        {
            bool isExist = false;
            Shipment tempShipIndataGrid = null;
            // Looks for the row by shipment ID; the cast expects every row's Tag to be a Shipment.
            foreach (DataGridViewRow row in dgvShipments.Rows)
            {
                tempShipIndataGrid = (Shipment)row.Tag;
                if (tempShipIndataGrid.ID == ShipmentID)
                {
                    isExist = true;
                    break;
                }
            }
            if (isExist)
            {
                if (tempShipIndataGrid != null)
                {
                    // Groups with no work orders are skipped, so AddWorkOrders is called only with
                    // non-empty lists.
                    for (int i = 0; i < oWorkOrderGroupList.Count; i++)
                    {
                        if (oWorkOrderGroupList[i].WorkOrders.Count > 0)
                        {
                            AddWorkOrders(tempShipIndataGrid, oWorkOrderGroupList[i].WorkOrders);
                        }
                    }
                    // Rebuilds the grid from m_alShipments as it stands; the list is not reloaded
                    // from the database here.
                    PopulateShipments();
                }

            }
        }

        /// <summary>
        /// Selects the row of ShipmentID and scrolls it into view. It then reloads that shipment
        /// from the database and pushes the fresh copy into the list, the row and the summary pane.
        /// When no row has that ID, every row stays deselected and the reload block is skipped.
        /// </summary>
        private void RefreshShipment(int ShipmentID)
        {
            Shipment tempShipIndataGrid = null;
            // Clears every selection first so that only the matching row ends up selected.
            foreach (DataGridViewRow item in dgvShipments.Rows)
            {
                item.Selected = false;
            }


            foreach (DataGridViewRow row in dgvShipments.Rows)
            {
                m_oSelectedRow = row;
                tempShipIndataGrid = (Shipment) row.Tag;
                if (tempShipIndataGrid.ID == ShipmentID)
                {
                    // Selecting the row also raises SelectionChanged, which refreshes the summary
                    // through RefreshShipmentSummary unless a load or another refresh is under
                    // way. The block below then reloads the shipment once more.
                    row.Selected = true;
                    dgvShipments.FirstDisplayedScrollingRowIndex = row.Index;
                    break;
                }
            }
            
            if (dgvShipments.SelectedRows.Count > 0)
            {
                m_oSelectedRow = dgvShipments.SelectedRows[0];
                Shipment oShipment = (Shipment) m_oSelectedRow.Tag;
                // The grid's Tag can be older than the database after a drop or a status change,
                // so the shipment is read again for the current view.
                oShipment = m_oDataAccess.GetShipment(oShipment.ID, CurrentView, false);

                // Swaps the fresh copy into m_alShipments so that a later PopulateShipments shows
                // the new data. A shipment missing from the list is not added.
                for (int i = 0; i < m_alShipments.Count; i++)
                {
                    Shipment tmpShip = m_alShipments[i];
                    if (oShipment.ID == tmpShip.ID)
                    {
                        m_alShipments[i] = oShipment;
                        break;
                    }
                }

                // Rewrites the row's cells and sets its Tag to the fresh copy, and the summary
                // pane then shows that same object.
                PopulateShipment(oShipment);
                addEditShipmentControl1.RefreshControls(oShipment, true, false, false, true);
            }
            
        }

        /// <summary>
        /// Only the first shipment ID is used; the remaining arguments are not read.
        /// </summary>
        private void OnRefreshShipment(int ShipmentID, int eShipmentStatus, int WindowCount, int ShipmentID1, int eShipmentStatus1, int WindowCount1)
        {
            RefreshShipment(ShipmentID);
        }

		/// <summary>
		/// Acts only when ChangeData is true and the grid has rows. It refreshes row 0, which is
		/// the first row of the current sort and not the selected row, and makes it m_oSelectedRow.
		/// </summary>
		public void RefreshControl()
		{
            Cursor = Cursors.WaitCursor;
			if(this.ChangeData == true)
            {
                if (dgvShipments.Rows.Count > 0)
                {
                    Shipment oShipment = (Shipment)dgvShipments.Rows[0].Tag;
                    m_oSelectedRow = dgvShipments.Rows[0];
                    oShipment = m_oDataAccess.GetShipment(oShipment.ID, CurrentView, false);
                    PopulateShipment(oShipment);
                    this.addEditShipmentControl1.RefreshControls(oShipment, true, false, false, true);
                }

            }
            Cursor = Cursors.Default;
		}
        /// <summary>
        /// Does what RefreshControl() does, but for the row at index, then selects that row and
        /// scrolls it to the top. index must be a valid row index whenever the grid has rows.
        /// </summary>
        private void RefreshControl(int index)
        {
            Cursor = Cursors.WaitCursor;
            if (dgvShipments.Rows.Count > 0)
            {
                Shipment oShipment = (Shipment)dgvShipments.Rows[index].Tag;
                m_oSelectedRow = dgvShipments.Rows[index];
                oShipment = m_oDataAccess.GetShipment(oShipment.ID, CurrentView, false);
                PopulateShipment(oShipment);
                this.addEditShipmentControl1.RefreshControls(oShipment, true, false, false, true);

                dgvShipments.Rows[index].Selected = true;
                dgvShipments.FirstDisplayedScrollingRowIndex = index;
            }
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Refreshes up to two list entries in place and then rebuilds the grid. A status of -1 or
        /// an ID of 0 skips that pair. An ID that is not in the list is skipped, and a null from
        /// GetShipment keeps the old entry. For example, (12, 1, n, 0, -1, n) reloads shipment 12
        /// only.
        /// </summary>
        private void PopulateShipments(int ShipmentID, int eShipmentStatus, int WindowCount, int ShipmentID1, int eShipmentStatus1, int WindowCount1)
        {
            if (eShipmentStatus != -1)
            {
                if (ShipmentID != 0)
                {
                    for (int i = 0; i < m_alShipments.Count; i++)
                    {
                        if (m_alShipments[i].ID == ShipmentID)
                        {
                            // Only entries already in the list are reloaded, and the loop stops at
                            // the first match.
                            Shipment oShipment = m_oDataAccess.GetShipment(ShipmentID, CurrentView, false);
                            if (oShipment == null)
                            {
                                break;
                            }
                            m_alShipments[i] = oShipment;
                            break;
                        }
                    }
                }
            }

            if (eShipmentStatus1 != -1 && ShipmentID1 != 0)
            {
                for (int i = 0; i < m_alShipments.Count; i++)
                {
                    if (m_alShipments[i].ID == ShipmentID1)
                    {
                        Shipment oShipment = m_oDataAccess.GetShipment(ShipmentID1, CurrentView, false);
                        if (oShipment == null)
                        {
                            break;
                        }
                        m_alShipments[i] = oShipment;
                        break;
                    }
                }
            }

            PopulateShipments();
        }

        /// <summary>
        /// Updates from oShipment the one row whose Tag ID equals oShipment.ID. Before that, it
        /// decides from the whole list whether the internal and over-capacity columns are shown.
        /// Nothing happens when the list is empty, and only the column visibility changes when no
        /// row matches.
        /// </summary>
        private void PopulateShipment(Shipment oShipment)
		{
            if (m_alShipments.Count > 0)
            {
                bool bInternal = false;
                bool bOverCapacity = false;
                // A column is shown as soon as one listed shipment needs it. Index -1 tells
                // ShipmentOverCapacity to test the shipment without touching a row.
                foreach (Shipment shipment in m_alShipments)
                {
                    if (shipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                        bInternal = true;
                    if(ShipmentOverCapacity(-1, shipment))
                        bOverCapacity = true;
                }
                dgvShipments.Columns[chIsInternal.Name].Visible = bInternal;
                dgvShipments.Columns[chOverCapacity.Name].Visible = bOverCapacity;
                
                Shipment tmpShip = null;
                foreach (DataGridViewRow row in dgvShipments.Rows)
                {
                    tmpShip = (Shipment)row.Tag;
                    if (tmpShip.ID == oShipment.ID)
                    {
                        // Sets or clears this row's over-capacity icon and tooltip.
                        ShipmentOverCapacity(row.Index, tmpShip);

                        row.Cells["chShipmentNum"].Value = oShipment.ShipmentNumber;
                        row.Cells["chShipmentName"].Value = oShipment.Name;
                        row.Cells["chTrailerType"].Value = oShipment.TrailerType;
                        // DateTime.MinValue marks an unset date. The "NOT FOUND" text later fails
                        // to parse in dgvShipments_SortCompare, which then treats it as MinValue.
                        if (oShipment.LoadDate == DateTime.MinValue)
                        {
                            row.Cells["chLoadDate"].Value = "NOT FOUND";
                        }
                        else
                        {
                            row.Cells["chLoadDate"].Value = oShipment.LoadDate.ToShortDateString();
                        }
                        if (oShipment.ShipDate == DateTime.MinValue)
                        {
                            row.Cells["chShipDate"].Value = "NOT FOUND";
                        }
                        else
                        {
                            row.Cells["chShipDate"].Value = oShipment.ShipDate.ToShortDateString();
                        }

                        // The internal status is shown only after an internal shipment has left,
                        // for example InTransit or Received. Shipments that are not internal, or
                        // not yet shipped, show the normal shipment status.
                        if(oShipment.InternalShipmentStatus == InternalShipmentStatus.NotInternal)
                        {
                            row.Cells[chStatus.Name].Value = oShipment.Status.ToString();
                        }
                        else if (oShipment.InternalShipmentStatus == InternalShipmentStatus.NotShipped)
                        {
                            row.Cells[chStatus.Name].Value = oShipment.Status.ToString();
                        }
                        else
                        {
                            row.Cells[chStatus.Name].Value = oShipment.InternalShipmentStatus.ToString();
                        }
                        row.Cells["chWindowCount"].Value = oShipment.TotalWindowCount;
                        row.Cells["chShippingZone"].Value = oShipment.ShippingZone;
                        row.Cells["chShippingMethod"].Value = oShipment.ShippingMethod;
                        // Remaining capacity is the total minus the used amount: 40000 − 31500
                        // gives 8500. An overloaded trailer shows a negative number.
                        row.Cells["chAvailableCapacity"].Value = (oShipment.TrailerCapacity - oShipment.ActualTrailerCapacity);
                        row.Cells["chAvailableAreaCapacity"].Value = (oShipment.TrailerAreaCapacity - oShipment.ActualTrailerAreaCapacity);
                        // When shipment planning is on, rows of shipments whose planning is
                        // finished are painted yellow; no other colour is assigned here.
                        if (m_oConfig.PlanShipment && oShipment.IsFinishPlanning)
                        {
                            row.DefaultCellStyle.BackColor = Color.Yellow;
                        }

                        // The icon and its branch tooltip are set only when the internal column is
                        // visible, which bInternal decided above.
                        if(bInternal && oShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                        {
                            row.Cells[chIsInternal.Name].Value = new Bitmap(Resources.XPViewShipping, 16, 16);
                            row.Cells[chIsInternal.Name].ToolTipText = "Shipping Branch: " + oShipment.ShippingBranchName + Environment.NewLine +
                                                             "Receiving Branch: " + oShipment.ReceivingBranchName;
                        }

                        // Replaces the Tag with the new object, so later lookups through the row
                        // see these values.
                        row.Tag = oShipment;
                    }
                }
            }
        }

        /// <summary>
        /// Signature used to marshal PopulateShipments onto the UI thread.
        /// </summary>
        public delegate void PopulateListViewDelegate();
        /// <summary>
        /// Rebuilds every grid row from m_alShipments, then reapplies the saved sort and selects
        /// the first row. It may be called from the search thread, because it redirects itself to
        /// the UI thread first.
        /// </summary>
        private void PopulateShipments()
        {
            if (this.InvokeRequired)
            {
                // This is a worker thread so delegate the task.
                this.Invoke(new PopulateListViewDelegate(this.PopulateShipments), null);
                return;
            }
            // Column visibility is decided from the whole list before any row is added.
            bool bInternal = false;
            bool bOverCapacity = false;
            foreach (Shipment shipment in m_alShipments)
            {
                if (shipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                    bInternal = true;
                if (ShipmentOverCapacity(-1, shipment))
                    bOverCapacity = true;
            }
            dgvShipments.Columns[chIsInternal.Name].Visible = bInternal;
            dgvShipments.Columns[chOverCapacity.Name].Visible = bOverCapacity;

            // Clearing also removes the "Searching..." placeholder added by StartSearching.
            dgvShipments.Rows.Clear();

            // Selection changes caused by Rows.Add are ignored while this is true, so the summary
            // is not reloaded for each row.
            this.m_IsLoading = true;
            foreach (Shipment shipment in m_alShipments)
            {
                dgvShipments.Rows.Add();

                // The new row is the last one, because sorting happens only after the loop.
                DataGridViewRow row = dgvShipments.Rows[dgvShipments.Rows.Count - 1];

                // Sets or clears the over-capacity icon of this row.
                ShipmentOverCapacity(row.Index, shipment);
                row.Cells[chShipmentNum.Name].Value = shipment.ShipmentNumber;
                row.Cells[chShipmentName.Name].Value = shipment.Name;

                row.Cells[chTrailerType.Name].Value = shipment.TrailerType;
                if (shipment.LoadDate == DateTime.MinValue)
                {
                    row.Cells[chLoadDate.Name].Value = "NOT FOUND";
                }
                else
                {
                    row.Cells[chLoadDate.Name].Value = shipment.LoadDate.ToShortDateString();
                }
                if (shipment.ShipDate == DateTime.MinValue)
                {
                    row.Cells[chShipDate.Name].Value = "NOT FOUND";
                }
                else
                {
                    row.Cells[chShipDate.Name].Value = shipment.ShipDate.ToShortDateString();
                }
                if (shipment.InternalShipmentStatus == InternalShipmentStatus.NotInternal)
                {
                    row.Cells[chStatus.Name].Value = shipment.Status.ToString();
                }
                else if (shipment.InternalShipmentStatus == InternalShipmentStatus.NotShipped)
                {
                    row.Cells[chStatus.Name].Value = shipment.Status.ToString();
                }
                else
                {
                    row.Cells[chStatus.Name].Value = shipment.InternalShipmentStatus.ToString();
                }
                row.Cells[chWindowCount.Name].Value = shipment.TotalWindowCount;
                row.Cells[chShippingZone.Name].Value = shipment.ShippingZone;
                row.Cells[chShippingMethod.Name].Value = shipment.ShippingMethod;
                // Available weight and area are the totals minus the used amounts, as in
                // PopulateShipment.
                row.Cells[chAvailableCapacity.Name].Value = (shipment.TrailerCapacity - shipment.ActualTrailerCapacity);
                row.Cells[chAvailableAreaCapacity.Name].Value = (shipment.TrailerAreaCapacity - shipment.ActualTrailerAreaCapacity);
                if (m_oConfig.PlanShipment && shipment.IsFinishPlanning)
                {
                    row.DefaultCellStyle.BackColor = Color.Yellow;
                }
                if (bInternal && shipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                {
                    row.Cells[chIsInternal.Name].Value = new Bitmap(Resources.XPViewShipping, 16, 16);
                    row.Cells[chIsInternal.Name].ToolTipText = "Shipping Branch: " + shipment.ShippingBranchName + Environment.NewLine +
                                                             "Receiving Branch: " + shipment.ReceivingBranchName;
                }
                row.Tag = shipment;
            }
            // From here on, selection changes go through SelectionChanged again. The selection set
            // below therefore reloads the summary for the first row through
            // RefreshShipmentSummary.
            this.m_IsLoading = false;
            dgvShipments.ClearSelection();
            // m_iSortedColumn must be a valid column index. The two date columns sort through
            // dgvShipments_SortCompare and the other columns by cell value.
            dgvShipments.Sort(dgvShipments.Columns[m_iSortedColumn], m_eSortDirection);
            if (dgvShipments.Rows.Count > 0)
            {
                // Row 0 is the top row after sorting; an empty grid leaves nothing selected.
                dgvShipments.Rows[0].Selected = true;
            }
            dgvShipments.Refresh();
        }

        
		/// <summary>
		/// Opens the new shipment dialog with the next shipment number, which is read before the
		/// dialog opens whether or not the user saves. On OK the dialog's shipment is added to the
		/// list. RefreshShipmentsView then reloads the list from the database, so the grid shows
		/// the saved state.
		/// </summary>
		private void NewShipment()
		{
            Shipment oShipment = new Shipment();
            oShipment.ShipmentNumber = m_oDataAccess.GetNextShipmentNumber();
            oShipment.CreationDate = System.DateTime.Now;
            AddEditShipment frm = new AddEditShipment();
            frm.Initialize(m_clsAppObject, m_oDataAccess, m_oConfig, oShipment, false);
            frm.ShowDialog(this);

            if (frm.DialogResult == DialogResult.OK)
            {
                m_alShipments.Add(frm.ShipmentObj);
                
                // Replaces m_alShipments with a fresh query for the current view and filters.
                RefreshShipmentsView();
                if (dgvShipments.Rows.Count > 0)
                {
                    // Row 0 is the top row of the current sort, not necessarily the new shipment.
                    dgvShipments.Rows[0].Selected = true;
                    dgvShipments.FirstDisplayedScrollingRowIndex = 0;
                }

            }
		}
		/// <summary>
		/// The weekly dialog saves its own shipments; on OK the view is reloaded to show them.
		/// </summary>
		private void NewWeeklyShipments()
		{
			AddWeeklyShipment frm = new AddWeeklyShipment();
			frm.Initialize(m_oDataAccess, m_oConfig);

			DialogResult result = frm.ShowDialog(this);
			if (result == DialogResult.OK)
			{
				RefreshShipmentsView();
			}
		}

		/// <summary>
		/// Opens the selected shipment in the edit dialog. Each group's work orders are reloaded
		/// from the database first. The dialog works on a clone, so Cancel leaves the grid's object
		/// unchanged.
		/// </summary>
		private void EditShipment()
		{
 			if(dgvShipments.SelectedRows.Count > 0)
			{
                Shipment oShipment = (Shipment)dgvShipments.SelectedRows[0].Tag;
				if (oShipment != null)
				{
                    // Captured before the dialog because RefreshControl needs the row index
                    // afterwards.
                    int selectedIndex = dgvShipments.SelectedRows[0].Index;
                    for (int i = 0; i < oShipment.WorkOrderGroups.Count; i++)
                    {
                        WorkOrderGroup group = oShipment.WorkOrderGroups[i];
                        // The list is emptied first so that the load below does not add
                        // duplicates; after Clear the count test below is always true.
                        if (group.WorkOrders.Count > 0)
                            group.WorkOrders.Clear();

                        if (group.WorkOrders.Count <= 0)
                        {
                            group.WorkOrders.AddRange(m_oDataAccess.GetWorkOrdersForWorkOrderGroup(group.ID));
                        }
                    }


					// The clone carries the freshly loaded work orders into the dialog.
					Shipment newShipment = oShipment.CloneMe();
					AddEditShipment frm = new AddEditShipment();
					frm.Initialize(m_clsAppObject, m_oDataAccess, m_oConfig, newShipment, true);
					frm.ShowDialog(this);

					if (frm.DialogResult == DialogResult.OK)
					{
						// PopulateShipment repaints the row from the original object.
						// RefreshControl then reloads the shipment from the database for the row
						// and the summary pane.
						PopulateShipment(oShipment);
                        RefreshControl(selectedIndex);
					}
				}
			}
		}
        
		/// <summary>
		/// Deletes each selected shipment after confirmation. Shipments with work order groups go
		/// through the RemoveWorkOrders dialog, which decides whether the groups are removed or
		/// moved to another shipment before the delete. Shipments without groups get a plain Yes/No
		/// box. Each deleted shipment is flagged through StatusAction and then dropped from the
		/// grid and the list.
		/// </summary>
		private void DeleteShipment()
		{
			if (dgvShipments.SelectedRows.Count <= 0)
			{
				return;
			}

			bool bResult = false;

			foreach(DataGridViewRow row in dgvShipments.SelectedRows)
			{
                bResult = false;
                Shipment oShipment = (Shipment) row.Tag;
                // Current work orders are loaded so that the RemoveWorkOrders dialog shows what
                // each group holds now.
                foreach (WorkOrderGroup group in oShipment.WorkOrderGroups)
                {
                    if (group.WorkOrders.Count > 0)
                        group.WorkOrders.Clear();
                    group.WorkOrders.AddRange(m_oDataAccess.GetWorkOrdersForShippingConform(group.ID));
                }
					
                String sShipNumAndName = "";
                // These defaults are overwritten from oShipment just below.
                Guid emptyGuid = Guid.Empty;
                String sShipId = emptyGuid.ToString();
                int iShipStatus = 0;



                WorkOrderGroupList tempWOList = new WorkOrderGroupList();
                iShipStatus = (int)oShipment.Status;
                sShipId = oShipment.ID.ToString();
                sShipNumAndName = oShipment.ShipmentNumber + " - " + oShipment.Name;
                foreach (WorkOrderGroup workOrderGroup in oShipment.WorkOrderGroups)
                {
                    tempWOList.Add(workOrderGroup);
                }

                // Groups exist, so the user must choose where their work orders go before the
                // shipment can be deleted.
                if (tempWOList.Count > 0)
                {
                    RemoveWorkOrders frm = new RemoveWorkOrders();
                    // The dialog receives the shipment ID as text, a "number - name" caption and
                    // the shipment status as an int.
                    frm.Initialize(m_oDataAccess, tempWOList, sShipId, sShipNumAndName, iShipStatus);
                    DialogResult result = frm.ShowDialog(this);

                    // Yes is the only result that changes data; any other result leaves the
                    // shipment and its groups untouched and bResult false.
                    if (result == DialogResult.Yes)
                    {
                        tempWOList.DragNDropSuccess = true;
                        tempWOList.DragNDropTo = this.Name;
                        // MoveTo records the user's choice on tempWOList. StatusMove then picks
                        // the database call: 1 removes the groups from the shipment, and 2 moves
                        // them to the shipment picked in the dialog.
                        tempWOList.MoveTo(frm.StatusWorkOrders, Convert.ToInt32(frm.ShipmentID));

                        if (tempWOList.StatusMove == 1)
                        {
                            m_oDataAccess.RemoveWOGroupFromShipmentRevised(tempWOList);
                        }
                        else if (tempWOList.StatusMove == 2)
                        {
                            m_oDataAccess.MoveWOGroupToDiffShipmentRevised(tempWOList, tempWOList.ShipmentID);
                        }

                        // The shipment itself is deleted only after its groups have been removed
                        // or moved.
                        m_oDataAccess.DeleteShipment(oShipment, false);
                        bResult = true;
                    }

                    if (frm != null)
                    {
                        frm.Dispose();
                        frm = null;
                    }
                }
                else
                {
                    // There are no groups to relocate, so a plain confirmation is enough.
                    DialogResult dr = ZALDETIABox.Show("Do you want to delete Shipment #" + oShipment.ShipmentNumber.ToString() + " ?", "Warning", MessageBoxButtons.YesNo);
                    if (dr == DialogResult.Yes)
                    {
                        m_oDataAccess.DeleteShipment(oShipment, false);
                        bResult = true;
                    }
                }


                // find the shipment and set the status to action for deleted
                for (int i = 0; i < m_alShipments.Count; i++)
                {
                    Shipment tmpShip = m_alShipments[i];

                    if (tmpShip.ID == oShipment.ID)
                    {
                        // True means the shipment was deleted in this pass; a declined delete
                        // stores false.
                        tmpShip.StatusAction = bResult; // means the status has been set or deleted
                        break;
                    }
                }
			}

            
            // delete any row that is not need to stay on look at status
            
            foreach (DataGridViewRow item in this.dgvShipments.SelectedRows)
            {
                Shipment shipment = (Shipment) item.Tag;
                // Uses the flag set above, so a declined delete keeps its row.
                if (CheckStatusActionAllShipment(shipment.ID))
                {
                    this.dgvShipments.Rows.Remove(item);
                }
            }
            // The break right after Remove keeps the loop from continuing over the list it has
            // just changed.
            foreach (Shipment shipment in m_alShipments)
            {
                if (shipment.StatusAction)
                {
                    m_alShipments.Remove(shipment);
                    break;
                }
            }
		}

        /// <summary>
        /// Returns the StatusAction flag of the list entry with this ID, or false when the ID is
        /// not in the list.
        /// </summary>
        private bool CheckStatusActionAllShipment(int ShipmentID)
        {
            bool returnValue = false;
            for (int i = 0; i < m_alShipments.Count; i++)
            {
                Shipment tmpShip = m_alShipments[i];

                if (tmpShip.ID == ShipmentID)
                {
                    returnValue = tmpShip.StatusAction;
                    break;
                }
            }
            return returnValue;
        }
		/// <summary>
		/// Moves the selected shipment on by one step. A shipment that is not internal is marked
		/// completed through MarkShipmentCompleted and removed from the grid and the list. An
		/// internal shipment that has not shipped goes to InTransit, and one in transit goes to
		/// Received and Shipped. Shipments that are already Shipped are left alone.
		/// </summary>
		private void MarkComplete()
		{
            
            if (dgvShipments.SelectedRows.Count > 0)
            {
                Shipment tmpShipment = (Shipment)dgvShipments.SelectedRows[0].Tag;
                // Current work orders are loaded so that frmShipmentComplete can count partially
                // loaded groups.
                foreach (WorkOrderGroup group in tmpShipment.WorkOrderGroups)
                {
                    if (group.WorkOrders.Count > 0)
                        group.WorkOrders.Clear();
                    group.WorkOrders.AddRange(m_oDataAccess.GetWorkOrdersForShippingConform(group.ID));
                }
                if (tmpShipment.Status != ShipmentStatus.Shipped)
                {
                    // The form is built in every case. Its StatusWorkOrders, ShipmentID and back
                    // order values are passed to MarkShipmentCompleted below whether or not it was
                    // shown.
                    frmShipmentComplete frm = new frmShipmentComplete(tmpShipment, m_oDataAccess, m_clsAppObject, m_oConfig);

                    bool modalResult = false;
                    // The default of Yes means no dialog is needed when nothing is partially
                    // loaded. The dialog appears only for partially loaded groups on shipments
                    // that are either not internal or internal and not yet shipped.
                    DialogResult drResult = DialogResult.Yes;
                    if (frm.PartiallyLoadedWorkOrderGroupCount > 0)
                    {
                        if (tmpShipment.InternalShipmentStatus == InternalShipmentStatus.NotShipped ||
                            tmpShipment.InternalShipmentStatus == InternalShipmentStatus.NotInternal)
                        {

                            drResult = frm.ShowDialog();
                            // Records that the dialog served as confirmation, so the In Transit
                            // question below is not asked as well.
                            modalResult = true;
                        }

                    }
                    if (drResult == DialogResult.Yes)
                    {
                        // Internal shipments branch on their internal status; a Received one
                        // matches neither inner case, and nothing happens.
                        if (tmpShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                        {
                            DialogResult dr = DialogResult.None;
                            if (tmpShipment.InternalShipmentStatus == InternalShipmentStatus.NotShipped)
                            {
                                if(modalResult == true)
                                {
                                    dr = DialogResult.Yes ; 
                                }
                                else
                                {
                                dr = MessageBox.Show("Are you sure Shipment " + tmpShipment.ShipmentNumber +
                                                     " has left " + tmpShipment.ShippingBranchName +
                                                     " for " + tmpShipment.ReceivingBranchName + "?", "Shipment In Transit",
                                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                                }
                                if (dr == DialogResult.Yes)
                                {
                                    // The database and the in-memory object are both updated, so
                                    // the row and later checks see InTransit.
                                    m_oDataAccess.UpdateInternalShipmentStatus(tmpShipment.ID, InternalShipmentStatus.InTransit);
                                    tmpShipment.InternalShipmentStatus = InternalShipmentStatus.InTransit;
                                    // The shipment record is synced only when the receiving branch
                                    // belongs to a different machine.
                                    if (m_oConfig.MultiSite)
                                    {
                                        string dealerSiteID = m_oDataAccess.GetMultiSiteMachineIDByBranchID(tmpShipment.ReceivingBranchID);
                                        if (m_sSourceMachineID != dealerSiteID)
                                        {
                                            MultiSiteSyncShipment(tmpShipment.ID.ToString(), m_sSourceMachineID, dealerSiteID);
                                        }
                                    }
                                    dgvShipments.SelectedRows[0].Tag = tmpShipment;
                                    // Reloads the row and the summary for this shipment from the
                                    // database.
                                    RefreshShipment(tmpShipment.ID);
                                    // Starts as the grid index and is replaced by the shipment's
                                    // list index when the shipment is found.
                                    int deleteIndex = dgvShipments.SelectedRows[0].Index;
                                    for (int i = 0; i < m_alShipments.Count; i++)
                                    {
                                        Shipment tmpShip = m_alShipments[i];
                                        if (tmpShip.ID == tmpShipment.ID)
                                        {
                                            deleteIndex = i;
                                            break;
                                        }
                                    }

                                    // With the In Transit option unchecked, in-transit shipments
                                    // leave the list; the grid row stays until the next rebuild.
                                    if (deleteIndex != -1 && !chkInTransit.Checked)
                                    {
                                        m_alShipments.RemoveAt(deleteIndex);
                                    }

                                }
                            }
                            else if (tmpShipment.InternalShipmentStatus == InternalShipmentStatus.InTransit)
                            {

                                dr = MessageBox.Show("Are you sure Shipment " + tmpShipment.ShipmentNumber +
                                                     " has been received at " + tmpShipment.ReceivingBranchName +
                                                     " from " + tmpShipment.ShippingBranchName + "?", "Shipment Arrived",
                                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                                if (dr == DialogResult.Yes)
                                {
                                    // Receiving closes both statuses: the internal status becomes
                                    // Received and the shipment status becomes Shipped.
                                    m_oDataAccess.UpdateInternalShipmentStatus(tmpShipment.ID, InternalShipmentStatus.Received);
                                    m_oDataAccess.UpdateShipmentStatus(tmpShipment.ID, ShipmentStatus.Shipped);

                                    tmpShipment.InternalShipmentStatus = InternalShipmentStatus.Received;
                                    dgvShipments.SelectedRows[0].Tag = tmpShipment;
                                    RefreshShipment(tmpShipment.ID);
                                    // When configured, the work orders on the shipment also get
                                    // their location updated.
                                    if (m_oConfig.SetWOLocationToShipmentLocation)
                                    {
                                        m_oDataAccess.UpdateWorkOrderLocationsOnShipment(tmpShipment.ID);
                                    }


                                    int deleteIndex = dgvShipments.SelectedRows[0].Index;
                                    for (int i = 0; i < m_alShipments.Count; i++)
                                    {
                                        Shipment tmpShip = m_alShipments[i];
                                        if (tmpShip.ID == tmpShipment.ID)
                                        {
                                            deleteIndex = i;
                                            break;
                                        }
                                    }
                                    // The list entry is removed; the grid row stays until the next
                                    // rebuild.
                                    if (deleteIndex != -1)
                                    {
                                        m_alShipments.RemoveAt(deleteIndex);
                                    }
                                }
                                return;
                            }
                        }
                        else if (tmpShipment.InternalShipmentStatus != InternalShipmentStatus.Received && tmpShipment.InternalShipmentStatus != InternalShipmentStatus.NotShipped)
                        {
                            // Reached only for shipments that are not internal, because the
                            // enclosing else excludes every internal status. The row and the list
                            // entry are removed afterwards, and since the status here is
                            // NotInternal, the In Transit tests below are always true.
                            m_oDataAccess.MarkShipmentCompleted("00000000-0000-0000-0000-000000000000",
                                          m_clsAppObject.User.UserID.ToString(),
                                          m_clsAppObject.User.MachineID.ToString(),
                                          tmpShipment.ID,
                                          true,
                                          Convert.ToInt16(frm.StatusWorkOrders),
                                          frm.ShipmentID.ToString(),
                                          frm.BackOrderReasonID,
                                          frm.BackOrderComment,
                                          tmpShipment.IsInternal);
                            int deleteIndex = -1;
                            // Removes the selected row by index. The list entry is then found
                            // separately by ID, because list order and grid order differ after
                            // sorting.
                            deleteIndex = dgvShipments.SelectedRows[0].Index;
                            if (deleteIndex != -1)
                            {
                                if (!chkInTransit.Checked || tmpShipment.InternalShipmentStatus != InternalShipmentStatus.InTransit)
                                {
                                    dgvShipments.Rows.Remove(dgvShipments.Rows[deleteIndex]);
                                }
                            }

                            deleteIndex = -1;
                            for (int i = 0; i < m_alShipments.Count; i++)
                            {
                                Shipment tmpShip = m_alShipments[i];
                                if (tmpShip.ID == tmpShipment.ID)
                                {
                                    deleteIndex = i;
                                    break;
                                }
                            }
                            if (deleteIndex != -1)
                            {
                                if (!chkInTransit.Checked || tmpShipment.InternalShipmentStatus != InternalShipmentStatus.InTransit)
                                {
                                    m_alShipments.RemoveAt(deleteIndex);
                                }
                            }
                        }
                    }
                }
            }
		}

		
		/// <summary>
		/// Prints shipping manifests for the given shipments. Default reports are gathered first
		/// and then the user's own, and the chooser opens only when at least one report was found.
		/// After a print, the groups of every listed shipment are flagged ManifestPrinted=1 and the
		/// summary is refreshed.
		/// </summary>
		private void PrintShippingManifestAll(ShipmentList oShipmentList)
		{
            Cursor = Cursors.WaitCursor;

            // Must be set before the chooser opens, since GetPathFile builds the manifest XML from
            // it.
            m_oShipmentListToPrint = oShipmentList;

            ArrayList tempResult = m_oDataAccess.GetAllScheduleDefaultActiveReports(m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ShippingManifest);// no reporting interface
            ArrayList result = new ArrayList();
            bool hasDefaultReport = false;
            bool hasUserModifiedReport = false;

            result = ViewReporting.GetReportAndSubReports(tempResult, ref hasDefaultReport, SchedulerActiveReportTypes.ShippingManifest);
            tempResult = m_oDataAccess.GetAllScheduleActiveReports(true, m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ShippingManifest);
            // Both lists end up in one chooser; each flag records whether its source contributed a
            // report.
            result.AddRange(ViewReporting.GetReportAndSubReports(tempResult, ref hasUserModifiedReport, SchedulerActiveReportTypes.ShippingManifest));
            
            Cursor = Cursors.Default;
            if (hasDefaultReport || hasUserModifiedReport)
            {
                Cursor = Cursors.WaitCursor;
                ViewReportingLogic scheduleActiveReportsLogic = new ViewReportingLogic(result, m_oConfig);
                // The report logic calls GetPathFile each time it needs a data file for a chosen
                // report.
                scheduleActiveReportsLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(GetPathFile);
                ReportChooser frm = new ReportChooser(result);
                frm.PrintReports += new ReportChooser.OnPrintReportsHandler(scheduleActiveReportsLogic.PrintReportsWithoutCreatingData);
                frm.ViewReportObject += new ReportChooser.OnViewReportHandlerObject(scheduleActiveReportsLogic.ViewReportWithoutCreatingData);
                
                // && binds tighter than ||, so the test reads as "the chooser and the logic both
                // returned OK, or Print was clicked".
                if (frm.ShowDialog(this) == DialogResult.OK && scheduleActiveReportsLogic.DialogResult == DialogResult.OK ||
                    scheduleActiveReportsLogic.PrintClicked == true)
                {
                    ArrayList oWorkOrderGroupIDs = null;
                    string sFilter = GetWorkOrderGroupsFromShipment(m_oShipmentListToPrint, ref oWorkOrderGroupIDs);
                    // The filter limits the update to the work order groups of the printed
                    // shipments, for example "WorkOrderGroupID in('a','b')".
                    m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sFilter, "ManifestPrinted=1");
                    RefreshShipmentSummary();
                }
                frm.Close();
                frm.Dispose();
                frm = null;

                // Asks the report logic to delete its data source files once the chooser has
                // closed.
                scheduleActiveReportsLogic.DeleteDataSourceFiles();
                scheduleActiveReportsLogic = null;
                Cursor = Cursors.Default;
            }
            else
            {

                ZALDETIABox.Show("Could not find a Shipping Manifest report; check Setup->Reports to make sure that "
                           + "you have one defined.", "Error", MessageBoxButtons.OK);
            }
		}

        /// <summary>
        /// Follows the same flow as the manifest, for Exception Reports, but writes no printed
        /// flag.
        /// </summary>
        private void PrintExceptionReportAll(ShipmentList oShipmentList)
		{
            Cursor = Cursors.WaitCursor;

            m_oShipmentListToPrint = oShipmentList;

            ArrayList tempResult = m_oDataAccess.GetAllScheduleDefaultActiveReports(m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ExceptionReport);// no reporting interface
            ArrayList result = new ArrayList();
            bool hasDefaultReport = false;
            bool hasUserModifiedReport = false;
            
            result = ViewReporting.GetReportAndSubReports(tempResult, ref hasDefaultReport, SchedulerActiveReportTypes.ExceptionReport);
            tempResult = m_oDataAccess.GetAllScheduleActiveReports(true, m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ExceptionReport);
            result.AddRange(ViewReporting.GetReportAndSubReports(tempResult, ref hasUserModifiedReport, SchedulerActiveReportTypes.ExceptionReport));

            Cursor = Cursors.Default;
			if(hasDefaultReport || hasUserModifiedReport)
			{
                Cursor = Cursors.WaitCursor;
				ViewReportingLogic scheduleActiveReportsLogic = new ViewReportingLogic(result, m_oConfig);
                scheduleActiveReportsLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(GetPathFile);
				ReportChooser frm = new ReportChooser(result);
				frm.PrintReports += new ReportChooser.OnPrintReportsHandler(scheduleActiveReportsLogic.PrintReportsWithoutCreatingData);
                frm.ViewReportObject += new ReportChooser.OnViewReportHandlerObject(scheduleActiveReportsLogic.ViewReportWithoutCreatingData);
				frm.ShowDialog(this);
                frm.Close();
                frm.Dispose();
                frm = null;
				scheduleActiveReportsLogic.DeleteDataSourceFiles();
				scheduleActiveReportsLogic = null;
                Cursor = Cursors.Default;
			}
			else
			{

                ZALDETIABox.Show("Could not find a Exception Report; check Setup->Reports to make sure that "
                    + "you have one defined.", "Error", MessageBoxButtons.OK);
			}
		}

        /// <summary>
        /// Prints the Exception Report for one shipment sent by the summary pane. It stops with a
        /// message when every group is fully loaded, or when the shipment has no groups and is
        /// Shipped; with no groups and any other status it stops silently. Otherwise it prints
        /// through the same chooser flow as PrintExceptionReportAll.
        /// </summary>
        private void PrintExceptionReport(Shipment shipment)
		{
            if (shipment == null)
                return;

            Shipment oSelectedShipment = shipment;
            if (shipment == null)
                return;

            if (oSelectedShipment == null || oSelectedShipment.WorkOrderGroups.Count <= 0)
            {
                if (oSelectedShipment.Status == ShipmentStatus.Shipped)
                {
                    ZALDETIABox.Show("All items have been scanned into selected shipment(s) !", "Warning", MessageBoxButtons.OK);
                }
                return;

            }

            bool bException = false;
            // A group is an exception when its ordered and loaded quantities differ, for example
            // 10 against 8, and one such group is enough.
            for (int i = 0; i < oSelectedShipment.WorkOrderGroups.Count; i++)
            {
                WorkOrderGroup group = oSelectedShipment.WorkOrderGroups[i];
                if (group.Quantity != group.QuantityLoaded)
                {
                    bException = true;
                    break;
                }
            }
            if (!bException)
            {
                ZALDETIABox.Show("All items have been scanned into selected shipment(s) !", "Warning", MessageBoxButtons.OK);
                return;
            }
                
            Cursor = Cursors.WaitCursor;

            // The print list holds just this shipment, which is what GetPathFile will read.
            m_oShipmentListToPrint = new ShipmentList();
            m_oShipmentListToPrint.Add(oSelectedShipment);

            ArrayList temp = m_oDataAccess.GetAllScheduleDefaultActiveReports(m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ExceptionReport);// no reporting interface
            ArrayList result = new ArrayList();
            bool hasDefaultReport = false;
            bool hasUserModifiedReport = false;

            result = ViewReporting.GetReportAndSubReports(temp, ref hasDefaultReport, SchedulerActiveReportTypes.ExceptionReport);
            temp = m_oDataAccess.GetAllScheduleActiveReports(true, m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ExceptionReport);
            result.AddRange(ViewReporting.GetReportAndSubReports(temp, ref hasUserModifiedReport, SchedulerActiveReportTypes.ExceptionReport));

            Cursor = Cursors.Default;
            if (hasDefaultReport || hasUserModifiedReport)
            {
                Cursor = Cursors.WaitCursor;
                ViewReportingLogic scheduleActiveReportsLogic = new ViewReportingLogic(result, m_oConfig);
                scheduleActiveReportsLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(GetPathFile);
                ReportChooser frm = new ReportChooser(result);
                frm.PrintReports += new ReportChooser.OnPrintReportsHandler(scheduleActiveReportsLogic.PrintReportsWithoutCreatingData);
                frm.ViewReportObject += new ReportChooser.OnViewReportHandlerObject(scheduleActiveReportsLogic.ViewReportWithoutCreatingData);
                frm.ShowDialog(this);
                frm.Close();
                frm.Dispose();
                frm = null;
                scheduleActiveReportsLogic.DeleteDataSourceFiles();
                scheduleActiveReportsLogic = null;
                Cursor = Cursors.Default;
            }
            else
            {

                ZALDETIABox.Show("Could not find a Exception Report; check Setup->Reports to make sure that "
                    + "you have one defined.", "Error", MessageBoxButtons.OK);
            }
		}

        /// <summary>
        /// Follows the same flow as the manifest, with packing slip reports. After a print,
        /// PackingSlipPrinted=1 is set on the printed groups.
        /// </summary>
        private void PrintPackingSlipAll(ShipmentList oShipmentList)
		{
            Cursor = Cursors.WaitCursor;

            m_oShipmentListToPrint = oShipmentList;

            ArrayList tempResult = m_oDataAccess.GetAllScheduleDefaultActiveReports(m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.PackingSlip);// no reporting interface
            ArrayList result = new ArrayList();
            bool hasDefaultReport = false;
            bool hasUserModifiedReport = false;
            result = ViewReporting.GetReportAndSubReports(tempResult, ref hasDefaultReport, SchedulerActiveReportTypes.PackingSlip);
            tempResult = m_oDataAccess.GetAllScheduleActiveReports(true, m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.PackingSlip);
            result.AddRange(ViewReporting.GetReportAndSubReports(tempResult, ref hasUserModifiedReport, SchedulerActiveReportTypes.PackingSlip));

            Cursor = Cursors.Default;
            if (hasDefaultReport || hasUserModifiedReport)
			{
                Cursor = Cursors.WaitCursor;
				ViewReportingLogic scheduleActiveReportsLogic = new ViewReportingLogic(result, m_oConfig);
                scheduleActiveReportsLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(GetPathFile);
				ReportChooser frm = new ReportChooser(result);

				frm.PrintReports += new ReportChooser.OnPrintReportsHandler(scheduleActiveReportsLogic.PrintReportsWithoutCreatingData);
				frm.ViewReportObject += new ReportChooser.OnViewReportHandlerObject(scheduleActiveReportsLogic.ViewReportWithoutCreatingData);
				
				if (frm.ShowDialog(this) == DialogResult.OK && scheduleActiveReportsLogic.DialogResult == DialogResult.OK ||
                    scheduleActiveReportsLogic.PrintClicked == true)
				{
					ArrayList oWorkOrderGroupIDs = null;
					string sFilter = GetWorkOrderGroupsFromShipment(m_oShipmentListToPrint, ref oWorkOrderGroupIDs);
					m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sFilter, "PackingSlipPrinted=1");
					RefreshShipmentSummary();
				}
				frm.Close();
                frm.Dispose();
                frm = null;
				scheduleActiveReportsLogic.DeleteDataSourceFiles();
				scheduleActiveReportsLogic = null;
                Cursor = Cursors.Default;
			}
			else
			{
                ZALDETIABox.Show("Could not find a Packing Slip report; check Setup->Reports to make sure that "
                    + "you have one defined.", "Error", MessageBoxButtons.OK);
			}
		}
    
        /// <summary>
        /// Called by the report logic for each report that needs data. Writes a new XML file, named
        /// by a fresh GUID, beside this assembly, picking the generator by report type and passing
        /// the report's view ID, then returns its path. An error is shown in the error dialog and
        /// the path is still returned. A type not listed writes no file.
        /// </summary>
        private string GetPathFile(int Type, IActiveReport oIActiveReport)
        {
            string path = System.Reflection.Assembly.GetAssembly(typeof(AdvancedShippingControl)).Location;

            // A new GUID per call keeps reports printed together from overwriting each other's
            // data.
            string filePath = System.IO.Path.GetDirectoryName(path) + "\\" + Guid.NewGuid().ToString() + ".xml";

            try
            {
                switch (Type)
                {
                    case (int)SchedulerActiveReportTypes.ShippingManifest:
                        GenerateShippingManifestXmlAll(filePath, m_oShipmentListToPrint, oIActiveReport.ViewID.ToString(), Type);
                        break;
                    case (int)SchedulerActiveReportTypes.ExceptionReport:
                        GenerateExceptionReportXml(filePath, m_oShipmentListToPrint, oIActiveReport.ViewID.ToString(), Type);
                        break;
                    case (int)SchedulerActiveReportTypes.PackingSlip:
                        m_oPaperWork.GeneratePackingSlip(m_oShipmentListToPrint, filePath, oIActiveReport.ViewID.ToString(), Paperwork.PaperWorkLocation.Top, Type);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorHandler error = new ErrorHandler(ex);
                error.ShowDialog();
                error.Dispose();
            }

            return filePath;
        }

        /// <summary>
        /// Returns the Tag of the first selected row, which can be older than the database, or null
        /// when nothing is selected.
        /// </summary>
        public Shipment GetSelectedShipment()
        {
            Shipment oShipment = null;

            if (dgvShipments.SelectedRows.Count <= 0)
            {
                return oShipment;
            }

            oShipment = (Shipment)dgvShipments.SelectedRows[0].Tag;

            return oShipment;
        }
        
        /// <summary>
        /// Flattens the work orders of every group of the given shipment. It returns an empty list
        /// when the grid has no selection, whatever shipment is passed.
        /// </summary>
        private WorkOrderList GetSelectedWorkOrders(Shipment shipment)
        {
            WorkOrderList workOrders = new WorkOrderList();
            
            if (dgvShipments.SelectedRows.Count <= 0)
            {
                return workOrders;
            }
            for (int i = 0; i < shipment.WorkOrderGroups.Count; i++)
            {
                WorkOrderGroup workOrderGroup = shipment.WorkOrderGroups[i];
                workOrders.AddRange(workOrderGroup.WorkOrders);
            }
          
            return workOrders;
        }
        
        /// <summary>
        /// Overload that uses report type 0.
        /// </summary>
        private void GenerateShippingManifestXmlAll(string Path, ShipmentList oShipmentList, string ViewID)
        {
            GenerateShippingManifestXmlAll(Path, oShipmentList, ViewID, 0);
        }

        /// <summary>
        /// Writes a ShippingManifests document with one ShippingManifest per shipment, holding a
        /// Header from GenerateShipmentInfo and a WorkOrders list. An empty-GUID ViewID uses the
        /// default packing slip view; any other ID appends that report view's fields after the
        /// default ones. Work orders come from one query over all groups of all listed shipments
        /// and are then split by shipment.
        /// </summary>
        private void GenerateShippingManifestXmlAll(string Path, ShipmentList oShipmentList, string ViewID, int Type)
        {
            int iNumberOfDefaultFields = 0;
            IView oViewPackingSlip = null;

            if (ViewID != Guid.Empty.ToString())
            {
                oViewPackingSlip = ShippingView.GenerateDefaultViewPackingSlip(m_oConfig.DealerSystem);
                // Marks where the report view's own fields begin; GenerateWorkOrder uses it to
                // pick out the extra values.
                iNumberOfDefaultFields = oViewPackingSlip.Fields.Count;

                oViewReport = m_oDataAccess.GetView(ViewID);
                oViewPackingSlip.Fields.AddRange(oViewReport.Fields);
            }
            else
            {
                oViewPackingSlip = ShippingView.GenerateDefaultViewPackingSlip(m_oConfig.DealerSystem);
            }

            // The view starts with no items, so only the items filled by the call below are read.
            oViewPackingSlip.ViewItems.Clear();
            ArrayList oWorkOrderGroupIDs = new ArrayList();
            GetWorkOrderGroupsFromShipment(oShipmentList, ref oWorkOrderGroupIDs);
            // The loops below read the ViewItems this call leaves in the view, each tagged with a
            // WorkOrderViewTag holding its work order.
            m_oDataAccess.GetOrdersForWorkOrderGroup(oViewPackingSlip, oWorkOrderGroupIDs, string.Empty, Type);

            // A null encoding makes XmlTextWriter write UTF-8.
            XmlTextWriter myXmlTextWriter = new XmlTextWriter(Path, null);
 		    myXmlTextWriter.Formatting = Formatting.Indented;
            myXmlTextWriter.WriteStartElement("ShippingManifests");

            for (int j = 0; j < oShipmentList.Count; j++)
            {
                Shipment oShipment = oShipmentList[j];

                WorkOrderList oWorkOrders = new WorkOrderList();

                if (ViewID == Guid.Empty.ToString())
                {

                    // Keeps only the work orders whose group belongs to this shipment.
                    for (int i = 0; i < oViewPackingSlip.ViewItems.Count; i++)
                    {
                        ViewItem oViewItem = (ViewItem)oViewPackingSlip.ViewItems[i];
                        WorkOrderViewTag oWorkOrderViewTag = (WorkOrderViewTag)oViewItem.Tag;
                        WorkOrder workOrder = oWorkOrderViewTag.WorkOrder;
                        for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                        {
                            WorkOrderGroup workOrderGroup = oShipment.WorkOrderGroups[k];
                            if (workOrder.WorkOrderGroupID == workOrderGroup.ID)
                            {
                                oWorkOrders.Add(workOrder);
                                break;
                            }
                        }
                    }

                    // Sorted by drop number, then quote, line and work order number.
                    oWorkOrders.ClearSortOrder();
					oWorkOrders.AddSortColumn(WorkOrder.SortByDropNumber);
					oWorkOrders.AddSortColumn(WorkOrder.SortByQuoteNumber);
					oWorkOrders.AddSortColumn(WorkOrder.SortByLineNumber);
                    oWorkOrders.AddSortColumn(WorkOrder.SortByWorkOrderNumber);
					oWorkOrders = oWorkOrders.SortMe();
                }

                myXmlTextWriter.WriteStartElement("ShippingManifest");

                myXmlTextWriter.WriteStartElement("Header");
                GenerateShipmentInfo(myXmlTextWriter, oShipment);
                myXmlTextWriter.WriteEndElement();

                // Line item IDs already written; the list is reset whenever a new group run
                // starts.
                ArrayList oLineItemIDs = new ArrayList();
                myXmlTextWriter.WriteStartElement("WorkOrders");

                WorkOrderGroup tempGroup = new WorkOrderGroup();
                WorkOrderGroupList tmpGroups = new WorkOrderGroupList();

                if (ViewID == Guid.Empty.ToString())
                {
                    for (int i = 0; i < oWorkOrders.Count; i++)
                    {
                        WorkOrder oWorkOrder = oWorkOrders[i];
                        bool isFound = false;
                        // A change of group ID starts a new run. The line item list is cleared,
                        // and the group is looked up in the shipment, taking this work order's
                        // comment; if no group matches, tempGroup ends up as a new, empty group.
                        if (tempGroup.ID != oWorkOrder.WorkOrderGroupID)
                        {
                            oLineItemIDs.Clear();
                            // find the group for this work order
                            for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                            {
                                tempGroup = oShipment.WorkOrderGroups[k];
                                if (oWorkOrder.WorkOrderGroupID == tempGroup.ID)
                                {
                                    tempGroup.Comment = oWorkOrder.Comment;
                                    break;
                                }
                                tempGroup = new WorkOrderGroup();
                                tempGroup.Comment = oWorkOrder.Comment;
                            }
                        }
                        else if (oWorkOrder.Comment.Length > 0)
                        {
                            // Later work orders of the same run append their comments, so
                            // "Fragile" followed by "Top load" gives both on two lines. A work
                            // order with an empty comment adds nothing.
                            if (tempGroup.Comment.Length > 0)
                            {
                                tempGroup.Comment += Environment.NewLine;
                            }
                            tempGroup.Comment += oWorkOrder.Comment;
                        }

                        // check duplicate line items in the same group
                        for (int k = 0; k < oLineItemIDs.Count; k++)
                        {
                            if (oWorkOrder.LineItemID.ToString() == Convert.ToString(oLineItemIDs[k]))
                            {
                                isFound = true;
                                break;
                            }
                        }
                        // Only the first work order of each line item in a run is kept; it is
                        // added to the group, and the group is queued for output.
                        if (!isFound)
                        {
                            oLineItemIDs.Add(oWorkOrder.LineItemID);
                            tempGroup.WorkOrders.Add(oWorkOrder);
                            tmpGroups.Add(tempGroup);
                        }
                    }

                    for (int i = 0; i < tmpGroups.Count; i++)
                    {
                        WorkOrderGroup group = tmpGroups[i];
                        // Each queued group writes one WorkOrder element from its first work order
                        // and its merged comment.
                        WorkOrder workOrder = group.WorkOrders[0];
                        myXmlTextWriter.WriteStartElement("WorkOrder");
                        GenerateWorkOrder(myXmlTextWriter, workOrder, group, oShipment);
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                else
                {
                    // Custom view path: one WorkOrder element per view item, again skipping
                    // repeated line items within a run of one group, with the view's extra fields
                    // added.
                    for (int i = 0; i < oViewPackingSlip.ViewItems.Count; i++)
                    {
                        ViewItem oViewItem = (ViewItem)oViewPackingSlip.ViewItems[i];
                        WorkOrderViewTag oWorkOrderViewTag = (WorkOrderViewTag)oViewItem.Tag;
                        WorkOrder oWorkOrder = oWorkOrderViewTag.WorkOrder;
                        bool isFound = false;
                        // Unlike the default path, no comments are merged here.
                        if (tempGroup.ID != oWorkOrder.WorkOrderGroupID)
                        {
                            oLineItemIDs.Clear();
                            for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                            {
                                tempGroup = oShipment.WorkOrderGroups[k];
                                if (oWorkOrder.WorkOrderGroupID == tempGroup.ID)
                                {
                                    break;
                                }
                                tempGroup = new WorkOrderGroup();
                            }
                        }

                        for (int k = 0; k < oLineItemIDs.Count; k++)
                        {
                            if (oWorkOrder.LineItemID.ToString() == Convert.ToString(oLineItemIDs[k]))
                            {
                                isFound = true;
                                break;
                            }
                        }
                        if (!isFound)
                        {
                            oLineItemIDs.Add(oWorkOrder.LineItemID);
                            myXmlTextWriter.WriteStartElement("WorkOrder");
                            // tempGroup supplies the container code, quantities and comment of the
                            // element.
                            GenerateWorkOrder(myXmlTextWriter, tempGroup, oViewItem, oViewPackingSlip, iNumberOfDefaultFields, oShipment);
                            myXmlTextWriter.WriteEndElement();
                        }
                    }
                }
                oLineItemIDs = null;
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
            }
            // Closes the root element; Close then flushes and releases the file so that the report
            // logic can open it.
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            myXmlTextWriter = null;
        }

        /// <summary>
        /// Collects the ID of every work order group in the list into oWorkOrderGroupIDs, which is
        /// replaced, and returns an SQL filter on those IDs. Each ID is appended as 'id', then the
        /// trailing comma is cut and a closing bracket added, so groups a and b give
        /// "WorkOrderGroupID in('a','b')".
        /// </summary>
        private string GetWorkOrderGroupsFromShipment(ShipmentList oShipmentList, ref ArrayList oWorkOrderGroupIDs)
        {
            string sFilter = "WorkOrderGroupID in(";
            oWorkOrderGroupIDs = new ArrayList();
            for (int j = 0; j < oShipmentList.Count; j++)
            {
                Shipment oShipment = (Shipment)oShipmentList[j];
                for (int i = 0; i < oShipment.WorkOrderGroups.Count; i++)
                {
                    WorkOrderGroup oWorkOrderGroup = oShipment.WorkOrderGroups[i];
                    oWorkOrderGroupIDs.Add(oWorkOrderGroup.ID);
                    sFilter += "'" + oWorkOrderGroup.ID.ToString() + "',";
                }
            }
            sFilter = sFilter.Substring(0, sFilter.Length - 1) + ")";
            return sFilter;
        }

        private void GenerateExceptionReportXml(string Path, ShipmentList oShipmentList, string ViewID)
        {
            GenerateExceptionReportXml(Path, oShipmentList, ViewID, 0);
        }

        /// <summary>
        /// Builds the same structure as the manifest under an ExceptionReports root, but writes
        /// only groups whose loaded quantity differs from their quantity. On the default view path
        /// it also counts finished work orders per group into QuantityManufactured for the output.
        /// Every listed group's count is reset to 0 at the end.
        /// </summary>
        private void GenerateExceptionReportXml(string Path, ShipmentList oShipmentList, string ViewID, int Type)
        {
            int iNumberOfDefaultFields = 0;
            IView oViewPackingSlip = null;

            // An empty-GUID ViewID uses the default view; any other ID appends that report view's
            // fields, as in the manifest.
            if (ViewID != Guid.Empty.ToString())
            {
                oViewPackingSlip = ShippingView.GenerateDefaultViewPackingSlip(m_oConfig.DealerSystem);
                iNumberOfDefaultFields = oViewPackingSlip.Fields.Count;

                oViewReport = m_oDataAccess.GetView(ViewID);
                oViewPackingSlip.Fields.AddRange(oViewReport.Fields);
            }
            else
            {
                oViewPackingSlip = ShippingView.GenerateDefaultViewPackingSlip(m_oConfig.DealerSystem);
            }

            oViewPackingSlip.ViewItems.Clear();
            ArrayList oWorkOrderGroupIDs = new ArrayList();
            for (int j = 0; j < oShipmentList.Count; j++)
            {
                Shipment oShipment = (Shipment)oShipmentList[j];
                for (int i = 0; i < oShipment.WorkOrderGroups.Count; i++)
                {
                    WorkOrderGroup oWorkOrderGroup = oShipment.WorkOrderGroups[i];
                    oWorkOrderGroupIDs.Add(oWorkOrderGroup.ID);
                }
            }
            m_oDataAccess.GetOrdersForWorkOrderGroup(oViewPackingSlip, oWorkOrderGroupIDs, string.Empty, Type);
            XmlTextWriter myXmlTextWriter = new XmlTextWriter(Path, null);
 			myXmlTextWriter.Formatting = Formatting.Indented;
            myXmlTextWriter.WriteStartElement("ExceptionReports");
            for (int j = 0; j < oShipmentList.Count; j++)
            {
                Shipment oShipment = (Shipment)oShipmentList[j];
                WorkOrderList oWorkOrders = new WorkOrderList();

                if (ViewID == Guid.Empty.ToString())
                {
                    for (int i = 0; i < oViewPackingSlip.ViewItems.Count; i++)
                    {
                        ViewItem oViewItem = (ViewItem)oViewPackingSlip.ViewItems[i];
                        WorkOrderViewTag oWorkOrderViewTag = (WorkOrderViewTag)oViewItem.Tag;
                        WorkOrder workOrder = oWorkOrderViewTag.WorkOrder;
                        for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                        {
                            WorkOrderGroup workOrderGroup = oShipment.WorkOrderGroups[k];
                            if (workOrder.WorkOrderGroupID == workOrderGroup.ID)
                            {
                                oWorkOrders.Add(workOrder);
                                // For example, a group with three Finished work orders gets
                                // QuantityManufactured 3; the custom view path counts nothing.
                                if (workOrder.CurrentScheduledStatus == ScheduledStatus.Finished)
                                {
                                    workOrderGroup.QuantityManufactured++;
                                }
                                break;
                            }
                        }
                    }
                    // Sorted by shipping integration ID, then quote and work order number.
                    oWorkOrders.ClearSortOrder();
                    oWorkOrders.AddSortColumn(WorkOrder.SortByShippingIntegrationID);
                    oWorkOrders.AddSortColumn(WorkOrder.SortByQuoteNumber);
                    oWorkOrders.AddSortColumn(WorkOrder.SortByWorkOrderNumber);
					oWorkOrders = oWorkOrders.SortMe();
                }

                myXmlTextWriter.WriteStartElement("ExceptionReport");

                myXmlTextWriter.WriteStartElement("Header");
                GenerateShipmentInfo(myXmlTextWriter, oShipment);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("WorkOrders");
                ArrayList oLineItemIDs = new ArrayList();
                WorkOrderGroup tempGroup = new WorkOrderGroup();
                WorkOrderGroupList tmpGroups = new WorkOrderGroupList();

                if (ViewID == Guid.Empty.ToString())
                {
                    for (int i = 0; i < oWorkOrders.Count; i++)
                    {
                        WorkOrder oWorkOrder = oWorkOrders[i];
                        bool isFound = false;
                        if (tempGroup.ID != oWorkOrder.WorkOrderGroupID)
                        {
                            oLineItemIDs.Clear();
                            // find the group for this work order
                            for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                            {
                                tempGroup = oShipment.WorkOrderGroups[k];
                                if (oWorkOrder.WorkOrderGroupID == tempGroup.ID)
                                {
                                    tempGroup.Comment = oWorkOrder.Comment;
                                    break;
                                }
                                tempGroup = new WorkOrderGroup();
                                tempGroup.Comment = oWorkOrder.Comment;
                            }
                        }
                        else if (oWorkOrder.Comment.Length > 0)
                        {
                            if (tempGroup.Comment.Length > 0)
                            {
                                tempGroup.Comment += Environment.NewLine;
                            }
                            tempGroup.Comment += oWorkOrder.Comment;
                        }

                        // check duplicate line items in the same group
                        for (int k = 0; k < oLineItemIDs.Count; k++)
                        {
                            if (oWorkOrder.LineItemID.ToString() == Convert.ToString(oLineItemIDs[k]))
                            {
                                isFound = true;
                                break;
                            }
                        }
                        if (!isFound)
                        {
                            oLineItemIDs.Add(oWorkOrder.LineItemID);
                            tempGroup.WorkOrders.Add(oWorkOrder);
                            tmpGroups.Add(tempGroup);
                        }
                    }

                    for (int i = 0; i < tmpGroups.Count; i++)
                    {
                        WorkOrderGroup group = tmpGroups[i];
                        WorkOrder workOrder = group.WorkOrders[0];
                        // Fully loaded groups are not exceptions and are left out, for example 5
                        // of 5 loaded.
                        if (group.QuantityLoaded != group.Quantity)
                        {
                            myXmlTextWriter.WriteStartElement("WorkOrder");
                            GenerateWorkOrder(myXmlTextWriter, workOrder, group, oShipment);
                            myXmlTextWriter.WriteEndElement();
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < oViewPackingSlip.ViewItems.Count; i++)
                    {
                        ViewItem oViewItem = (ViewItem)oViewPackingSlip.ViewItems[i];
                        WorkOrderViewTag oWorkOrderViewTag = (WorkOrderViewTag)oViewItem.Tag;
                        WorkOrder oWorkOrder = oWorkOrderViewTag.WorkOrder;
                        bool isFound = false;
                        if (tempGroup.ID != oWorkOrder.WorkOrderGroupID)
                        {
                            oLineItemIDs.Clear();
                            for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                            {
                                tempGroup = oShipment.WorkOrderGroups[k];
                                if (oWorkOrder.WorkOrderGroupID == tempGroup.ID)
                                {
                                    break;
                                }
                                tempGroup = new WorkOrderGroup();
                            }
                        }

                        for (int k = 0; k < oLineItemIDs.Count; k++)
                        {
                            if (oWorkOrder.LineItemID.ToString() == Convert.ToString(oLineItemIDs[k]))
                            {
                                isFound = true;
                                break;
                            }
                        }
                        if (!isFound)
                        {
                            oLineItemIDs.Add(oWorkOrder.LineItemID);
                            // Same exception test for the custom view path, using the group of
                            // this work order.
                            if (tempGroup.QuantityLoaded != tempGroup.Quantity)
                            {
                                myXmlTextWriter.WriteStartElement("WorkOrder");
                                GenerateWorkOrder(myXmlTextWriter, tempGroup, oViewItem, oViewPackingSlip, iNumberOfDefaultFields, oShipment);
                                myXmlTextWriter.WriteEndElement();
                            }
                        }
                    }
                }
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            myXmlTextWriter = null;
            // Resets the counters so that a later report on these group objects starts from 0.
            for (int j = 0; j < oShipmentList.Count; j++)
            {
                Shipment oShipment = (Shipment)oShipmentList[j];
                // reset the manufactured quantity
                for (int i = 0; i < oShipment.WorkOrderGroups.Count; i++)
                {
                    WorkOrderGroup oWorkOrderGroup = oShipment.WorkOrderGroups[i];
                    oWorkOrderGroup.QuantityManufactured = 0;
                }
            }
        }

		/// <summary>
		/// Writes one ExceptionReport element for a shipment from its groups' own work order lists.
		/// Groups without loaded work orders, or with matching quantities, are skipped, and each
		/// written group uses its first work order.
		/// </summary>
		private void GenerateExceptionReportXml(ref XmlTextWriter myXmlTextWriter, Shipment shipment)
		{
			myXmlTextWriter.WriteStartElement("ExceptionReport");
			myXmlTextWriter.WriteStartElement("Header");
			GenerateShipmentInfo(myXmlTextWriter, shipment);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("WorkOrders");
            for (int i = 0; i < shipment.WorkOrderGroups.Count; i++)
            {
                WorkOrderGroup workOrderGroup = shipment.WorkOrderGroups[i];
                if (workOrderGroup.WorkOrders.Count > 0 && workOrderGroup.QuantityLoaded != workOrderGroup.Quantity)
                {
                    WorkOrder workOrder = workOrderGroup.WorkOrders[0];
                    myXmlTextWriter.WriteStartElement("WorkOrder");
                    GenerateWorkOrder(myXmlTextWriter, workOrder, workOrderGroup, shipment);
                    myXmlTextWriter.WriteEndElement();
                }
            }
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteEndElement();
		}
		/// <summary>
		/// Single-shipment variant that writes a complete ExceptionReports file at Path.
		/// </summary>
		private void GenerateExceptionReportXml(string Path, Shipment shipment)
		{
			XmlTextWriter myXmlTextWriter = new XmlTextWriter(Path, null);
 			myXmlTextWriter.Formatting = Formatting.Indented;
			myXmlTextWriter.WriteStartElement("ExceptionReports");
			GenerateExceptionReportXml(ref myXmlTextWriter, shipment);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			myXmlTextWriter = null;
		}


        /// <summary>
        /// Writes the shipment header fields. Unset dates give an empty element, and set dates use
        /// the short date format of the current culture.
        /// </summary>
        private void GenerateShipmentInfo(XmlTextWriter myXmlTextWriter, Shipment shipment)
		{
			myXmlTextWriter.WriteStartElement("Number");
			myXmlTextWriter.WriteString(shipment.ShipmentNumber.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Name");
			myXmlTextWriter.WriteString(shipment.Name);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ShipZone");
			myXmlTextWriter.WriteString(shipment.ShippingZone);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ShipMethod");
			myXmlTextWriter.WriteString(shipment.ShippingMethod);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("TrackingNumber");
			myXmlTextWriter.WriteString(shipment.TrackingNumber);
			myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipDate");
            if (shipment.ShipDate != DateTime.MinValue)
            {
				myXmlTextWriter.WriteString(shipment.ShipDate.ToShortDateString());
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LoadDate");
            if (shipment.LoadDate != DateTime.MinValue)
            {
				myXmlTextWriter.WriteString(shipment.LoadDate.ToShortDateString());
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Notes");
            myXmlTextWriter.WriteString(shipment.Notes);
			myXmlTextWriter.WriteEndElement();
		}
        
        /// <summary>
        /// Writes the standard work order fields, then one element per extra field from the report
        /// view. iStartFrom is the number of default fields. The values taken are the last (field
        /// count − iStartFrom) of the item, matched to fields shifted by the number of Blank
        /// default fields. For example, with 10 default fields of which 2 are Blank, 3 extra fields
        /// and 11 item values, i runs from 8 to 10 and reads fields 10 to 12.
        /// </summary>
        private void GenerateWorkOrder(XmlTextWriter myXmlTextWriter, WorkOrderGroup group, ViewItem oViewItem, IView oView, int iStartFrom, Shipment shipment)
		{
            WorkOrderViewTag oWorkOrderViewTag = (WorkOrderViewTag)oViewItem.Tag;
            WorkOrder oWorkOrder = oWorkOrderViewTag.WorkOrder;
            GenerateWorkOrder(myXmlTextWriter, oWorkOrder, group, shipment);

            int iNumberOfBlankFields = 0;
			for (int i = 0; i < iStartFrom; i++)
			{
				ViewField oField = (ViewField)oView.Fields[i];
				if (oField.FieldType == ViewFieldType.Blank)
				{
					iNumberOfBlankFields++;
				}
			}

            int ExtraDataCount = oView.Fields.Count - iStartFrom;

            for (int i = oViewItem.Fields.Count - ExtraDataCount; i < oViewItem.Fields.Count; i++)
            { 
                IViewValue oValue = oViewItem.Fields[i];
                ViewField oField = (ViewField)oView.Fields[i + iNumberOfBlankFields];

                // Field names are trimmed and passed through Paperwork.EscapeXMLStartElement
                // before use as element names; values are written as text.
                myXmlTextWriter.WriteStartElement(Paperwork.EscapeXMLStartElement(oField.Name.Trim()));
                myXmlTextWriter.WriteString(Convert.ToString(oValue.Value));
                myXmlTextWriter.WriteEndElement();
            }
		}

        /// <summary>
        /// Writes the body of one WorkOrder element: order, customer and address data, quote header
        /// values, quantities, prices, dealer fields when configured, and assemblies when split
        /// assemblies are allowed.
        /// </summary>
        private void GenerateWorkOrder(XmlTextWriter myXmlTextWriter, WorkOrder order, WorkOrderGroup group, Shipment shipment)
		{
			myXmlTextWriter.WriteStartElement("SalesOrderNumber");
			myXmlTextWriter.WriteString(order.SalesOrderNumber);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("Warehouse");
			myXmlTextWriter.WriteString(order.Warehouse);
			myXmlTextWriter.WriteEndElement();

            string sWorkOrderNumber = order.WorkOrderNumber;
            // Keeps the work order number up to the first space, so "WO1234 A" becomes "WO1234".
            if (sWorkOrderNumber.IndexOf(" ") >= 0)
            {
                sWorkOrderNumber = sWorkOrderNumber.Substring(0, sWorkOrderNumber.IndexOf(" "));
            }
            
			myXmlTextWriter.WriteStartElement("LineItemNumber");
			myXmlTextWriter.WriteString(order.LineNumber);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("WorkOrderNumber");
			myXmlTextWriter.WriteString(sWorkOrderNumber);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("ContainerCode");
			myXmlTextWriter.WriteString(group.ContainerCode);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("Customer");
			myXmlTextWriter.WriteString(order.ClientBillName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("JobName");
			myXmlTextWriter.WriteString(order.JobName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("RequestedDate");
			if (order.RequestDate != DateTime.MinValue)
			{
				myXmlTextWriter.WriteString(order.RequestDate.ToShortDateString());
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CompletedDate");
			if (order.CompletedDate != DateTime.MinValue)
			{
				myXmlTextWriter.WriteString(order.CompletedDate.ToShortDateString());
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("OrderDate");
			if (order.OrderDate != DateTime.MinValue)
			{
				myXmlTextWriter.WriteString(order.OrderDate.ToShortDateString());
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("TrackingNumber");
			if (order.TrackingNumber != "")
			{
				myXmlTextWriter.WriteString(order.TrackingNumber);
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Comment");
            // An empty group comment gives an empty element.
            if (group.Comment != "")
            {
				myXmlTextWriter.WriteString(group.Comment);
            }
			myXmlTextWriter.WriteEndElement();
			//billinfo
			myXmlTextWriter.WriteStartElement("BillTo");

			myXmlTextWriter.WriteStartElement("Name");
			myXmlTextWriter.WriteString(order.BillName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address1");
			myXmlTextWriter.WriteString(order.BillAddress1);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address2");
			myXmlTextWriter.WriteString(order.BillAddress2);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address3");
			myXmlTextWriter.WriteString(order.BillAddress3);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("City");
			myXmlTextWriter.WriteString(order.BillCity);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("State");
			myXmlTextWriter.WriteString(order.BillState);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Zip");
			myXmlTextWriter.WriteString(order.BillZip);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Phone");
			myXmlTextWriter.WriteString(order.BillPhone);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Fax");
			myXmlTextWriter.WriteString(order.BillFax);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteEndElement();
            //soldinfo
            myXmlTextWriter.WriteStartElement("SoldTo");

            myXmlTextWriter.WriteStartElement("Name");
			myXmlTextWriter.WriteString(order.ShippingName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address1");
			myXmlTextWriter.WriteString(order.ShippingAddress1);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address2");
			myXmlTextWriter.WriteString(order.ShippingAddress2);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address3");
			myXmlTextWriter.WriteString(order.ShippingAddress3);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("City");
			myXmlTextWriter.WriteString(order.ShippingCity);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("State");
			myXmlTextWriter.WriteString(order.ShippingState);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Zip");
			myXmlTextWriter.WriteString(order.ShippingZip);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Phone");
			myXmlTextWriter.WriteString(order.ShippingPhone);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Fax");
			myXmlTextWriter.WriteString(order.ShippingFax);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteEndElement();

            //shipinfo
            myXmlTextWriter.WriteStartElement("ShipTo");
            // For internal shipments, the ship-to fields are replaced by the receiving branch's
            // address, written into the order object itself, and Address3 is cleared. Without a
            // receiving branch ID or a branch row, the order's own address stays.
            if (shipment.IsInternal)
            {
                DataTable receivingBranch = null;
                if (shipment.ReceivingBranchID != 0)
                {
                    receivingBranch = m_oDataAccess.GetBranch(shipment.ReceivingBranchID);
                }

                if (receivingBranch != null && receivingBranch.Rows.Count > 0)
                {
                    order.ShipName = receivingBranch.Rows[0]["Name"].ToString();
                    order.ShipAddress1 = receivingBranch.Rows[0]["Address1"].ToString();
                    order.ShipAddress2 = receivingBranch.Rows[0]["Address2"].ToString();
                    order.ShipAddress3 = string.Empty;
                    order.ShipCity = receivingBranch.Rows[0]["City"].ToString();
                    order.ShipState = receivingBranch.Rows[0]["State"].ToString();
                    order.ShipZip = receivingBranch.Rows[0]["Zip"].ToString();
                    order.ShipFax = receivingBranch.Rows[0]["Fax"].ToString();
                    order.ShipPhone = receivingBranch.Rows[0]["Phone"].ToString();
                }
            }

			myXmlTextWriter.WriteStartElement("Name");
			myXmlTextWriter.WriteString(order.ShipName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address1");
			myXmlTextWriter.WriteString(order.ShipAddress1);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address2");
			myXmlTextWriter.WriteString(order.ShipAddress2);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Address3");
			myXmlTextWriter.WriteString(order.ShipAddress3);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("City");
			myXmlTextWriter.WriteString(order.ShipCity);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("State");
			myXmlTextWriter.WriteString(order.ShipState);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Zip");
			myXmlTextWriter.WriteString(order.ShipZip);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Phone");
			myXmlTextWriter.WriteString(order.ShipPhone);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Fax");
			myXmlTextWriter.WriteString(order.ShipFax);
			myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShippingComment");
            // Several fields are read from the order's quote header XML by field name through the
            // data access object.
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "shipcomment"));
            myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteEndElement();
            //other info
            myXmlTextWriter.WriteStartElement("ShippingMethod");
            myXmlTextWriter.WriteString(order.WOShippingMethod);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SalesTerms"); 
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "salesterms"));
            myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("Supplied");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "supplied"));
            myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("Screen");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "screen"));
            myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("Freight");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "freight"));
            myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("PONumber");
            myXmlTextWriter.WriteString(order.PONumber);
            myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("QuantityOrdered");
			myXmlTextWriter.WriteString(order.Quantity.ToString());
			myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("DropNumber");
            myXmlTextWriter.WriteString(order.DropNumber.ToString());
            myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("ShipQuantity");
			myXmlTextWriter.WriteString(group.Quantity.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LoadQuantity");
			myXmlTextWriter.WriteString(group.QuantityLoaded.ToString());
			myXmlTextWriter.WriteEndElement();

			// One database query per written work order gives the back-ordered count of this line
			// item on this shipment.
			double BackOrderQuantity = m_oDataAccess.GetNumberOfBackOrdersForLineItemOnShipment(shipment.ID, order.LineItemID);

			myXmlTextWriter.WriteStartElement("QuantityBackOrdered");
			myXmlTextWriter.WriteString(BackOrderQuantity.ToString());
			myXmlTextWriter.WriteEndElement();
			
			myXmlTextWriter.WriteStartElement("Description");
			myXmlTextWriter.WriteString(order.Description);
			myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Image");
            myXmlTextWriter.WriteString(order.LineItemImage.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LIMImage");
            myXmlTextWriter.WriteString(order.LineItemMasterImage.ToString());
            myXmlTextWriter.WriteEndElement();
            // Written raw after ReformatExtraData, so it is not escaped and must already be
            // well-formed XML for the file to load.
            myXmlTextWriter.WriteRaw(m_oDataAccess.ReformatExtraData(order.ExtraDataXML.ToString()));

            myXmlTextWriter.WriteStartElement("QuantityManufactured");
            myXmlTextWriter.WriteString(group.QuantityManufactured.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomerPrice");
            // "N" gives group separators and two decimals in the current culture, for example
            // 1234.5 as 1,234.50.
            myXmlTextWriter.WriteString(order.CustomerPrice.ToString("N"));
            myXmlTextWriter.WriteEndElement(); 

            myXmlTextWriter.WriteStartElement("CustomerExtendedPrice");
            myXmlTextWriter.WriteString(order.CustomerExtendedPrice.ToString("N"));
            myXmlTextWriter.WriteEndElement(); 
            myXmlTextWriter.WriteStartElement("SalesPerson");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "salesperson"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RoomComment");
            myXmlTextWriter.WriteString(order.Room);
            myXmlTextWriter.WriteEndElement();
           
            // Purchase order fields appear only in dealer systems.
            if (m_oConfig.DealerSystem)
            {
                myXmlTextWriter.WriteStartElement("PONumbers");
                myXmlTextWriter.WriteString(order.PONumbers);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("POVendor");
                myXmlTextWriter.WriteString(order.POVendor);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("POExpectedDate");
                myXmlTextWriter.WriteString(order.POExpectedDate);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("LastReceivedDate");
                myXmlTextWriter.WriteString(order.LastReceivedDate);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("ActualReceivedDate");
                myXmlTextWriter.WriteString(order.ActualReceivedDate);
                myXmlTextWriter.WriteEndElement();
            }

            // This setting is read from the data access object's configuration, not from
            // m_oConfig.
            if(m_oDataAccess.SchedulerConfiguration.AllowSplitAssemblies)
            {
                List<AssemblySequence> oAssemblies = m_oDataAccess.GetAssemblySequencesByWorkOrderGroupID(order.WorkOrderGroupID);
                if(oAssemblies.Count>0)
                {
                    myXmlTextWriter.WriteStartElement("Assemblies");
                    foreach (AssemblySequence oAssembly in oAssemblies)
                    {
                        myXmlTextWriter.WriteStartElement("Assembly");
                        myXmlTextWriter.WriteStartElement("Name");
                        myXmlTextWriter.WriteString(oAssembly.AssemblyName);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("SequenceNumber");
                        myXmlTextWriter.WriteString(oAssembly.SequenceNumber.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("WorkOrderNumber");
                        myXmlTextWriter.WriteString(oAssembly.WorkOrderNumber);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("Description");
                        myXmlTextWriter.WriteString(oAssembly.AssemblyDescription);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("IsLoaded");
                        myXmlTextWriter.WriteString(oAssembly.IsLoaded.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteEndElement();
                    }
                    myXmlTextWriter.WriteEndElement();
                }
            }
		}

        /// <summary>
        /// Fills the search values from the advanced search controls. An unchecked filter gives ""
        /// or DateTime.MinValue, and the number and name pass through SQLHelper first. The branch
        /// ID is always overwritten with m_sSelectedShippingBranchID.
        /// </summary>
        private void GetShipmentFilter(ref string shipmentnumber, ref string shipmentname, ref DateTime shipmentloaddate, ref string shippingBranchID)
        {
            if (cbxShipmentNumber.Checked)
            {
                shipmentnumber = SQLHelper.MakeSQLStatementSafeNoQuotes(txtShipmentNumber.Text);
            }
            else
            {
                shipmentnumber = "";
            }
            if (cbxShipmentName.Checked)
            {
                shipmentname = SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtShipmentName.Text);
            }
            else
            {
                shipmentname = "";
            }
            if (cbxShipmentLoadDate.Checked)
            {
                shipmentloaddate = txtShipmentLoadDate.Value;
            }
            else
            {
                shipmentloaddate = DateTime.MinValue;
            }
            shippingBranchID = m_sSelectedShippingBranchID;
        }

        /// <summary>
        /// Reloads m_alShipments from the database for the current view and filters, then rebuilds
        /// the grid. The grid's current sort is saved first, because the rebuild reapplies
        /// m_iSortedColumn and m_eSortDirection. The branch default is "0" under the FENMERO schema and
        /// the empty GUID otherwise. GetShipmentFilter overwrites it with the selected branch.
        /// </summary>
        public void RefreshShipmentsView()
        {
            ShipmentStatus[] statuses;
            string shipmentNumber = "";
            string shipmentName = "";
            DateTime shipmentLoadDate = DateTime.MinValue;
            string shippingBranchID = Guid.Empty.ToString();
            if (m_oConfig.UseFENMEROSchema)
            {
                shippingBranchID = "0";
            }

            // Copies the grid's current sort so that the rebuild keeps the order the user clicked;
            // with no sorted column, the saved sort is kept.
            if (dgvShipments.SortedColumn != null && dgvShipments.SortedColumn.Index > -1)
            {
                m_iSortedColumn = dgvShipments.SortedColumn.Index;
                if (dgvShipments.SortOrder == System.Windows.Forms.SortOrder.Ascending)
                {
                    m_eSortDirection = ListSortDirection.Ascending;
                }
                else
                {
                    m_eSortDirection = ListSortDirection.Descending;
                }
            }

            // Reads the search controls; the branch default set above is replaced by the selected
            // branch ID.
            GetShipmentFilter(ref shipmentNumber, ref shipmentName, ref shipmentLoadDate, ref shippingBranchID);
            switch (m_eCurrentView)
            {
                case ShipmentView.All:
                    // The All view passes no status list. chkInTransit.Checked is passed to every
                    // query.
                    m_alShipments = m_oDataAccess.GetAllShipments(shipmentNumber, shipmentName, shipmentLoadDate, shippingBranchID, chkInTransit.Checked);
                    break;
                case ShipmentView.OpenShipments:
                    // The Open view means any status before Shipped: NotLoaded, PartiallyLoaded and Loaded.
                    statuses = new ShipmentStatus[] { ShipmentStatus.NotLoaded, ShipmentStatus.PartiallyLoaded, ShipmentStatus.Loaded };
                    m_alShipments = m_oDataAccess.GetShipments(statuses, shipmentNumber, shipmentName, shipmentLoadDate, shippingBranchID, chkInTransit.Checked);
                    break;
                case ShipmentView.ClosedShipments:
                    // The Closed view means Shipped only.
                    statuses = new ShipmentStatus[] { ShipmentStatus.Shipped };
                    m_alShipments = m_oDataAccess.GetShipments(statuses, shipmentNumber, shipmentName, shipmentLoadDate, shippingBranchID, chkInTransit.Checked);
                    break;
            }
            PopulateShipments();
        }

        /// <summary>
        /// Ticks the View menu item that matches m_eCurrentView and unticks the others.
        /// </summary>
        private void RefreshShipmentsViewMenu()
        {
            switch (m_eCurrentView)
            {
                case ShipmentView.All:
                    miViewAllShipments.Checked = true;
                    miViewOpenShipments.Checked = false;
                    miViewCloseShipments.Checked = false;
                    break;
                case ShipmentView.OpenShipments:
                    miViewAllShipments.Checked = false;
                    miViewOpenShipments.Checked = true;
                    miViewCloseShipments.Checked = false;
                    break;
                case ShipmentView.ClosedShipments:
                    miViewAllShipments.Checked = false;
                    miViewOpenShipments.Checked = false;
                    miViewCloseShipments.Checked = true;
                    break;
            }
        }

        private void RefreshPlannedShipmentsView()
        {
            switch (m_ePlannedShipmentView)
            {
                case PlannedShipmentView.All:
                    ZALDETIABox.Show("To be implemented...", "TODO:");
                    break;
                case PlannedShipmentView.PlannedShipments:
                    ZALDETIABox.Show("To be implemented...", "TODO:");
                    break;
                case PlannedShipmentView.NotPlannedShipments:
                    ZALDETIABox.Show("To be implemented...", "TODO:");
                    break;
            }
        }

        private void ManualLoading()
        {
            ZALDETIABox.Show("To be implemented...", "TODO:");
        }

        /// <summary>
        /// Passes a ref to the parameter, so a replacement made by the data access stays inside
        /// this method and callers keep their own reference. Changes made to the object itself are
        /// seen by callers.
        /// </summary>
        private void AddWorkOrders(Shipment shipment, WorkOrderList workOrders)
        {
            m_oDataAccess.AddWorkOrders(ref shipment, workOrders);
        }

		#endregion

		private void menuItemNewShipment_Click(object sender, System.EventArgs e)
		{
			NewShipment();
		}

		private void menuItemWeeklyShipments_Click(object sender, System.EventArgs e)
		{
			NewWeeklyShipments();
		}

        /// <summary>
        /// Reloads the selected shipments from the database for printing; iPrint 4 uses the query
        /// that also returns work order IDs. With PreventPrintingShippingPaperworkWhenPrinted set,
        /// shipments with no groups are dropped, and so are shipments whose every group already
        /// carries the matching printed flag.
        /// </summary>
        private ShipmentList GetSelectedShipmentFromDB(int iPrint)
        //  iPrint	0=manifest,1=exceptionreport,2=packingslip,3=pickingticket,4=signoffsheet.
        {
            ShipmentList oShipmentList = new ShipmentList();
            if (dgvShipments.SelectedRows.Count > 0)
            {
                ArrayList oShipmentIDs = new ArrayList();
                for (int i = 0; i < dgvShipments.SelectedRows.Count; i++)
                {
                    Shipment oShipment = (Shipment)dgvShipments.SelectedRows[i].Tag;
                    oShipmentIDs.Add(oShipment.ID);
                }

                if (iPrint == 4)
                {
                    oShipmentList = m_oDataAccess.GetShipmentsAndWorkOrderIDs(oShipmentIDs);
                }
                else
                {
                    oShipmentList = m_oDataAccess.GetShipments(oShipmentIDs, null, false);
                }
                

                if (m_oConfig.PreventPrintingShippingPaperworkWhenPrinted) {
                    // Walks backwards so that Remove does not shift entries still to be checked.
                    for (int i = oShipmentList.Count - 1; 0 <= i; i--)
                    {
                        Shipment oShipment = oShipmentList[i];
                        if (oShipment.WorkOrderGroups.Count == 0)
                        {
                            oShipmentList.Remove(oShipment);
                            continue;
                        }

                        int qTyPrinted = 0;
                        // Counting stops at the first group without the flag, so the count equals
                        // the group total only when all groups are printed. Flags set, set and
                        // unset give 2 of 3, and the shipment stays. Only iPrint 0 and 2 have a
                        // flag; for other values the count stays 0 and shipments with groups stay.
                        for (int j = 0; j < oShipment.WorkOrderGroups.Count; j++)
                        {
                            WorkOrderGroup group = oShipment.WorkOrderGroups[j];
                            if ((group.PackingSlipPrinted && iPrint == 2) || (group.ManifestPrinted && iPrint == 0))
                            {
                                qTyPrinted++;
                            }
                            else
                            {
                                break;
                            }
                        }
                        if (qTyPrinted == oShipment.WorkOrderGroups.Count)
                        {
                            oShipmentList.Remove(oShipment);
                        }
                    }	

                }
            }
            return oShipmentList;
        }

		#region Print ALL
		/// <summary>
		/// An empty list, whether from no selection or from every shipment having been printed
		/// already, shows the printed-flag message.
		/// </summary>
		private void miPrintShipManifest_Click(object sender, System.EventArgs e)
		{
            ShipmentList oShipmentList = this.GetSelectedShipmentFromDB(0);
            if (oShipmentList.Count > 0)
            {
                PrintShippingManifestAll(oShipmentList);
            }
            else
            {
                ZALDETIABox.Show("The workorders have been printed. Please reset the flag to print.", "Warning", MessageBoxButtons.OK);
            }
		}

		/// <summary>
		/// Keeps only shipments with at least one group whose ordered and loaded quantities differ;
		/// if none remain, the user is told and nothing prints.
		/// </summary>
		private void miPrintExceptionReport_Click(object sender, System.EventArgs e)
		{
			ShipmentList oShipmentList = this.GetSelectedShipmentFromDB(1);

            for (int i = oShipmentList.Count - 1; 0 <= i; i--)
            {
                Shipment oShipment = oShipmentList[i];
                int actualNumOfException = 0;
                for (int j = 0; j < oShipment.WorkOrderGroups.Count; j++)
                {
                    WorkOrderGroup group = oShipment.WorkOrderGroups[j];
                    if (group.Quantity != group.QuantityLoaded)
                    {
                        actualNumOfException++;
                    }
                }
                if (actualNumOfException == 0)
                {
                    oShipmentList.Remove(oShipment);
                }
            }
            if (oShipmentList.Count <= 0)
            {
                ZALDETIABox.Show("All items have been scanned into selected shipment(s) !", "Warning", MessageBoxButtons.OK);
            }

			if (oShipmentList.Count > 0)
			{
				PrintExceptionReportAll(oShipmentList);
			}
		}
			
		/// <summary>
		/// Same as the manifest handler, using the packing slip flag.
		/// </summary>
		private void miPackingSlip_Click(object sender, System.EventArgs e)
		{
			ShipmentList oShipmentList = GetSelectedShipmentFromDB(2);

            if (oShipmentList.Count > 0)
            {
                PrintPackingSlipAll(oShipmentList);
            }
            else
            {
                ZALDETIABox.Show("The workorders have been printed. Please reset the flag to print.", "Warning", MessageBoxButtons.OK);
            }
		}

		private void miLoadManual_Click(object sender, System.EventArgs e)
		{
			ManualLoading();
		}

		#endregion

		
		
		/// <summary>
		/// Setting the index raises cbxShipment_SelectedIndexChanged, which stores the criterion
		/// the search thread reads; DoSearch then starts the search. The Open and Closed items
		/// below work the same way with indexes 1 and 2.
		/// </summary>
		private void miViewAllShipments_Click(object sender, System.EventArgs e)
		{
            cbxShipment.SelectedIndex = 0;
            DoSearch();
		}

		private void miViewOpenShipments_Click(object sender, System.EventArgs e)
		{
            cbxShipment.SelectedIndex = 1;
            DoSearch();
		}

		private void miViewCloseShipments_Click(object sender, System.EventArgs e)
		{
            cbxShipment.SelectedIndex = 2;
            DoSearch();
		}
		private void miViewAllPlanShpts_Click(object sender, System.EventArgs e)
		{
			m_ePlannedShipmentView = PlannedShipmentView.All;
			RefreshPlannedShipmentsView();
		}
		private void miViewPlanShpts_Click(object sender, System.EventArgs e)
		{
			m_ePlannedShipmentView = PlannedShipmentView.PlannedShipments;
			RefreshPlannedShipmentsView();
		}
		private void miViewNotPlanShpts_Click(object sender, System.EventArgs e)
		{
			m_ePlannedShipmentView = PlannedShipmentView.NotPlannedShipments;
			RefreshPlannedShipmentsView();
		}
        #region helper methods
        /// <summary>
        /// Runs on the search thread, with 0 for All, 1 for Open and 2 for Closed; other values do
        /// nothing. Each case sets the view, updates the menu and reloads the list.
        /// </summary>
        private void SearchBy(byte Status)
        {
            switch (Status)
            {
                case 0:
                    m_eCurrentView = ShipmentView.All;
                    RefreshShipmentsViewMenu();
                    RefreshShipmentsView();
                    break;
                case 1:
                    m_eCurrentView = ShipmentView.OpenShipments;
                    RefreshShipmentsViewMenu();
                    RefreshShipmentsView();
                    break;
                case 2:
                    m_eCurrentView = ShipmentView.ClosedShipments;
                    RefreshShipmentsViewMenu();
                    RefreshShipmentsView();
                    break;

            }
        }

        /// <summary>
        /// The thread entry point. SearchBy(byte) reaches the UI through PopulateShipments' Invoke.
        /// The RefreshControls call below is then marshalled onto the UI thread with the row
        /// remembered at that point.
        /// </summary>
        private void SearchBy()
        {
            SearchBy(m_CurrentShipmentSearchCriteria);
            // Runs on the UI thread after the rebuild. m_oSelectedRow is read there, and a null
            // row clears the summary pane.
            this.Invoke((MethodInvoker)delegate
            {
                addEditShipmentControl1.RefreshControls(m_oSelectedRow == null ? null :  (Shipment)m_oSelectedRow.Tag, true, false, false, true);
            });
        }
        #endregion

        private void btnSearch_Click(object sender, EventArgs e)
        {
            
            DoSearch();
        }
        /// <summary>
        /// Aborts a search that is still running, then starts a new one at below-normal priority.
        /// The placeholder row is added before the thread starts, so the user sees "Searching..."
        /// until PopulateShipments replaces it.
        /// </summary>
        private void DoSearch()
        {

            if (m_oThread != null)
            {
                if (m_oThread.IsAlive)
                {
                    m_oThread.Abort();
                }
            }
            m_oThread = new Thread(new ThreadStart(SearchBy));
            m_oThread.Priority = ThreadPriority.BelowNormal;
            StartSearching();
            m_oThread.Start();
        }
        
        #region Helper Method
        /// <summary>
        /// Adds one placeholder row with a null Tag; if that row gets selected,
        /// RefreshShipmentSummary skips it because of the null.
        /// </summary>
        private void StartSearching()
        {
            dgvShipments.Rows.Clear();
            dgvShipments.Rows.Add();
            dgvShipments.Rows[0].Cells["chShipmentNum"].Value = "Searching...";
        }
        #endregion

        /// <summary>
        /// Enables the filter box only while its checkbox is checked, and moves focus to it;
        /// GetShipmentFilter ignores the box when it is unchecked.
        /// </summary>
        private void cbxShipmentNumber_CheckedChanged(object sender, EventArgs e)
        {
            txtShipmentNumber.Enabled = cbxShipmentNumber.Checked;
            txtShipmentNumber.Focus();
        }

        private void cbxShipmentName_CheckedChanged(object sender, EventArgs e)
        {
            txtShipmentName.Enabled = cbxShipmentName.Checked;
            txtShipmentName.Focus();
        }

        private void cbxShipmentLoadDate_CheckedChanged(object sender, EventArgs e)
        {
            txtShipmentLoadDate.Enabled = cbxShipmentLoadDate.Checked;
            txtShipmentLoadDate.Focus();
        }

        /// <summary>
        /// Toggles the advanced search options. Collapsed, panel3 is 48 pixels high. Expanded, it
        /// is 192 pixels, or 178 when internal shipments are off and the In Transit checkbox is
        /// hidden, in which case the group box loses the same 14 pixels on the first opening.
        /// </summary>
        private void linkOption_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            if (gbxSearchOption.Visible)
            {
                panel3.Size = new Size(panel3.Size.Width, 48);
                gbxSearchOption.Visible = false;
            }
            else
            {
                int offsetHeight = 0;
                if (!m_oConfig.InternalShipments)
                {
                    chkInTransit.Visible = false;
                    offsetHeight += 14;
                    panel3.Size = new Size(panel3.Size.Width, 192 - offsetHeight);
                    // The guard stops the 14-pixel cut from repeating on each opening, so 134
                    // becomes 120 only once.
                    if (!m_AdvancedSearchIsSet)
                    {
                        gbxSearchOption.Size =new Size(gbxSearchOption.Size.Width,gbxSearchOption.Size.Height-offsetHeight);
                        gbxSearchOption.Visible = true;
                        m_AdvancedSearchIsSet = true;
                    }
                }
                else
                {
                    panel3.Size = new Size(panel3.Size.Width, 192 - offsetHeight);
                }
                gbxSearchOption.Visible = true;
            }
        }
        /// <summary>
        /// Sets the same menu ticks as RefreshShipmentsViewMenu, driven by the combo index instead;
        /// other indexes change nothing.
        /// </summary>
        private void SetViewShipments()
        {
            switch (cbxShipment.SelectedIndex)
            {
                case 0:
                    this.miViewAllShipments.Checked = true;
                    this.miViewOpenShipments.Checked = false;
                    this.miViewCloseShipments.Checked = false;
                    break;
                case 1:
                    this.miViewAllShipments.Checked = false;
                    this.miViewOpenShipments.Checked = true;
                    this.miViewCloseShipments.Checked = false;
                    break;
                case 2:
                    this.miViewOpenShipments.Checked = false;
                    this.miViewAllShipments.Checked = false;
                    this.miViewCloseShipments.Checked = true;
                    break;
                default:
                    break;
            }
        
        }
        /// <summary>
        /// The All view disables the search options. The index is stored as the byte the search
        /// thread passes to SearchBy(byte).
        /// </summary>
        private void cbxShipment_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetViewShipments();
            if (cbxShipment.SelectedIndex == 0)
            {
                gbxSearchOption.Enabled = false;
            }
            else
            {
                gbxSearchOption.Enabled = true;
            }
            m_CurrentShipmentSearchCriteria = (byte)cbxShipment.SelectedIndex;
        }

        /// <summary>
        /// Shared by the number, name, date and status inputs. Enter starts a search, and
        /// SuppressKeyPress keeps the key from reaching the control.
        /// </summary>
        private void txtShipmentNumber_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyData == Keys.Enter)
            {
                btnSearch_Click(sender, e);
                e.SuppressKeyPress = true;
            }
        }
        
        private void miViewNoneShpts_Click(object sender, EventArgs e)
        {
            cbxShipment.SelectedIndex = 0;
            DoSearch();
        }
        /// <summary>
        /// Returns the highest DropNumber among the groups: drops 2, 5 and 3 give 5. A null or
        /// empty list, or one with no positive drop number, gives 0.
        /// </summary>
        public static int FindGlobalDropNumber(WorkOrderGroupList oWorkOrderGroupList)
        {
            int out_DropNumber = 0;
            if (oWorkOrderGroupList != null)
            {
                for (int i = 0; i < oWorkOrderGroupList.Count; i++)
                {
                    WorkOrderGroup currentGroup = oWorkOrderGroupList[i];
                    if (out_DropNumber < currentGroup.DropNumber)
                    {
                        out_DropNumber = currentGroup.DropNumber;
                    }
                }
            }
            return out_DropNumber;
        }
        /// <summary>
        /// Returns the DropNumber of the first group whose ClientID, as text, equals ClientID, or
        /// -1 when none matches or the list is null.
        /// </summary>
        public static int GetDropNumberByClient(WorkOrderGroupList oWorkOrderGroupList, string ClientID)
        {
            int out_DropNumber = -1;
            if (oWorkOrderGroupList != null)
            {
                for (int i = 0; i < oWorkOrderGroupList.Count; i++)
                {
                    WorkOrderGroup currentGroup = oWorkOrderGroupList[i];
                    if (ClientID == currentGroup.ClientID.ToString())
                    {
                        out_DropNumber = currentGroup.DropNumber;
                        return out_DropNumber;
                    }
                }
            }
            return out_DropNumber;
        }

        #region Menu Events
        
        private void btnEditShipment_Click(object sender, EventArgs e)
        {
            EditShipment();
        }

        private void btnAddShipment_Click(object sender, EventArgs e)
        {
            NewShipment();
        }

        private void btnDeleteShipment_Click(object sender, EventArgs e)
        {
            DeleteShipment();
        }

        private void btnCompleted_Click(object sender, EventArgs e)
        {
            MarkComplete();
        }

        /// <summary>
        /// The View button always shows Closed shipments (index 2).
        /// </summary>
        private void btnView_Click(object sender, EventArgs e)
        {
            cbxShipment.SelectedIndex = 2;
            DoSearch();
        }
        #endregion

        #region Shipping Branch

        /// <summary>
        /// Unchecking or checking branch filtering resets to the user's default branch when one
        /// exists. Otherwise the branch ID becomes "0" under the FENMERO schema or the empty GUID,
        /// meaning no branch filter.
        /// </summary>
        private void chkShippingBranch_CheckedChanged(object sender, EventArgs e)
        {
            cboShippingBranch.Enabled = chkShippingBranch.Checked;
            cboShippingBranch.Focus();
            if (m_clsAppObject.User.ParentBranchDefault == null)
            {
                cboShippingBranch.SelectedIndex = -1;
                if(m_oConfig.UseFENMEROSchema)
                {
                    m_sSelectedShippingBranchID = "0";
                }
                else
                {
                    m_sSelectedShippingBranchID = System.Guid.Empty.ToString();
                }
            }
            else
            {
                // Setting SelectedValue raises cboShippingBranch_SelectedIndexChanged when the
                // selection changes, and that handler copies the value into
                // m_sSelectedShippingBranchID.
                cboShippingBranch.SelectedValue = m_clsAppObject.User.ParentBranchDefault;
            }
        }

        /// <summary>
        /// An index of -1 gives a null SelectedValue and leaves the branch ID as it was, so code
        /// that clears the selection sets the no-branch value itself.
        /// </summary>
        private void cboShippingBranch_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboShippingBranch.SelectedValue != null)
            {
                m_sSelectedShippingBranchID = cboShippingBranch.SelectedValue.ToString();
            }
        }
        #endregion

        #region DragDrop

        /// <summary>
        /// Handles a drop on a shipment row. A WorkOrderList is checked, confirmed in
        /// MoveWorkOrders, trimmed, added to the target shipment and saved. A WorkOrderGroupList is
        /// checked and confirmed, and then its groups and work orders are given the target
        /// shipment. Drops need add or edit rights, must land on a row, and are refused for Shipped
        /// shipments.
        /// </summary>
        private void dgvShipments_DragDrop(object sender, DragEventArgs e)
        {
            string slogWndConfigWarning = "";
            if (m_bDragDrop)
            {
                // e.X and e.Y are screen coordinates, so they are converted to grid coordinates
                // before the hit test.
                Point p = ((DataGridView)sender).PointToClient(new Point(e.X, e.Y));
                DataGridView.HitTestInfo info = dgvShipments.HitTest(p.X, p.Y);

                // RowIndex is -1 over headers or empty space, so drops there are ignored.
                DataGridViewRow row = info.RowIndex < 0 ? null : dgvShipments.Rows[info.RowIndex];

                if (row == null)
                {
                    return;
                }

                Shipment oSelectedShipment = (Shipment)row.Tag;

                if (oSelectedShipment.Status != ShipmentStatus.Shipped)
                {
                    if (e.Data.GetDataPresent(typeof(WorkOrderList)))
                    {
                        WorkOrderList workOrders = (WorkOrderList)e.Data.GetData(typeof(WorkOrderList));
                        bool isNotMatchingShipZoneNShipMethod = false;
                        //to check if shipping method already matches to workorder
                        isNotMatchingShipZoneNShipMethod = !MyUtilities.IsShipZoneNShipMethodMatch(oSelectedShipment.ShippingZoneID, oSelectedShipment.ShippingMethodID, workOrders);
                        bool overLoadCapacity = false;
                        bool overAreaCapacity = false;
                        // Capacity checks run only when over-capacity warnings are configured.
                        if (m_oConfig.ShipmentOverCapacity)
                        {
                            overLoadCapacity = MyUtilities.OverLoadCapacity(workOrders, oSelectedShipment);
                            overAreaCapacity = MyUtilities.OverAreaCapacity(workOrders, oSelectedShipment);


                        }
                        if (m_oConfig.ShippingWarnOnInvalidLocation)
                        {
                            
                            // Each order can overwrite the warning, so the last matching order
                            // decides which single warning the dialog shows; each check reads the
                            // branch name from the database again.
                            foreach (WorkOrder order in workOrders)
                            {
                                if (oSelectedShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                                {
                                    if (order.Location == m_oDataAccess.GetBranchName(oSelectedShipment.ReceivingBranchID))
                                    {
                                        slogWndConfigWarning = "Warning: At least one Work Order is already located at the Shipment's Receiving Location";
                                    }
                                    else if (order.ShippingBranch != m_oDataAccess.GetBranchName(oSelectedShipment.ReceivingBranchID))
                                    {
                                        slogWndConfigWarning = "Warning: At least one Work Order has a shipping location different than the Shipment's Receiving Location";
                                    }
                                }
                                else if (oSelectedShipment.BranchID != m_oDataAccess.GetParentBranchIDByBranchName(order.Location))
                                {
                                    slogWndConfigWarning = "Warning: At least one Work Order is not located at the Shipment's Branch";
                                }

                            }

                        }
                        // The dialog receives the orders, the target shipment's number and status,
                        // every warning flag and text, whether the target is internal, and the
                        // target's current groups.
                        MoveWorkOrders wMove = new MoveWorkOrders();

                        wMove.Initialize(workOrders, 
                                         oSelectedShipment.ShipmentNumber, 
                                         oSelectedShipment.Status,
                                         isNotMatchingShipZoneNShipMethod,
                                         overLoadCapacity,
                                         overAreaCapacity,
                                         slogWndConfigWarning,
                                         oSelectedShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal,
                                         oSelectedShipment.WorkOrderGroups,
                                         m_oDataAccess);
                        DialogResult result = wMove.ShowDialog(this);
                        
                        if (result == DialogResult.Yes)
                        {
                            // The back order reason is recorded against the target shipment.
                            if (wMove.BackOrderReasonID > 0)
                            {
                                m_oDataAccess.AddBackOrderReasonToWorkOrders(workOrders, wMove.BackOrderReasonID,wMove.BackOrderComment, oSelectedShipment.ID);
                            }
                            WorkOrderList invalidOrders = new WorkOrderList();
                            workOrders.DragNDropSuccess = true;
                            // Walks backwards so that RemoveAt does not skip orders. Completed,
                            // Paused and Started orders are dropped, and orders with split
                            // assemblies go to the split dialog instead of being added.
                            for (int i = workOrders.Count - 1; 0 <= i; i--)
                            {
                                WorkOrder chkOrder = workOrders[i];
                                if (
                                    chkOrder.CurrentScheduledStatus == ScheduledStatus.Completed
                                 || chkOrder.CurrentScheduledStatus == ScheduledStatus.Paused
                                 || chkOrder.CurrentScheduledStatus == ScheduledStatus.Started)
                                    workOrders.RemoveAt(i);

                                //NOTE: collecting invalid orders to call a form to split the workorders
                                else if (chkOrder.HasSplitAssembly)
                                {
                                    workOrders.RemoveAt(i);
                                    invalidOrders.Add(chkOrder);
                                }
                            }

                            if (invalidOrders.Count > 0)
                            {
                                ZALDETIA.SchedulerNET.ShippingRevised.SplitWorkOrderIntoAssemblies frmSplitWorkOrders = new SplitWorkOrderIntoAssemblies();
                                frmSplitWorkOrders.Initialize(m_oConfig, invalidOrders, oSelectedShipment);
                                frmSplitWorkOrders.ShowDialog();
                                frmSplitWorkOrders.Dispose();
                            }
                            // Nothing is saved when every order was removed above, but the row is
                            // still refreshed.
                            if(workOrders.Count>0)
                            {
                                // Send Ship Date Communication
                                if (oSelectedShipment.ShipDate != DateTime.MinValue && m_oConfig.SendShipDateCommunication)
                                {
                                    // Only orders whose ship date would change are queued,
                                    // together with a note the user types; cancelling the note
                                    // form queues nothing.
                                    WorkOrderList affectedWorkOrders = m_oDataAccess.GetWorkOrdersWithChangedShipDate(workOrders, oSelectedShipment.ShipDate, (int)ShipDateCheckTypes.ShipmentShipDate);
                                    if (affectedWorkOrders.Count > 0)
                                    {
                                        //To add Communication Note we need to show another form to get the note.
                                        ZALDETIA.SchedulerNET.FormChangeShipDate frm = new FormChangeShipDate(true);//true: CommNoteOnly
                                        frm.HideDateTimePicker();
                                        frm.FormTitle = "Add Communication Note";
                                        if (frm.ShowDialog(this) == DialogResult.OK)
                                        {
                                            string returnResult = frm.CommunicationNotes;
                                            frm.Close();
                                            frm.Dispose();
                                            frm = null;
                                            m_oDataAccess.SendWorkOrdersToShipDateComQueue(affectedWorkOrders, returnResult);
                                        }
                                    }
                                }

                                ZALDETIA.CommonLibrary.Scheduling.WorkOrderList removeWorkOrderGroup = new WorkOrderList();
                                foreach (ZALDETIA.CommonLibrary.Scheduling.WorkOrder oWorkOrder in workOrders)
                                {
                                    // Clones are collected only when the target shipment is not
                                    // internal.
                                    if (!oSelectedShipment.IsInternal)
                                    {
                                        removeWorkOrderGroup.Add(oWorkOrder.CloneMe());
                                    }
                                }

                                // Removal from the orders' current groups comes before adding them
                                // to the target. AddSmartShipment then saves the target, and a
                                // lock violation is shown instead of thrown.
                                m_oDataAccess.RemoveWorkOrderFromExistWorkOrderGroup(oSelectedShipment, removeWorkOrderGroup);
                                AddWorkOrders(oSelectedShipment, workOrders);
                                try
                                {
                                    m_oDataAccess.AddSmartShipment(oSelectedShipment);
                                }
                                catch (LockViolationException ex)
                                {
                                    ZALDETIA.SchedulerNET.ExceptionHandler.ShowException(ex);
                                }
                            }
                            // Reloads the target row and the summary pane from the database.
                            RefreshShipment(oSelectedShipment.ID);
                        }
                        else
                        {
                            // On any answer other than Yes, the summary is reloaded for the
                            // selected row, which DragOver may have changed without a reload.
                            if (dgvShipments.SelectedRows.Count > 0 && dgvShipments.Rows.Count > 0)
                            {
                                int selectingRowIndex = dgvShipments.SelectedRows[0].Index;
                                dgvShipments.Rows[selectingRowIndex].Selected = true;
                                this.RefreshShipmentSummary();
                            }
                        }

                        if (wMove != null)
                        {
                            wMove.Dispose();
                            wMove.Close();
                            wMove = null;
                        }

                        
                    }
                    else if (e.Data.GetDataPresent(typeof(WorkOrderGroupList)))
                    {
                        // A drop back onto the row shown in the summary pane is ignored.
                        if (row == m_oSelectedRow)
                        {
                            return;
                        }
                        WorkOrderGroupList workOrderGroups = (WorkOrderGroupList)e.Data.GetData(typeof(WorkOrderGroupList));

                        // Each group's work orders are reloaded so that the checks and the move
                        // use current data.
                        for(int i=0;i<workOrderGroups.Count;i++)
                        {
                            WorkOrderGroup workOrderGroup = workOrderGroups[i];
                            if (workOrderGroup.WorkOrders.Count > 0)
                                workOrderGroup.WorkOrders.Clear();
                            workOrderGroup.WorkOrders.AddRange(m_oDataAccess.GetWorkOrdersForShippingConform(workOrderGroup.ID));
                        }




                        // The source shipment is identified by the empty ID of the active schema:
                        // "0" under the FENMERO schema and the empty GUID otherwise. It is replaced by
                        // the source row's shipment only when the first group holds work orders.
                        // The back-order reasons below are recorded against this ID.
                        int orderNumber = 0;
                        int otherShipmentID = 0;
                        if(!m_oConfig.UseFENMEROSchema)
                        {
                            otherShipmentID = 0;
                        }
                        else
                        {
                            otherShipmentID = 0;
                        }
                        
                        if (workOrderGroups.Count > 0)
                        {
                            WorkOrderGroup tmpWorkOrderGroup = workOrderGroups[0];
                            if (tmpWorkOrderGroup.WorkOrders.Count > 0)
                            {
                                Shipment tmpShipment = (Shipment)m_oSelectedRow.Tag;
                                orderNumber = tmpShipment.ShipmentNumber;
                                otherShipmentID = tmpShipment.ID;
                            }
                        }

                        //to check if shipping method already matches to workorder
                        bool isNotMatchingShipZoneNShipMethod = false;
                        for (int i = 0; i < workOrderGroups.Count; i++)
                        {
                            WorkOrderGroup tmpWorkOrderGroup = workOrderGroups[i];
                            // One mismatching group is enough to flag the whole drop.
                            isNotMatchingShipZoneNShipMethod = isNotMatchingShipZoneNShipMethod || !MyUtilities.IsShipZoneNShipMethodMatch(oSelectedShipment.ShippingZoneID, oSelectedShipment.ShippingMethodID, tmpWorkOrderGroup.WorkOrders);
                        }
                        bool overLoadCapacity = false;
                        bool overAreaCapacity = false;
                        if (m_oConfig.ShipmentOverCapacity)
                        {
                            // These overloads take the group list and test it against the target
                            // shipment's capacity.
                            overLoadCapacity = MyUtilities.OverLoadCapacity(workOrderGroups, oSelectedShipment);
                            overAreaCapacity = MyUtilities.OverAreaCapacity(workOrderGroups, oSelectedShipment);
                        }
                        if (m_oConfig.ShippingWarnOnInvalidLocation)
                        {
                            
                            foreach (WorkOrderGroup group in workOrderGroups)
                            {
                                foreach (WorkOrder order in group.WorkOrders)
                                {
                                    if (oSelectedShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal)
                                    {
                                        if (order.Location == m_oDataAccess.GetBranchName(oSelectedShipment.ReceivingBranchID))
                                        {
                                            slogWndConfigWarning = "Warning: At least one Work Order is already located at the Shipment's Receiving Location";
                                        }
                                        else if (order.ShippingBranch != m_oDataAccess.GetBranchName(oSelectedShipment.ReceivingBranchID))
                                        {
                                            slogWndConfigWarning = "Warning: At least one Work Order has a shipping location different than the Shipment's Receiving Location";
                                        }
                                    }
                                    else if (oSelectedShipment.BranchID != m_oDataAccess.GetParentBranchIDByBranchName(order.Location))
                                    {
                                        slogWndConfigWarning = "Warning: At least one Work Order is not located at the Shipment's Branch";
                                    }
                                }
                            }
                        }
                        // The group variant of the dialog also receives the source shipment number
                        // found above.
                        MoveWorkOrders wMove = new MoveWorkOrders();
                        wMove.Initialize(workOrderGroups, 
                                         true,
                                         orderNumber,
                                         oSelectedShipment.ShipmentNumber, 
                                         isNotMatchingShipZoneNShipMethod,
                                         overLoadCapacity,
                                         overAreaCapacity,
                                         slogWndConfigWarning,
                                         oSelectedShipment.InternalShipmentStatus != InternalShipmentStatus.NotInternal,
                                         oSelectedShipment.WorkOrderGroups,
                                         m_oDataAccess);
                        DialogResult result = wMove.ShowDialog(this);

                        if (result == DialogResult.Yes)
                        {
                            if (wMove.BackOrderReasonID > 0)
                            {
                                // The reason is recorded against the source shipment ID found
                                // above, once for each group.
                                foreach (WorkOrderGroup group in workOrderGroups)
                                {
                                    m_oDataAccess.AddBackOrderReasonToWorkOrders(group.WorkOrders, wMove.BackOrderReasonID, 
                                                                                 wMove.BackOrderComment, otherShipmentID);
                                }
                            }

                            this.Refresh();
                            // Marks the dragged list as successfully dropped on this control by
                            // name.
                            workOrderGroups.DragNDropSuccess = true;
                            workOrderGroups.DragNDropTo = this.Name;
                            
                            for (int i = 0; i < workOrderGroups.Count; i++)
                            {
                                WorkOrderGroup tmpWorkOrderGroup = workOrderGroups[i];
                                // Each group and its work orders take the target shipment. Paused
                                // and Started orders are dropped, and Completed ones too unless
                                // the target's shipment number is 0; the inner loop runs backwards
                                // for RemoveAt.
                                tmpWorkOrderGroup.ShipmentID = oSelectedShipment.ID;
                                for (int j = tmpWorkOrderGroup.WorkOrders.Count - 1; 0 <= j; j--)
                                {
                                    WorkOrder tmpWorkOrder = tmpWorkOrderGroup.WorkOrders[j];
                                    tmpWorkOrder.ShipmentNumber = oSelectedShipment.ShipmentNumber;
                                    if ((tmpWorkOrder.CurrentScheduledStatus == ScheduledStatus.Completed
                                           && oSelectedShipment.ShipmentNumber != 0 )
                                      || (tmpWorkOrder.CurrentScheduledStatus == ScheduledStatus.Paused
                                       || tmpWorkOrder.CurrentScheduledStatus == ScheduledStatus.Started))
                                        tmpWorkOrderGroup.WorkOrders.RemoveAt(j);
                                }
                            }

                            // Send Ship Date Communication
                            if (oSelectedShipment.InternalShipmentStatus == InternalShipmentStatus.NotInternal && oSelectedShipment.ShipDate != DateTime.MinValue && m_oConfig.SendShipDateCommunication)
                            {
                                // Internal targets send no communication. Otherwise every
                                // remaining work order across the groups is gathered, and those
                                // whose ship date would change are queued with the user's note.
                                WorkOrderList affectedWorkOrders = new WorkOrderList();
                                //collect all workorders from workOrderGroups
                                foreach (WorkOrderGroup group in workOrderGroups)
                                {
                                    affectedWorkOrders.AddRange(group.WorkOrders);
                                }
                                WorkOrderList finalListOfAffectedWorkOrders = m_oDataAccess.GetWorkOrdersWithChangedShipDate(affectedWorkOrders, oSelectedShipment.ShipDate, (int)ShipDateCheckTypes.ShipmentShipDate);
                                if (finalListOfAffectedWorkOrders.Count > 0)
                                {
                                    //To add Communication Note we need to show another form to get the note.
                                    ZALDETIA.SchedulerNET.FormChangeShipDate frm = new FormChangeShipDate(true);//true: CommNoteOnly
                                    frm.HideDateTimePicker();
                                    frm.FormTitle = "Add Communication Note";
                                    if (frm.ShowDialog(this) == DialogResult.OK)
                                    {
                                        string returnResult = frm.CommunicationNotes;
                                        frm.Close();
                                        frm.Dispose();
                                        frm = null;
                                        m_oDataAccess.SendWorkOrdersToShipDateComQueue(finalListOfAffectedWorkOrders, returnResult);
                                    }
                                }
                            }
                        }
                        else
                        {
                            // As in the work order branch, the summary is reloaded for the
                            // selected row when the user does not confirm.
                            if (dgvShipments.SelectedRows.Count > 0 && dgvShipments.Rows.Count > 0)
                            {
                                
                                int selectingRowIndex = dgvShipments.SelectedRows[0].Index;
                                dgvShipments.Rows[selectingRowIndex].Selected = true;
                                this.RefreshShipmentSummary();
                            }
                        }

                        if (wMove != null)
                        {
                            wMove.Dispose();
                            wMove.Close();
                            wMove = null;
                        }
                    }
                }
                else
                {
                    ZALDETIABox.Show("You can't add WorkOrder into Closed Shipment !", "Warning");
                }
            }
        }

        /// <summary>
        /// Offers Move only for work order or group lists, and only with drag rights; other data
        /// leaves the effect unchanged.
        /// </summary>
        private void dgvShipments_DragEnter(object sender, DragEventArgs e)
        {
            if (m_bDragDrop)
            {
                if (e.Data.GetDataPresent(typeof(WorkOrderList)))
                {
                    e.Effect = DragDropEffects.Move;
                }
                else if (e.Data.GetDataPresent(typeof(WorkOrderGroupList)))
                {
                    e.Effect = DragDropEffects.Move;
                }
            }
        }

        /// <summary>
        /// Clears the guard and reloads the summary for the selected row, since DragOver selected
        /// rows without reloading.
        /// </summary>
        private void dgvShipments_DragLeave(object sender, EventArgs e)
        {
            m_RefreshShipmentSummary = false;
            if (dgvShipments.SelectedRows.Count > 0 && dgvShipments.Rows.Count > 0)
            {
                int selectingRowIndex = dgvShipments.SelectedRows[0].Index;
                dgvShipments.Rows[selectingRowIndex].Selected = true;
                this.RefreshShipmentSummary();
            }
        }

        /// <summary>
        /// Scrolls one row per event when the cursor is near the grid's top (50 pixels) or bottom
        /// (10 pixels) edge, comparing the cursor's screen Y with the grid corners converted to
        /// screen coordinates. For work order lists it also selects the hovered row under the
        /// guard, so the summary is not reloaded.
        /// </summary>
        private void dgvShipments_DragOver(object sender, DragEventArgs e)
        {
            if (m_bDragDrop)
            {
                Point p = ((DataGridView)sender).PointToClient(new Point(e.X, e.Y));
                DataGridView.HitTestInfo info = dgvShipments.HitTest(p.X, p.Y);

                // info.RowIndex is -1 when the cursor is over the header or empty space. No row
                // is taken then.
                DataGridViewRow row = info.RowIndex < 0 ? null : dgvShipments.Rows[info.RowIndex];
                //to scroll when mousepointer is in the top of dgrid view
                if (e.Y <= this.PointToScreen(new Point(dgvShipments.Location.X, dgvShipments.Location.Y)).Y + 50
                    && dgvShipments.FirstDisplayedScrollingRowIndex > 0)
                {
                    // Scrolls up only while a row is hidden above the first shown row.
                    dgvShipments.FirstDisplayedScrollingRowIndex--;
                }
                //to scroll when mousepointer is in the bottom of dgrid view
                if (e.Y >= this.PointToScreen(new Point(dgvShipments.Location.X + dgvShipments.Width, dgvShipments.Location.Y + dgvShipments.Height)).Y - 10
                    && dgvShipments.FirstDisplayedScrollingRowIndex < dgvShipments.Rows.Count - 1)
                {
                    // Scrolls down only while the first shown row is not the last row.
                    dgvShipments.FirstDisplayedScrollingRowIndex++;
                }

                if (row != null && e.Data.GetDataPresent(typeof(WorkOrderList)))
                {
                    // A selection made under the guard skips the summary reload; DragLeave or the
                    // drop refreshes it later.
                    m_RefreshShipmentSummary = true;
                    row.Selected = true;
                    m_RefreshShipmentSummary = false;
                }
            }
        }

        /// <summary>
        /// Reloads the summary for the new selection unless a refresh or a load is under way. The
        /// flag also blocks the nested SelectionChanged raised by that refresh. Any error is shown
        /// in the error dialog instead of propagating.
        /// </summary>
        private void dgvShipments_SelectionChanged(object sender, EventArgs e)
        {
            if (!m_RefreshShipmentSummary && !m_IsLoading)
            {
                m_RefreshShipmentSummary = true;
                try
                {
                    this.RefreshShipmentSummary();
                }
                catch (Exception ex)
                {
                    ErrorHandler error = new ErrorHandler(ex);
                    error.ShowDialog();
                    error.Dispose();
                }

                m_RefreshShipmentSummary = false;
            }
        }

        private void dgvShipments_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // Row -1 is the header, so double-clicking a header does not open the editor.
            if (e.RowIndex > -1)
            {
                EditShipment();
            }
        }

        #endregion

        /// <summary>
        /// Sorts the two date columns by parsed date rather than text. Cells that do not parse,
        /// such as "NOT FOUND", count as DateTime.MinValue and sort first in ascending order. Equal
        /// dates fall back to the other date column, so two rows loaded on the same day are ordered
        /// by ship date. Other columns keep the grid's default comparison.
        /// </summary>
        private void dgvShipments_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            if (e.Column.Name == chLoadDate.Name || e.Column.Name == chShipDate.Name)
            {
                DateTime date1 = DateTime.MinValue;
                DateTime date2 = DateTime.MinValue;
                // Parsing uses the current culture, matching the ToShortDateString text written
                // into the cells.
                DateTime.TryParse(e.CellValue1.ToString(), out date1);
                DateTime.TryParse(e.CellValue2.ToString(), out date2);
                e.SortResult = DateTime.Compare(date1, date2);
                if (e.SortResult == 0)
                {
                    date1 = DateTime.MinValue;
                    date2 = DateTime.MinValue;
                    // Ties on the ship date fall back to the load date, and ties on the load date
                    // fall back to the ship date.
                    string secondColumn = chLoadDate.Name;
                    if (e.Column.Name == chLoadDate.Name)
                    {
                        secondColumn = chShipDate.Name;
                    }
                    DateTime.TryParse(dgvShipments.Rows[e.RowIndex1].Cells[secondColumn].Value.ToString(), out date1);
                    DateTime.TryParse(dgvShipments.Rows[e.RowIndex2].Cells[secondColumn].Value.ToString(), out date2);
                    e.SortResult = DateTime.Compare(date1, date2);
                    
                }
                // Handled tells the grid to use SortResult instead of its own comparison.
                e.Handled = true;
            }
        }

        /// <summary>
        /// Gathers the distinct quote IDs of the work orders on the selected shipments and prints
        /// their ship date communications. The QuoteID column is parsed as a Guid. With nothing
        /// selected or no work orders, the list stays empty, and nothing is shown.
        /// </summary>
        private void miShipDateCommunication_Click(object sender, EventArgs e)
        {
            m_alQuoteIDsToPrint.Clear();
            if (dgvShipments.SelectedRows.Count > 0)
            {
                foreach (DataGridViewRow row in dgvShipments.SelectedRows)
                {
                    Shipment oSelectedShipment = (Shipment)row.Tag;

                    DataTable dt = m_oDataAccess.GetShipmentWorkOrders(oSelectedShipment);
                    foreach (DataRow dr in dt.Rows)
                    {
                        // Contains keeps each quote once, even when several work orders or
                        // shipments share it.
                        Guid idTempQuoteID = new Guid(dr["QuoteID"].ToString());
                        if (!m_alQuoteIDsToPrint.Contains(idTempQuoteID))
                        {
                            m_alQuoteIDsToPrint.Add(idTempQuoteID);
                        }
                    }
                }
            }
            PrintShipDateCommunications();
        }
        /// <summary>
        /// Prints one ship date communication data file per collected quote through the report
        /// chooser. Both report sources are searched, and the chooser opens if either one found a
        /// report; only the OR of the two flags is used, so the order in which they are filled does
        /// not change the outcome.
        /// </summary>
        private void PrintShipDateCommunications()
        {
            if (m_alQuoteIDsToPrint.Count > 0)
            {
                Cursor = Cursors.WaitCursor;


                bool hasDefaultReport = false;
                bool hasUserModifiedReport = false;

                ArrayList temp = m_oDataAccess.GetAllScheduleActiveReports(true, m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ShipDateCommunication);
                ArrayList result = new ArrayList();
                result = ViewReporting.GetReportAndSubReports(temp, ref hasDefaultReport, SchedulerActiveReportTypes.ShipDateCommunication);
                temp = m_oDataAccess.GetAllScheduleDefaultActiveReports(m_clsAppObject.User.UserID.ToString(), SchedulerActiveReportTypes.ShipDateCommunication);
                result.AddRange(ViewReporting.GetReportAndSubReports(temp, ref hasUserModifiedReport, SchedulerActiveReportTypes.ShipDateCommunication));



                if (hasDefaultReport || hasUserModifiedReport)
                {
                    ViewReportingLogic scheduleActiveReportsLogic = new ViewReportingLogic(result, m_oConfig);
                    // Each quote gets its own data file, created before the chooser opens.
                    foreach (Guid item in m_alQuoteIDsToPrint)
                    {
                        scheduleActiveReportsLogic.AddDataSourcePath(CreateShipDateCommunicationXML(item));
                    }
                    
                    ReportChooser frm = new ReportChooser(result);
                    // These handlers use the data source paths added above instead of calling
                    // GetPathFile.
                    frm.PrintReports += new ReportChooser.OnPrintReportsHandler(scheduleActiveReportsLogic.PrintReportsWithoutCreatingDataWithDataSourcePath);
                    frm.ViewReport += new ReportChooser.OnViewReportHandler(scheduleActiveReportsLogic.ViewReportWithoutCreatingDataWithDataSourcePath);
                    frm.ShowDialog(this);
                    // The summary is reloaded after the chooser closes.
                    RefreshShipmentSummary();
                    
                    frm.Close();
                    frm.Dispose();
                    frm = null;
                    scheduleActiveReportsLogic.DeleteDataSourceFiles();
                    scheduleActiveReportsLogic = null;
                }
                else
                {
                    ZALDETIABox.Show("There are no Ship Date Communication reports found.", "No Reports Found", MessageBoxButtons.OK);
                }

                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Writes the communication XML for one quote, as returned by the data access, into a new
        /// GUID-named file beside the assembly and returns its path. WriteRaw copies the text
        /// without checking it.
        /// </summary>
        private string CreateShipDateCommunicationXML(Guid QuoteID)
        {
            string path = System.Reflection.Assembly.GetAssembly(typeof(AdvancedShippingControl)).Location;
            string filePath = System.IO.Path.GetDirectoryName(path) + "\\" + Guid.NewGuid().ToString() + ".xml";
            XmlTextWriter myXmlTextWriter = new XmlTextWriter(filePath, null);
            myXmlTextWriter.WriteRaw(m_oDataAccess.GetShipDateCommunicationXML(QuoteID, false));
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            myXmlTextWriter = null;
            return filePath;
        }

		#region Designer Controlled Code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdvancedShippingControl));
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnAddShipment = new System.Windows.Forms.ToolStripButton();
            this.btnAddShipmentDropDown = new System.Windows.Forms.ToolStripDropDownButton();
            this.menuItemNewShipment = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemWeeklyShipments = new System.Windows.Forms.ToolStripMenuItem();
            this.btnEditShipment = new System.Windows.Forms.ToolStripButton();
            this.btnDeleteShipment = new System.Windows.Forms.ToolStripButton();
            this.btnCompleted = new System.Windows.Forms.ToolStripButton();
            this.btnView = new System.Windows.Forms.ToolStripButton();
            this.btnViewDropDown = new System.Windows.Forms.ToolStripDropDownButton();
            this.miViewAllShipments = new System.Windows.Forms.ToolStripMenuItem();
            this.miViewOpenShipments = new System.Windows.Forms.ToolStripMenuItem();
            this.miViewCloseShipments = new System.Windows.Forms.ToolStripMenuItem();
            this.btnPrint = new System.Windows.Forms.ToolStripDropDownButton();
            this.miPrintShipManifest = new System.Windows.Forms.ToolStripMenuItem();
            this.miPrintExceptionReport = new System.Windows.Forms.ToolStripMenuItem();
            this.miPackingSlip = new System.Windows.Forms.ToolStripMenuItem();
            this.miProductionMasterLoad = new System.Windows.Forms.ToolStripMenuItem();
            this.miShipDateCommunication = new System.Windows.Forms.ToolStripMenuItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.dgvShipments = new System.Windows.Forms.DataGridView();
            this.chIsInternal = new System.Windows.Forms.DataGridViewImageColumn();
            this.chOverCapacity = new System.Windows.Forms.DataGridViewImageColumn();
            this.chShipmentNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShipmentName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chTrailerType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLoadDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShipDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWindowCount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingZone = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingMethod = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chAvailableCapacity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chAvailableAreaCapacity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel3 = new System.Windows.Forms.Panel();
            this.cbxShipment = new System.Windows.Forms.ComboBox();
            this.linkOption = new System.Windows.Forms.LinkLabel();
            this.lblStatus = new System.Windows.Forms.Label();
            this.gbxSearchOption = new System.Windows.Forms.GroupBox();
            this.chkInTransit = new System.Windows.Forms.CheckBox();
            this.cboShippingBranch = new System.Windows.Forms.ComboBox();
            this.chkShippingBranch = new System.Windows.Forms.CheckBox();
            this.txtShipmentLoadDate = new System.Windows.Forms.DateTimePicker();
            this.cbxShipmentLoadDate = new System.Windows.Forms.CheckBox();
            this.txtShipmentName = new System.Windows.Forms.TextBox();
            this.cbxShipmentName = new System.Windows.Forms.CheckBox();
            this.txtShipmentNumber = new System.Windows.Forms.TextBox();
            this.cbxShipmentNumber = new System.Windows.Forms.CheckBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.panel2 = new System.Windows.Forms.Panel();
            this.addEditShipmentControl1 = new ZALDETIA.SchedulerNET.ShippingRevised.AddEditShipmentControl();
            this.toolTipShip = new System.Windows.Forms.ToolTip(this.components);
            this.ToolStrip1.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvShipments)).BeginInit();
            this.panel3.SuspendLayout();
            this.gbxSearchOption.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddShipment,
            this.btnAddShipmentDropDown,
            this.btnEditShipment,
            this.btnDeleteShipment,
            this.btnCompleted,
            this.btnView,
            this.btnViewDropDown,
            this.btnPrint});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 0);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Size = new System.Drawing.Size(1300, 25);
            this.ToolStrip1.TabIndex = 0;
            // 
            // btnAddShipment
            // 
            this.btnAddShipment.Image = Resources.XPNewShipment;
            this.btnAddShipment.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddShipment.Name = "btnAddShipment";
            this.btnAddShipment.Size = new System.Drawing.Size(51, 22);
            this.btnAddShipment.Text = "New";
            this.btnAddShipment.ToolTipText = "New Shipment";
            this.btnAddShipment.Click += new System.EventHandler(this.btnAddShipment_Click);
            // 
            // btnAddShipmentDropDown
            // 
            this.btnAddShipmentDropDown.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemNewShipment,
            this.menuItemWeeklyShipments});
            this.btnAddShipmentDropDown.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddShipmentDropDown.Name = "btnAddShipmentDropDown";
            this.btnAddShipmentDropDown.Size = new System.Drawing.Size(13, 22);
            this.btnAddShipmentDropDown.ToolTipText = "New Shipment";
            // 
            // menuItemNewShipment
            // 
            this.menuItemNewShipment.Name = "menuItemNewShipment";
            this.menuItemNewShipment.Size = new System.Drawing.Size(217, 22);
            this.menuItemNewShipment.Text = "New Shipment...";
            this.menuItemNewShipment.Click += new System.EventHandler(this.menuItemNewShipment_Click);
            // 
            // menuItemWeeklyShipments
            // 
            this.menuItemWeeklyShipments.Name = "menuItemWeeklyShipments";
            this.menuItemWeeklyShipments.Size = new System.Drawing.Size(217, 22);
            this.menuItemWeeklyShipments.Text = "Create Weekly Shipments...";
            this.menuItemWeeklyShipments.Click += new System.EventHandler(this.menuItemWeeklyShipments_Click);
            // 
            // btnEditShipment
            // 
            this.btnEditShipment.Image = Resources.XPEditShipment;
            this.btnEditShipment.Name = "btnEditShipment";
            this.btnEditShipment.Size = new System.Drawing.Size(47, 22);
            this.btnEditShipment.Text = "Edit";
            this.btnEditShipment.ToolTipText = "Edit Shipment";
            this.btnEditShipment.Click += new System.EventHandler(this.btnEditShipment_Click);
            // 
            // btnDeleteShipment
            // 
            this.btnDeleteShipment.Image = Resources.XPDeleteShipment;
            this.btnDeleteShipment.Name = "btnDeleteShipment";
            this.btnDeleteShipment.Size = new System.Drawing.Size(60, 22);
            this.btnDeleteShipment.Text = "Delete";
            this.btnDeleteShipment.ToolTipText = "Delete Shipment";
            this.btnDeleteShipment.Click += new System.EventHandler(this.btnDeleteShipment_Click);
            // 
            // btnCompleted
            // 
            this.btnCompleted.Image = Resources.XPShippingComplete;
            this.btnCompleted.Name = "btnCompleted";
            this.btnCompleted.Size = new System.Drawing.Size(86, 22);
            this.btnCompleted.Text = "Completed";
            this.btnCompleted.ToolTipText = "Mark Complete";
            this.btnCompleted.Click += new System.EventHandler(this.btnCompleted_Click);
            // 
            // btnView
            // 
            this.btnView.Image = Resources.XPViewShipping;
            this.btnView.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnView.Name = "btnView";
            this.btnView.Size = new System.Drawing.Size(52, 22);
            this.btnView.Text = "View";
            this.btnView.ToolTipText = "View Shipment";
            this.btnView.Click += new System.EventHandler(this.btnView_Click);
            // 
            // btnViewDropDown
            // 
            this.btnViewDropDown.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miViewAllShipments,
            this.miViewOpenShipments,
            this.miViewCloseShipments});
            this.btnViewDropDown.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnViewDropDown.Name = "btnViewDropDown";
            this.btnViewDropDown.Size = new System.Drawing.Size(13, 22);
            this.btnViewDropDown.ToolTipText = "View Shipments";
            // 
            // miViewAllShipments
            // 
            this.miViewAllShipments.Name = "miViewAllShipments";
            this.miViewAllShipments.Size = new System.Drawing.Size(110, 22);
            this.miViewAllShipments.Text = "All";
            this.miViewAllShipments.Click += new System.EventHandler(this.miViewAllShipments_Click);
            // 
            // miViewOpenShipments
            // 
            this.miViewOpenShipments.Name = "miViewOpenShipments";
            this.miViewOpenShipments.Size = new System.Drawing.Size(110, 22);
            this.miViewOpenShipments.Text = "Open";
            this.miViewOpenShipments.Click += new System.EventHandler(this.miViewOpenShipments_Click);
            // 
            // miViewCloseShipments
            // 
            this.miViewCloseShipments.Name = "miViewCloseShipments";
            this.miViewCloseShipments.Size = new System.Drawing.Size(110, 22);
            this.miViewCloseShipments.Text = "Closed";
            this.miViewCloseShipments.Click += new System.EventHandler(this.miViewCloseShipments_Click);
            // 
            // btnPrint
            // 
            this.btnPrint.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miPrintShipManifest,
            this.miPrintExceptionReport,
            this.miPackingSlip,
            this.miProductionMasterLoad,
            this.miShipDateCommunication});
            this.btnPrint.Image = Resources.XPPrintedFlag;
            this.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new System.Drawing.Size(61, 22);
            this.btnPrint.Text = "Print";
            this.btnPrint.ToolTipText = "Print Reports";
            // 
            // miPrintShipManifest
            // 
            this.miPrintShipManifest.Name = "miPrintShipManifest";
            this.miPrintShipManifest.Size = new System.Drawing.Size(214, 22);
            this.miPrintShipManifest.Text = "Shipping Manifest";
            this.miPrintShipManifest.Click += new System.EventHandler(this.miPrintShipManifest_Click);
            // 
            // miPrintExceptionReport
            // 
            this.miPrintExceptionReport.Name = "miPrintExceptionReport";
            this.miPrintExceptionReport.Size = new System.Drawing.Size(214, 22);
            this.miPrintExceptionReport.Text = "Exception Report";
            this.miPrintExceptionReport.Click += new System.EventHandler(this.miPrintExceptionReport_Click);
            // 
            // miPackingSlip
            // 
            this.miPackingSlip.Name = "miPackingSlip";
            this.miPackingSlip.Size = new System.Drawing.Size(214, 22);
            this.miPackingSlip.Text = "Packing Slip";
            this.miPackingSlip.Click += new System.EventHandler(this.miPackingSlip_Click);
            // 
            // miProductionMasterLoad
            // 
            this.miProductionMasterLoad.Name = "miProductionMasterLoad";
            this.miProductionMasterLoad.Size = new System.Drawing.Size(214, 22);
            this.miProductionMasterLoad.Text = "Load Schedule Report";
            this.miProductionMasterLoad.Visible = false;
            // 
            // miShipDateCommunication
            // 
            this.miShipDateCommunication.Name = "miShipDateCommunication";
            this.miShipDateCommunication.Size = new System.Drawing.Size(214, 22);
            this.miShipDateCommunication.Text = "Ship Date Communication";
            this.miShipDateCommunication.ToolTipText = "View/print the ship date communication reports for each sales order on the shipment" +
                "";
            this.miShipDateCommunication.Visible = false;
            this.miShipDateCommunication.Click += new System.EventHandler(this.miShipDateCommunication_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.dgvShipments);
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 25);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(600, 436);
            this.panel1.TabIndex = 1;
            // 
            // dgvShipments
            // 
            this.dgvShipments.AllowDrop = true;
            this.dgvShipments.AllowUserToAddRows = false;
            this.dgvShipments.AllowUserToDeleteRows = false;
            this.dgvShipments.AllowUserToResizeRows = false;
            this.dgvShipments.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvShipments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvShipments.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chIsInternal,
            this.chOverCapacity,
            this.chShipmentNum,
            this.chShipmentName,
            this.chTrailerType,
            this.chLoadDate,
            this.chShipDate,
            this.chStatus,
            this.chWindowCount,
            this.chShippingZone,
            this.chShippingMethod,
            this.chAvailableCapacity,
            this.chAvailableAreaCapacity});
            this.dgvShipments.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvShipments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgvShipments.Location = new System.Drawing.Point(0, 0);
            this.dgvShipments.MultiSelect = false;
            this.dgvShipments.Name = "dgvShipments";
            this.dgvShipments.ReadOnly = true;
            this.dgvShipments.RowHeadersVisible = false;
            this.dgvShipments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvShipments.Size = new System.Drawing.Size(600, 388);
            this.dgvShipments.TabIndex = 2;
            this.dgvShipments.SortCompare += new System.Windows.Forms.DataGridViewSortCompareEventHandler(this.dgvShipments_SortCompare);
            this.dgvShipments.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvShipments_CellDoubleClick);
            this.dgvShipments.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvShipments_DragDrop);
            this.dgvShipments.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgvShipments_DragEnter);
            this.dgvShipments.DragOver += new System.Windows.Forms.DragEventHandler(this.dgvShipments_DragOver);
            this.dgvShipments.DragLeave += new System.EventHandler(this.dgvShipments_DragLeave);
            this.dgvShipments.SelectionChanged += new System.EventHandler(this.dgvShipments_SelectionChanged);
            // 
            // chIsInternal
            // 
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle1.NullValue = null;
            this.chIsInternal.DefaultCellStyle = dataGridViewCellStyle1;
            this.chIsInternal.HeaderText = "";
            this.chIsInternal.Name = "chIsInternal";
            this.chIsInternal.ReadOnly = true;
            this.chIsInternal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chIsInternal.ToolTipText = "Internal Shipment";
            this.chIsInternal.Visible = false;
            this.chIsInternal.Width = 30;
            // 
            // chOverCapacity
            // 
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle2.NullValue = null;
            this.chOverCapacity.DefaultCellStyle = dataGridViewCellStyle2;
            this.chOverCapacity.HeaderText = "";
            this.chOverCapacity.Name = "chOverCapacity";
            this.chOverCapacity.ReadOnly = true;
            this.chOverCapacity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chOverCapacity.ToolTipText = "Shipment Over Capacity";
            this.chOverCapacity.Visible = false;
            this.chOverCapacity.Width = 30;
            // 
            // chShipmentNum
            // 
            this.chShipmentNum.HeaderText = "Shipment#";
            this.chShipmentNum.Name = "chShipmentNum";
            this.chShipmentNum.ReadOnly = true;
            this.chShipmentNum.Width = 80;
            // 
            // chShipmentName
            // 
            this.chShipmentName.HeaderText = "Name";
            this.chShipmentName.Name = "chShipmentName";
            this.chShipmentName.ReadOnly = true;
            // 
            // chTrailerType
            // 
            this.chTrailerType.HeaderText = "Trailer Type";
            this.chTrailerType.Name = "chTrailerType";
            this.chTrailerType.ReadOnly = true;
            this.chTrailerType.Width = 80;
            // 
            // chLoadDate
            // 
            this.chLoadDate.HeaderText = "Load Date";
            this.chLoadDate.Name = "chLoadDate";
            this.chLoadDate.ReadOnly = true;
            this.chLoadDate.Width = 65;
            // 
            // chShipDate
            // 
            this.chShipDate.HeaderText = "Actual Ship Date";
            this.chShipDate.Name = "chShipDate";
            this.chShipDate.ReadOnly = true;
            // 
            // chStatus
            // 
            this.chStatus.HeaderText = "Status";
            this.chStatus.Name = "chStatus";
            this.chStatus.ReadOnly = true;
            // 
            // chWindowCount
            // 
            this.chWindowCount.HeaderText = "Total Window Count";
            this.chWindowCount.Name = "chWindowCount";
            this.chWindowCount.ReadOnly = true;
            // 
            // chShippingZone
            // 
            this.chShippingZone.HeaderText = "Ship Zone";
            this.chShippingZone.Name = "chShippingZone";
            this.chShippingZone.ReadOnly = true;
            this.chShippingZone.Width = 65;
            // 
            // chShippingMethod
            // 
            this.chShippingMethod.HeaderText = "Ship Method";
            this.chShippingMethod.Name = "chShippingMethod";
            this.chShippingMethod.ReadOnly = true;
            this.chShippingMethod.Width = 75;
            // 
            // chAvailableCapacity
            // 
            this.chAvailableCapacity.HeaderText = "Available Weight";
            this.chAvailableCapacity.Name = "chAvailableCapacity";
            this.chAvailableCapacity.ReadOnly = true;
            // 
            // chAvailableAreaCapacity
            // 
            this.chAvailableAreaCapacity.HeaderText = "Available Area";
            this.chAvailableAreaCapacity.Name = "chAvailableAreaCapacity";
            this.chAvailableAreaCapacity.ReadOnly = true;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.White;
            this.panel3.Controls.Add(this.cbxShipment);
            this.panel3.Controls.Add(this.linkOption);
            this.panel3.Controls.Add(this.lblStatus);
            this.panel3.Controls.Add(this.gbxSearchOption);
            this.panel3.Controls.Add(this.btnSearch);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel3.Location = new System.Drawing.Point(0, 388);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(600, 48);
            this.panel3.TabIndex = 0;
            // 
            // cbxShipment
            // 
            this.cbxShipment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxShipment.Location = new System.Drawing.Point(172, 8);
            this.cbxShipment.Name = "cbxShipment";
            this.cbxShipment.Size = new System.Drawing.Size(144, 21);
            this.cbxShipment.TabIndex = 4;
            this.cbxShipment.SelectedIndexChanged += new System.EventHandler(this.cbxShipment_SelectedIndexChanged);
            this.cbxShipment.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtShipmentNumber_KeyDown);
            // 
            // linkOption
            // 
            this.linkOption.AutoSize = true;
            this.linkOption.Location = new System.Drawing.Point(5, 11);
            this.linkOption.Name = "linkOption";
            this.linkOption.Size = new System.Drawing.Size(162, 13);
            this.linkOption.TabIndex = 19;
            this.linkOption.TabStop = true;
            this.linkOption.Text = "Search for Shipment with status :";
            this.toolTipShip.SetToolTip(this.linkOption, "Click here for Search Option");
            this.linkOption.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkOption_LinkClicked);
            // 
            // lblStatus
            // 
            this.lblStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblStatus.AutoSize = true;
            this.lblStatus.Location = new System.Drawing.Point(8, 12);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(162, 13);
            this.lblStatus.TabIndex = 18;
            this.lblStatus.Text = "Search for Shipment with status :";
            this.lblStatus.Visible = false;
            // 
            // gbxSearchOption
            // 
            this.gbxSearchOption.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbxSearchOption.BackColor = System.Drawing.Color.Transparent;
            this.gbxSearchOption.Controls.Add(this.chkInTransit);
            this.gbxSearchOption.Controls.Add(this.cboShippingBranch);
            this.gbxSearchOption.Controls.Add(this.chkShippingBranch);
            this.gbxSearchOption.Controls.Add(this.txtShipmentLoadDate);
            this.gbxSearchOption.Controls.Add(this.cbxShipmentLoadDate);
            this.gbxSearchOption.Controls.Add(this.txtShipmentName);
            this.gbxSearchOption.Controls.Add(this.cbxShipmentName);
            this.gbxSearchOption.Controls.Add(this.txtShipmentNumber);
            this.gbxSearchOption.Controls.Add(this.cbxShipmentNumber);
            this.gbxSearchOption.Enabled = false;
            this.gbxSearchOption.Location = new System.Drawing.Point(8, 32);
            this.gbxSearchOption.Name = "gbxSearchOption";
            this.gbxSearchOption.Size = new System.Drawing.Size(584, 134);
            this.gbxSearchOption.TabIndex = 17;
            this.gbxSearchOption.TabStop = false;
            this.gbxSearchOption.Text = "Search Options";
            this.gbxSearchOption.Visible = false;
            // 
            // chkInTransit
            // 
            this.chkInTransit.AutoSize = true;
            this.chkInTransit.Location = new System.Drawing.Point(16, 111);
            this.chkInTransit.Name = "chkInTransit";
            this.chkInTransit.Size = new System.Drawing.Size(194, 17);
            this.chkInTransit.TabIndex = 23;
            this.chkInTransit.Text = "Show \'In Transit\' Internal Shipments";
            this.chkInTransit.UseVisualStyleBackColor = true;
            // 
            // cboShippingBranch
            // 
            this.cboShippingBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboShippingBranch.Enabled = false;
            this.cboShippingBranch.FormattingEnabled = true;
            this.cboShippingBranch.Location = new System.Drawing.Point(126, 87);
            this.cboShippingBranch.Name = "cboShippingBranch";
            this.cboShippingBranch.Size = new System.Drawing.Size(200, 21);
            this.cboShippingBranch.TabIndex = 22;
            // 
            // chkShippingBranch
            // 
            this.chkShippingBranch.AutoSize = true;
            this.chkShippingBranch.Location = new System.Drawing.Point(16, 89);
            this.chkShippingBranch.Name = "chkShippingBranch";
            this.chkShippingBranch.Size = new System.Drawing.Size(104, 17);
            this.chkShippingBranch.TabIndex = 21;
            this.chkShippingBranch.Text = "Shipping Branch";
            this.chkShippingBranch.UseVisualStyleBackColor = true;
            this.chkShippingBranch.CheckedChanged += new System.EventHandler(this.chkShippingBranch_CheckedChanged);
            // 
            // txtShipmentLoadDate
            // 
            this.txtShipmentLoadDate.Enabled = false;
            this.txtShipmentLoadDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.txtShipmentLoadDate.Location = new System.Drawing.Point(126, 62);
            this.txtShipmentLoadDate.Name = "txtShipmentLoadDate";
            this.txtShipmentLoadDate.Size = new System.Drawing.Size(200, 20);
            this.txtShipmentLoadDate.TabIndex = 18;
            this.txtShipmentLoadDate.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtShipmentNumber_KeyDown);
            // 
            // cbxShipmentLoadDate
            // 
            this.cbxShipmentLoadDate.Location = new System.Drawing.Point(16, 63);
            this.cbxShipmentLoadDate.Name = "cbxShipmentLoadDate";
            this.cbxShipmentLoadDate.Size = new System.Drawing.Size(89, 20);
            this.cbxShipmentLoadDate.TabIndex = 4;
            this.cbxShipmentLoadDate.Text = "Load Date";
            this.cbxShipmentLoadDate.CheckedChanged += new System.EventHandler(this.cbxShipmentLoadDate_CheckedChanged);
            // 
            // txtShipmentName
            // 
            this.txtShipmentName.Enabled = false;
            this.txtShipmentName.Location = new System.Drawing.Point(126, 38);
            this.txtShipmentName.Name = "txtShipmentName";
            this.txtShipmentName.Size = new System.Drawing.Size(200, 20);
            this.txtShipmentName.TabIndex = 3;
            this.txtShipmentName.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtShipmentNumber_KeyDown);
            // 
            // cbxShipmentName
            // 
            this.cbxShipmentName.Location = new System.Drawing.Point(16, 38);
            this.cbxShipmentName.Name = "cbxShipmentName";
            this.cbxShipmentName.Size = new System.Drawing.Size(88, 20);
            this.cbxShipmentName.TabIndex = 2;
            this.cbxShipmentName.Text = "Name";
            this.cbxShipmentName.CheckedChanged += new System.EventHandler(this.cbxShipmentName_CheckedChanged);
            // 
            // txtShipmentNumber
            // 
            this.txtShipmentNumber.Enabled = false;
            this.txtShipmentNumber.Location = new System.Drawing.Point(126, 15);
            this.txtShipmentNumber.Name = "txtShipmentNumber";
            this.txtShipmentNumber.Size = new System.Drawing.Size(200, 20);
            this.txtShipmentNumber.TabIndex = 1;
            this.txtShipmentNumber.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtShipmentNumber_KeyDown);
            // 
            // cbxShipmentNumber
            // 
            this.cbxShipmentNumber.Location = new System.Drawing.Point(16, 16);
            this.cbxShipmentNumber.Name = "cbxShipmentNumber";
            this.cbxShipmentNumber.Size = new System.Drawing.Size(88, 20);
            this.cbxShipmentNumber.TabIndex = 0;
            this.cbxShipmentNumber.Text = "Number";
            this.cbxShipmentNumber.CheckedChanged += new System.EventHandler(this.cbxShipmentNumber_CheckedChanged);
            // 
            // btnSearch
            // 
            this.btnSearch.Location = new System.Drawing.Point(324, 8);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(75, 23);
            this.btnSearch.TabIndex = 5;
            this.btnSearch.Text = "Search Now";
            this.btnSearch.UseVisualStyleBackColor = false;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "XPWarning.ico");
            // 
            // splitter1
            // 
            this.splitter1.Location = new System.Drawing.Point(600, 25);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(3, 436);
            this.splitter1.TabIndex = 2;
            this.splitter1.TabStop = false;
            // 
            // panel2
            // 
            this.panel2.AutoScroll = true;
            this.panel2.Controls.Add(this.addEditShipmentControl1);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(603, 25);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(697, 436);
            this.panel2.TabIndex = 3;
            // 
            // addEditShipmentControl1
            // 
            this.addEditShipmentControl1.AutoScroll = true;
            this.addEditShipmentControl1.AutoScrollMinSize = new System.Drawing.Size(0, 200);
            this.addEditShipmentControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.addEditShipmentControl1.Location = new System.Drawing.Point(0, 0);
            this.addEditShipmentControl1.Name = "addEditShipmentControl1";
            this.addEditShipmentControl1.Size = new System.Drawing.Size(697, 436);
            this.addEditShipmentControl1.TabIndex = 0;
            // 
            // AdvancedShippingControl
            // 
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.splitter1);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.ToolStrip1);
            this.Name = "AdvancedShippingControl";
            this.Size = new System.Drawing.Size(1300, 461);
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvShipments)).EndInit();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.gbxSearchOption.ResumeLayout(false);
            this.gbxSearchOption.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

        /// <summary>
        /// Prints the Exception Report for the shipment passed by the summary pane.
        /// </summary>
        private void OnPrintExceptionReport(Shipment shipment)
        {
            PrintExceptionReport(shipment);
        }
        /// <summary>
        /// Saves the group order only after the summary pane accepts its input; a lock violation is
        /// shown rather than thrown.
        /// </summary>
        private void OnSaveWorkOrderGroupOrdering(Shipment shipment)
        {
            if (addEditShipmentControl1.SaveInput())
            {
                try
                {
                    m_oDataAccess.AddSmartShipment(shipment);
                }
                catch (LockViolationException ex)
                {
                    ZALDETIA.SchedulerNET.ExceptionHandler.ShowException(ex);
                }
            }
        }

        /// <summary>
        /// Tests whether a shipment is over capacity and, for a row index other than -1, sets or
        /// clears that row's warning icon and tooltip. A shipment counts only when the warning is
        /// configured and either its OverCapacity flag is set or its used area exceeds a positive
        /// area capacity. For example, 120 used of 100 counts, while a capacity of 0 skips the area
        /// test.
        /// </summary>
        private bool ShipmentOverCapacity(int index, Shipment oShipment)
        {
            if(m_oConfig.ShipmentOverCapacity)
            {
                if (oShipment.OverCapacity || 
                    (oShipment.ActualTrailerAreaCapacity > oShipment.TrailerAreaCapacity &&
                    oShipment.TrailerAreaCapacity > 0))
                {
                    if (index != -1)
                    {
                        this.dgvShipments.Rows[index].Cells["chOverCapacity"].Value =
                            new Bitmap(Resources.XPWarning, 16, 16);
                        this.dgvShipments.Rows[index].Cells["chOverCapacity"].ToolTipText =
                            "Shipment is over capacity";
                    }
                    return true;
                }
            }
            // Within capacity, or with the warning switched off, the row's icon is cleared.
            if (index != -1)
            {
                this.dgvShipments.Rows[index].Cells["chOverCapacity"].Value = null;
                this.dgvShipments.Rows[index].Cells["chOverCapacity"].ToolTipText =
                    "Shipment is within capacity";
            }
            return false;
        }
        

        #region helper methods


        /// <summary>
        /// Reloads the selected shipment from the database and shows it in its row and in the
        /// summary pane. With no selection, the row reference is cleared and the pane receives
        /// null.
        /// </summary>
        public void RefreshShipmentSummary()
        {
            if (dgvShipments.SelectedRows.Count > 0)
            {
                Shipment shipment = (Shipment)dgvShipments.SelectedRows[0].Tag;
                if (shipment != null)
                {
                    // The Tag can be older than the database, so the shipment is read again for
                    // the current view.
                    shipment = m_oDataAccess.GetShipment(shipment.ID, CurrentView, false);
                    m_oSelectedRow = dgvShipments.SelectedRows[0];
                    PopulateShipment(shipment);
                    // Sets the icon again from the reloaded shipment.
                    this.ShipmentOverCapacity(m_oSelectedRow.Index, shipment);
                    addEditShipmentControl1.RefreshControls(shipment, true, false, false, true);
                }
            }
            else
            {
                m_oSelectedRow = null;
                addEditShipmentControl1.RefreshControls(null, true, false, false, true);
            }
        }
        /// <summary>
        /// Binds the user's parent branches to the combo. When the user has a default branch, it is
        /// selected and copied into m_sSelectedShippingBranchID; otherwise the combo is cleared and
        /// the no-branch value is used.
        /// </summary>
        private void PopulateShippingBranches()
        {
            DataSet ds = m_oDataAccess.GetUserParentBranches(m_clsAppObject.User.UserID);

            cboShippingBranch.DataSource = ds.Tables[0];
            cboShippingBranch.DisplayMember = "Name";
            cboShippingBranch.ValueMember = "BranchID";
            if (m_clsAppObject.User.ParentBranchDefault != null)
            {
                cboShippingBranch.SelectedValue = m_clsAppObject.User.ParentBranchDefault;
                m_sSelectedShippingBranchID = cboShippingBranch.SelectedValue.ToString();
            }
            else
            {
                cboShippingBranch.SelectedIndex = -1;
                if (m_oConfig.UseFENMEROSchema)
                {
                    m_sSelectedShippingBranchID = "0";
                }
                else
                {
                    m_sSelectedShippingBranchID = System.Guid.Empty.ToString();
                }
            }
            // Attached only after the initial binding and selection, so those changes do not raise
            // the handler.
            cboShippingBranch.SelectedIndexChanged += new EventHandler(cboShippingBranch_SelectedIndexChanged);
        }

        /// <summary>
        /// Sends the shipment record to the target machine's sync queue over a FENMERO connection with
        /// a record lock. Failures are shown and not rethrown, so the local status change made
        /// before this call stays in place. The connection is closed in every case.
        /// </summary>
        public void MultiSiteSyncShipment(string sShipmentID, string sSourceMachineID, string sTargetMachineID)
        {
            SqlConnection outputConnection = null;
            try
            {
                outputConnection = new SqlConnection(m_oConfig.FENMEROConnectionString);
                outputConnection.Open();
                // Sends the row of table "Shipments" keyed by "ShipmentID" to the target machine,
                // with the record locked.
                SyncQueueProcessing.SyncDataOutgoing(sSourceMachineID, sTargetMachineID, "Shipments", "ShipmentID",
                                                                 sShipmentID, outputConnection, LockOptions.Lock);
            }
            catch (Exception ex)
            {
                ErrorHandler error = new ErrorHandler(ex);
                error.ShowDialog();
                error.Dispose();
            }
            finally
            {
                if (outputConnection != null)
                {
                    outputConnection.Close();
                }
            }
        }
        #endregion 
	}
}
