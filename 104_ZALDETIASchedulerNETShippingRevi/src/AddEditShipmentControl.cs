/*
 * Adds work orders to one shipment and edits it. A tab area hosts summary, shipment-details and
 * trailer sub-controls, and a list view below shows the shipment's work order groups. Initialize
 * wires the sub-controls' events, loads the zone and method lists and fills the list from
 * m_oShipment; RefreshControls later reloads any of the four views from a new shipment object.
 * Context-menu actions, the up/down buttons and drag-and-drop change loading, drop numbers,
 * printed flags, packaging and group membership, writing through m_oDataAccess and reporting back
 * through the Dirty and OnRefreshShipment events. Several actions skip database writes or the list
 * refresh depending on whether the parent form is named AddEditShipment.
 */
namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	#region Framework Assemblies

	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.Data;
	using System.Windows.Forms;
	using System.Data.SqlClient;
	#endregion

	#region 3rd-Party Assemblies
	using TenTec.Windows.iGridLib;
	#endregion

	#region ZALDETIA Assemblies
	using ZALDETIA.ApplicationObject;
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Scheduling;
	using ZALDETIA.CommonLibrary.Quotation;
	using ZALDETIA.Errorhandler;
	using Shipment = ZALDETIA.SchedulerNET.Shipment;
	using ShipmentStatus = ZALDETIA.SchedulerNET.ShipmentStatus;
	#endregion

	#region SchedulerNET Assemblies
	#endregion

	/// <summary>
	/// Initialize must run before the control is used, because the handlers read m_oConfig and
	/// m_oDataAccess, which only Initialize sets.
	/// </summary>
	public class AddEditShipmentControl : System.Windows.Forms.UserControl
	{
		public AddEditShipmentControl()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		/// <summary>
		/// Lets PopulateListView re-invoke itself on the UI thread when it is called from another
		/// thread.
		/// </summary>
		public delegate void PopulateListViewDelegate();
		#region WinForm Controls
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.MenuItem miOrderByShipZone;
		private System.Windows.Forms.MenuItem miOrderByDropNumber;
		private System.Windows.Forms.MenuItem miOrderByBoth;

		private ShipmentSummary shipmentSummary1;
		private ShipmentDetails shipmentDetails1;
		private ShipmentTrailer shipmentTrailer1;
        private ContextMenuStrip contextMenu2;
        private ToolStripMenuItem miQtyLoaded;
        private ToolStripMenuItem miReset;
        private ToolStripMenuItem miDropNumber;
        private Panel panellower_right;
        private Button btnDown;
        private Button btnUp;
        private ListView lvWorkOrderGroups;
        private ColumnHeader chWONum;
        private ColumnHeader chSONum;
        private ColumnHeader chQtyLoaded;
        private ColumnHeader chQty;
        private ColumnHeader chWindowCount;
        private ColumnHeader chShippingName;
        private ColumnHeader chCity;
        private ColumnHeader chState;
        private ColumnHeader chShipZone;
        private ColumnHeader chDropNum;
        private ColumnHeader chShippingMethod;
        private ColumnHeader chContainerCode;
		private ColumnHeader chManifestPrinted;
		private ColumnHeader chPackingSlipPrinted;
		private ToolStripMenuItem miSetManifestPrinted;
		private ToolStripMenuItem miSetPackingSlipPrinted;
        private ColumnHeader chAddress1;
        private ColumnHeader chAddress2;
        private ColumnHeader chAddress3;
		private ToolStripMenuItem miLoadAll;
		private ToolStripMenuItem miPackagingType;
        private ColumnHeader chTotalPackagingWeight;
        private ColumnHeader chPackagingType;
		private ColumnHeader ETAColumnHeader;
		private TabControl tabShipment;
		private TabPage tpSummary;
		private TabPage tpShipment;
		private TabPage tpTrailer;
        private ColumnHeader chLineNumber;
        private ColumnHeader chStatus;
        private ToolStripSeparator miDash;
        private ToolStripMenuItem splitAssembliesToolStripMenuItem;
        private SplitContainer splitContainer1;
		#endregion

		#region Constants
		/// <summary>
		/// Column indices of the full 22-column layout built in InitializeComponent. When
		/// DealerSystem removes the window-count column, displayed indices at or after
		/// WINDOW_COUNT_COL are one lower than these constants, and lvWorkOrderGroups_ColumnClick
		/// allows for that.
		/// </summary>
		private const int WO_NUMBER_COL = 0;
		private const int SO_NUMBER_COL = 1;
		private const int LI_NUMBER_COL = 2;
		private const int STATUS_COL = 3;
		private const int QTY_LOADED_COL = 4;
		private const int QTY_COL = 5;
		private const int WINDOW_COUNT_COL = 6;
		private const int CUSTOMER_COL = 7;
		private const int ADDRESS1_COL = 8;
		private const int ADDRESS2_COL = 9;
		private const int ADDRESS3_COL = 10;
		private const int CITY_COL = 11;
		private const int STATE_COL = 12;
		private const int SHIP_ZONE_COL = 13;
		private const int DROP_NUMBER_COL = 14;
		private const int SHIPPING_METHOD_COL = 15;
		private const int CONTAINER_CODE_COL = 16;
		private const int MANIFESTPRINTED_COL = 17;
		private const int PACKINGSLIPPRINTED_COL = 18;
		private const int TTLPACKAGINGWEIGHT_COL = 19;
		private const int PACKAGINGTYPE_COL = 20;
		private const int SHIPPING_ETA_COL = 21;
		/// <summary>
		/// True when the shipment is Shipped and the configuration forbids removing work orders
		/// after close. It is recomputed in Initialize, in lvWorkOrderGroups_ItemDrag and in
		/// contextMenu2_Popup just before it is read.
		/// </summary>
		private bool ShipmentStatusShipped = false;
		#endregion

		#region Member Variables
		private clsApplicationObject m_clsAppObject;
		/// <summary>
		/// Per-user rights filled in by SetUserSecurity. Each starts false, so the matching menu
		/// items stay disabled until the rights are read.
		/// </summary>
		private bool m_bDropNumber;
        private bool m_bQtyLoaded;
        private bool m_bReset;
        /// <summary>
        /// Gates both dropping work orders into this list and dragging groups out of it.
        /// </summary>
        private bool m_bDragDrop;
		private bool m_bSetPrinted;
        private bool m_bQtyLoadedAll;
		private bool m_bPackagingType;
		private int m_WindowCount;

		private BaseDataAccess m_oDataAccess = null;

		private SchedulerConfiguration m_oConfig = null;
		private ShippingZoneList m_alShippingZones = null;
		private ShippingMethodList m_alShippingMethods = null;
		private Shipment m_oShipment = null;

		private bool m_bIsEdit;
		/// <summary>
		/// Last value reported by the details control's TrailerNeeded event. Initialize resets it
		/// to true before wiring that event.
		/// </summary>
		private bool m_bTrailerNeeded = true;
		#endregion

		#region Shipping Event Handler
		public event ShippingEventHandler5 RefreshRemovedWorkOrderGroup;
        public event ShippingEventHandler Dirty;
        public event ShippingEventHandler4 SaveWorkOrderGroupOrdering;
        public event ShippingEventHandler4 PrintExceptionReport;
        public event ShippingEventHandler5 OnRefreshListShip;
        /// <summary>
        /// Calls here pass, in order: the shipment ID, the UpdateShipmentStatus result (or -1), a
        /// window count (or -1), a second shipment ID (or 0), that shipment's status result (or
        /// -1), and -1.
        /// </summary>
        public event ShippingEventHandler6 OnRefreshShipment;
		#endregion

		#region Member Variables For List View
		/// <summary>
		/// Sort state for column clicks: the last clicked displayed column and its direction. A
		/// second click on the same column flips the direction.
		/// </summary>
		private int m_iColumn;
		private System.Windows.Forms.SortOrder m_eSortOrder;
		/// <summary>
		/// Value type per column, indexed by the full-layout constants, handed to
		/// ListViewItemComparer so each column sorts as text, number or line-item order.
		/// </summary>
		private System.Type[] m_oTypes;
		#endregion

		#region Dispose
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Public Property
		/// <summary>
		/// Returns the current shipment object. RefreshControls replaces it, and so can the ref
		/// AddWorkOrders call in OnAddWorkOrders.
		/// </summary>
		public Shipment ShipmentObj
		{
			get { return m_oShipment; }
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Stores the shared services and the shipment, then builds and fills the list and
		/// initializes the three sub-controls. isEdit goes to each sub-control. FromForm set to
		/// true removes the list's context menu entirely. Handlers are attached on every call, so a
		/// second Initialize on the same instance would deliver each event twice.
		/// </summary>
		public void Initialize( clsApplicationObject ClsAppObject, BaseDataAccess dataAccess,
			SchedulerConfiguration config, Shipment shipment, bool isEdit,bool FromForm)
		{
			m_clsAppObject = ClsAppObject;
			m_oDataAccess = dataAccess;
			m_oConfig = config;
			m_oShipment = shipment;
			m_bIsEdit = isEdit;
			m_bTrailerNeeded = true;

			// Get Shipping Zones
			m_alShippingZones = m_oDataAccess.GetShippingZones();

			// Get Shipping Methods
			m_alShippingMethods = m_oDataAccess.GetShippingMethods();

			// Initialize ListView Properties
			InitializeListView();

			// Populate ListView
			PopulateListView();

			ShipmentStatusShipped = false;

			// With this lock set, the details and trailer sub-controls are disabled below and the
			// context menu is cut down to the two reset-printed items.
			if (!m_oConfig.CanRemoveWorkOrderOnShipmentClose
				&& m_oShipment != null
				&& m_oShipment.Status == ShipmentStatus.Shipped)
			{
				ShipmentStatusShipped = true;
			}

			// Initialize Summary Control
			shipmentSummary1.Initialize(shipment, isEdit);
			shipmentSummary1.PrintExceptionReport += new ShippingEventHandler(OnPrintExceptionReport);
			shipmentDetails1.Dirty += new ShippingEventHandler(OnDirty);
			// TrailerNeeded is wired before shipmentDetails1.Initialize. If the details control
			// raises it while initializing, m_bTrailerNeeded holds that answer before the trailer
			// is set up.
			shipmentDetails1.TrailerNeeded +=new ShippingTrailerEventHandler(OnShippingMethodChanged);
			
			// Initialize Shipment Control
			shipmentDetails1.Initialize(m_clsAppObject, shipment, isEdit, m_oDataAccess, m_oConfig);
			shipmentDetails1.OverrideShipMethod += new ShippingEventHandler2(OnOverrideShipMethod);
			shipmentDetails1.OverrideShipZone += new ShippingEventHandler2(OnOverrideShipZone);
			shipmentDetails1.OverrideTrackingNumber += new ShippingEventHandler2(OnOverrideTrackingNumber);
			shipmentDetails1.AddWorkOrders += new ShippingEventHandler3(OnAddWorkOrders);
			if (ShipmentStatusShipped)
			{
				shipmentDetails1.Enabled = false;
			}

			// Initialize Trailer Control
			shipmentTrailer1.Dirty += new ShippingEventHandler(OnDirty);
			shipmentTrailer1.RefreshData += new ShippingEventHandler(OnRefreshData);
			shipmentTrailer1.Initialize(shipment, isEdit, m_oDataAccess);
			// The trailer starts as needed unless the details control's TrailerNeeded event has
			// decided otherwise.
			shipmentTrailer1.SetIsTrailerNeeded(m_bTrailerNeeded);
			if (ShipmentStatusShipped)
			{
				shipmentTrailer1.Enabled = false;
			}

			// Set Security on Controls
			SetUserSecurity();

			// A null ContextMenuStrip means right-clicking the list shows no menu at all.
			if (FromForm)
				lvWorkOrderGroups.ContextMenuStrip = null;
			else
				lvWorkOrderGroups.ContextMenuStrip = contextMenu2;

					// This visibility is only a starting value; contextMenu2_Popup sets it again
					// for each selection.
					splitAssembliesToolStripMenuItem.Visible = m_oConfig.AllowSplitAssemblies;


		}
		/// <summary>
		/// Applies the current flags to the menu items, reads this user's rights, then applies them
		/// again. Without an application object the flags keep their previous values, which are all
		/// false on the first call.
		/// </summary>
		private void SetUserSecurity()
		{
			SetSecurityToControl();

			if (m_clsAppObject != null)
			{
				//MPShpDropNumber
				m_bDropNumber = BaseDataAccess.GetUserSecurity(m_clsAppObject.User,"MPShpDropNumber");
				//MPShpLoadQty
				m_bQtyLoaded = BaseDataAccess.GetUserSecurity(m_clsAppObject.User,"MPShpLoadQty");
				m_bReset = BaseDataAccess.GetUserSecurity(m_clsAppObject.User,"MPShpResetQty");
                // Either the add-shipment or the edit-shipment right allows dragging.
                m_bDragDrop = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpAddShip") ||
                              BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpEditShip");
				m_bSetPrinted = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpSetPrinted");
                m_bQtyLoadedAll = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpLoadAllQty");
				m_bPackagingType = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpPackagingType");

			}
			SetSecurityToControl();
		}
		/// <summary>
		/// Sets only Enabled. Visibility is decided each time the menu opens, and
		/// contextMenu2_Popup also changes Enabled on the two reset-printed items.
		/// </summary>
		private void SetSecurityToControl()
		{
			//MPShpDropNumber
			miDropNumber.Enabled = m_bDropNumber;
            //MPShpLoadQty
			miQtyLoaded.Enabled = m_bQtyLoaded;
			miReset.Enabled = m_bReset;
			miSetManifestPrinted.Enabled = m_bSetPrinted;
			miSetPackingSlipPrinted.Enabled = m_bSetPrinted;
            miLoadAll.Enabled = m_bQtyLoadedAll;
			miPackagingType.Enabled = m_bPackagingType;
		}
		/// <summary>
		/// Refreshes all four views from the given shipment.
		/// </summary>
		public void RefreshControls(Shipment shipment)
		{
			RefreshControls(shipment, true, true, true, true);
		}
		/// <summary>
		/// Stores the shipment even when every flag is false, so later handlers act on the new
		/// object.
		/// </summary>
		public void RefreshControls(Shipment shipment, bool summaryView, bool shipmentView, bool trailerView, bool workOrderView)
		{
			m_oShipment = shipment;
			if (summaryView)
			{
				shipmentSummary1.RefreshControl(m_oShipment);
			}
			if (shipmentView)
			{
				shipmentDetails1.RefreshControl(m_oShipment);
			}

			if (trailerView)
			{
				shipmentTrailer1.RefreshControl(m_oShipment);
			}

			if (workOrderView)
			{
				PopulateListView();
			}
		}
		/// <summary>
		/// Removes the details and trailer tabs by name and shrinks the top pane to 150 pixels,
		/// leaving only the summary tab.
		/// </summary>
		public void ShowSummaryViewOnly()
		{
			tabShipment.TabPages.RemoveByKey("tpTrailer");
			tabShipment.TabPages.RemoveByKey("tpShipment");
		    this.splitContainer1.Panel1MinSize = 150;
		    this.splitContainer1.SplitterDistance = 150;
		}

		/// <summary>
		/// Removes the summary tab and sizes the top pane for the details tab. For example, with
		/// both branch filtering and internal shipments on, the minimum height is 300 + 25 + 75 =
		/// 400.
		/// </summary>
		public void HideSummaryViewOnly()
		{
			tabShipment.TabPages.RemoveByKey("tpSummary");
			this.splitContainer1.SplitterDistance = 295;
		    this.splitContainer1.Panel1MinSize = 300;
            if (m_oConfig.BranchFiltering)
            {
                this.splitContainer1.Panel1MinSize += 25;
            }
            if (m_oConfig.InternalShipments)
            {
                this.splitContainer1.Panel1MinSize += 75;
            }
		}

		/// <summary>
		/// The list order and the trailer are always saved. The details are saved only if both of
		/// those succeeded, but ShipmentNumber is copied from the details control whatever the
		/// result.
		/// </summary>
		public bool SaveInputs()
		{
			bool bResult = true;

			bResult &= SaveInput();
			bResult &= shipmentTrailer1.SaveInput();
			if (bResult)
			{
				bResult &= shipmentDetails1.SaveInput();
			}
			m_oShipment.ShipmentNumber = shipmentDetails1.NewShipmentNumber;

			return bResult;
		}
		/// <summary>
		/// Writes each row's position into its group's Ordering, then asks the group list to sort
		/// itself. It always returns true.
		/// </summary>
		public bool SaveInput()
		{
			bool bResult = false;

			SaveWOGroupOrdering();
			m_oShipment.WorkOrderGroups.SortMe();

			bResult = true;

			return bResult;
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Resets sorting to column 0 ascending, fills the type table and removes optional columns.
		/// </summary>
		private void InitializeListView()
		{
			m_iColumn = 0;
			m_eSortOrder = System.Windows.Forms.SortOrder.Ascending;
			// The SO number and line number columns get LineItemMasterComparer as their type
			// marker rather than a value type.
			m_oTypes = new Type[22];
			m_oTypes[WO_NUMBER_COL]				= typeof(string);
            m_oTypes[SO_NUMBER_COL]             = typeof(LineItemMasterComparer);
            m_oTypes[LI_NUMBER_COL]             = typeof(LineItemMasterComparer);// #120
			m_oTypes[STATUS_COL]				= typeof(string);
            m_oTypes[QTY_LOADED_COL]            = typeof(double);// #120
			m_oTypes[QTY_COL]					= typeof(double);
			m_oTypes[WINDOW_COUNT_COL]			= typeof(double);
			m_oTypes[CUSTOMER_COL]				= typeof(string);
			m_oTypes[CITY_COL]					= typeof(string);
			m_oTypes[STATE_COL]					= typeof(string);
			m_oTypes[SHIP_ZONE_COL]				= typeof(string);
			m_oTypes[DROP_NUMBER_COL]			= typeof(double);
			m_oTypes[SHIPPING_METHOD_COL]		= typeof(string);
			m_oTypes[CONTAINER_CODE_COL]		= typeof(string);
			m_oTypes[MANIFESTPRINTED_COL]		= typeof(string);
			m_oTypes[PACKINGSLIPPRINTED_COL]	= typeof(string);
			m_oTypes[ADDRESS1_COL]				= typeof(string);
			m_oTypes[ADDRESS2_COL]				= typeof(string);
			m_oTypes[ADDRESS3_COL]				= typeof(string);
            m_oTypes[TTLPACKAGINGWEIGHT_COL]    = typeof(double);// #120
			m_oTypes[PACKAGINGTYPE_COL]			= typeof(string);
            m_oTypes[SHIPPING_ETA_COL]			= typeof(string);

			// The ETA column is kept if either the ETA module or the FENMERO schema is on;
			// PopulateListView adds the ETA subitem under the same test.
			if (!m_oConfig.ShippingETAModule && !m_oConfig.UseFENMEROSchema)
				lvWorkOrderGroups.Columns.Remove(this.ETAColumnHeader);

			// Dealer systems have no window-count column, which shifts every later column left by
			// one.
			if (m_oConfig.DealerSystem)
				lvWorkOrderGroups.Columns.Remove(this.chWindowCount);

			lvWorkOrderGroups.BeginUpdate();
			lvWorkOrderGroups.Items.Clear();
			lvWorkOrderGroups.EndUpdate();
		}
		/// <summary>
		/// When a group is passed in, the shipment's group with the same ID is first replaced by
		/// it, so the rebuilt row shows that object. The whole list is then rebuilt from
		/// m_oShipment.WorkOrderGroups.
		/// </summary>
		private void PopulateListView(WorkOrderGroup oWorkOrderGroup)
		{
			//Update the WOGroup
			if (oWorkOrderGroup != null && m_oShipment.WorkOrderGroups.Count > 0)
			{
				for (int i=0; i<m_oShipment.WorkOrderGroups.Count; i++)
				{
					WorkOrderGroup oWOGroup = m_oShipment.WorkOrderGroups[i];

					if (oWOGroup.ID == oWorkOrderGroup.ID)
					{
						m_oShipment.WorkOrderGroups[i] = oWorkOrderGroup;
						break;
					}
				}
			}
			// A null shipment just leaves the list empty.
			if(m_oShipment == null)
			{
				lvWorkOrderGroups.BeginUpdate();
				lvWorkOrderGroups.Items.Clear();
				lvWorkOrderGroups.EndUpdate();
				return;
			}
			lvWorkOrderGroups.BeginUpdate();
			lvWorkOrderGroups.Items.Clear();

			if(m_oShipment.WorkOrderGroups.Count > 0)
			{

				for (int nGroup = 0; nGroup < m_oShipment.WorkOrderGroups.Count; nGroup++)
				{
					WorkOrderGroup oWOGroup = m_oShipment.WorkOrderGroups[nGroup];
					// Keeps only the text before the first space. For example, "1234 A" becomes
					// "1234". After Trim, a space can't be at index 0, so any space found splits
					// the string.
					string strWONoFinal = oWOGroup.WorkOrderGroupNumber.Trim();
					int i = strWONoFinal.IndexOf(" ");
					if(i > 0)
					{
						strWONoFinal = strWONoFinal.Substring(0,i);
						strWONoFinal = strWONoFinal.Trim();
					}
					
					ListViewItem lvItem = new ListViewItem(strWONoFinal);
					lvItem.SubItems.Add(oWOGroup.SalesOrderNumber);
                    lvItem.SubItems.Add(oWOGroup.LineNumber);// #120
					lvItem.SubItems.Add(oWOGroup.ManufacturingStatus.ToString());
					lvItem.SubItems.Add(oWOGroup.QuantityLoaded.ToString());
					lvItem.SubItems.Add(oWOGroup.Quantity.ToString());
					// Skipped in dealer mode to keep the subitems aligned with the columns after
					// chWindowCount was removed.
					if(!m_oConfig.DealerSystem)
						lvItem.SubItems.Add(oWOGroup.TotalWindowCount.ToString());
					lvItem.SubItems.Add(oWOGroup.ShippingName);
					lvItem.SubItems.Add(oWOGroup.ShipAddress1);
					lvItem.SubItems.Add(oWOGroup.ShipAddress2);
					lvItem.SubItems.Add(oWOGroup.ShipAddress3);
					lvItem.SubItems.Add(oWOGroup.ShippingCity);
					lvItem.SubItems.Add(oWOGroup.ShippingState);
					lvItem.SubItems.Add(oWOGroup.ShippingZone2);
					lvItem.SubItems.Add(oWOGroup.DropNumber.ToString());
					lvItem.SubItems.Add(oWOGroup.ShippingMethod.ToString());
					lvItem.SubItems.Add(oWOGroup.ContainerCode.ToString());
					lvItem.SubItems.Add(oWOGroup.ManifestPrinted ? "Yes" : "No");
					lvItem.SubItems.Add(oWOGroup.PackingSlipPrinted ? "Yes" : "No");
                    // When work orders are loaded, the weight comes from the first one: Quantity 3
                    // with PackagingWeight 2.5 shows "7.5". Otherwise the group's own weight and
                    // name are used.
                    if (oWOGroup.WorkOrders.Count != 0)
                    {
                        lvItem.SubItems.Add(Convert.ToString(oWOGroup.Quantity * (oWOGroup.WorkOrders[0].PackagingWeight)));
						lvItem.SubItems.Add(oWOGroup.WorkOrders[0].PackagingName.ToString());
                    }
                    else
                    {
                        lvItem.SubItems.Add(Convert.ToString(oWOGroup.Quantity * oWOGroup.PackagingWeight));
						lvItem.SubItems.Add(oWOGroup.PackagingName.ToString());
                    }
					if (m_oConfig.ShippingETAModule || m_oConfig.UseFENMEROSchema)
						lvItem.SubItems.Add(Convert.ToString(oWOGroup.ShippingETA));

					// Ordering is reset to the row position on every rebuild. Tag holds the group
					// object itself, so the menu handlers change the shipment's groups directly.
					oWOGroup.Ordering = nGroup;
					lvItem.Tag = oWOGroup;

					lvWorkOrderGroups.Items.Add(lvItem);

				}
			}

			lvWorkOrderGroups.EndUpdate();
		}
		/// <summary>
		/// Invoke blocks until the UI thread has run the rebuild, so callers on other threads see
		/// the list filled when this returns.
		/// </summary>
		private void PopulateListView()
		{
			if(this.InvokeRequired)
			{
				PopulateListViewDelegate oRefreshList = new PopulateListViewDelegate(PopulateListView);
				this.Invoke(oRefreshList);
				return;
			}
			PopulateListView(null);
		}
		/// <summary>
		/// Copies the current display order, including any column sort, into each group's Ordering.
		/// </summary>
		private void SaveWOGroupOrdering()
		{
			for (int nItem = 0; nItem < lvWorkOrderGroups.Items.Count; nItem++)
			{
				ListViewItem lvItem = lvWorkOrderGroups.Items[nItem];
				WorkOrderGroup oWorkOrderGroup = (WorkOrderGroup) lvItem.Tag;
				oWorkOrderGroup.Ordering = nItem;
			}
		}
		/// <summary>
		/// Returns the Tag objects of the selected rows in selection order, or an empty list when
		/// nothing is selected.
		/// </summary>
		private WorkOrderGroupList GetSelectedWOGroups()
		{
			WorkOrderGroupList alWorkOrderGroups = new WorkOrderGroupList();

			if( lvWorkOrderGroups.SelectedItems.Count > 0 )
			{
				for (int i = 0; i < lvWorkOrderGroups.SelectedItems.Count; i++)
				{
					ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[i];
					alWorkOrderGroups.Add((WorkOrderGroup) lvItem.Tag);
				}
			}

			return alWorkOrderGroups;
		}
		/// <summary>
		/// Like GetSelectedWOGroups, but it also appends the work orders returned by
		/// GetWorkOrdersForShippingConform to each group's WorkOrders before returning it.
		/// </summary>
		private WorkOrderGroupList GetSelectedWOGroupsForItemDrags()
		{
			WorkOrderGroupList alWorkOrderGroups = new WorkOrderGroupList();

			if (lvWorkOrderGroups.SelectedItems.Count > 0)
			{
				for (int i = 0; i < lvWorkOrderGroups.SelectedItems.Count; i++)
				{
					ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[i];
					WorkOrderGroup oWOGroup = (WorkOrderGroup)lvItem.Tag;
					oWOGroup.WorkOrders.AddRange(m_oDataAccess.GetWorkOrdersForShippingConform(oWOGroup.ID));
					alWorkOrderGroups.Add(oWOGroup);
				}
			}

			return alWorkOrderGroups;
		}
		#endregion

		#region InitializeComponent
		/// <summary>
		/// Designer layout: the tab area sits in the fixed top pane of a horizontal split
		/// container, with the list view and the up/down panel in the bottom pane. The column order
		/// must match the constants and the subitem order in PopulateListView. The contextMenu2
		/// item order is what contextMenu2_Popup indexes: 0 drop number, 1 separator, 2 load, 3
		/// load all, 4 reset, 5 manifest, 6 packing slip, 7 packaging type, 8 split assemblies.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            this.tabShipment = new System.Windows.Forms.TabControl();
            this.tpSummary = new System.Windows.Forms.TabPage();
            this.shipmentSummary1 = new ZALDETIA.SchedulerNET.ShippingRevised.ShipmentSummary();
            this.tpShipment = new System.Windows.Forms.TabPage();
            this.shipmentDetails1 = new ZALDETIA.SchedulerNET.ShippingRevised.ShipmentDetails();
            this.tpTrailer = new System.Windows.Forms.TabPage();
            this.shipmentTrailer1 = new ZALDETIA.SchedulerNET.ShippingRevised.ShipmentTrailer();
            this.lvWorkOrderGroups = new System.Windows.Forms.ListView();
            this.chWONum = new System.Windows.Forms.ColumnHeader();
            this.chSONum = new System.Windows.Forms.ColumnHeader();
            this.chLineNumber = new System.Windows.Forms.ColumnHeader();
            this.chStatus = new System.Windows.Forms.ColumnHeader();
            this.chQtyLoaded = new System.Windows.Forms.ColumnHeader();
            this.chQty = new System.Windows.Forms.ColumnHeader();
            this.chWindowCount = new System.Windows.Forms.ColumnHeader();
            this.chShippingName = new System.Windows.Forms.ColumnHeader();
            this.chAddress1 = new System.Windows.Forms.ColumnHeader();
            this.chAddress2 = new System.Windows.Forms.ColumnHeader();
            this.chAddress3 = new System.Windows.Forms.ColumnHeader();
            this.chCity = new System.Windows.Forms.ColumnHeader();
            this.chState = new System.Windows.Forms.ColumnHeader();
            this.chShipZone = new System.Windows.Forms.ColumnHeader();
            this.chDropNum = new System.Windows.Forms.ColumnHeader();
            this.chShippingMethod = new System.Windows.Forms.ColumnHeader();
            this.chContainerCode = new System.Windows.Forms.ColumnHeader();
            this.chManifestPrinted = new System.Windows.Forms.ColumnHeader();
            this.chPackingSlipPrinted = new System.Windows.Forms.ColumnHeader();
            this.chTotalPackagingWeight = new System.Windows.Forms.ColumnHeader();
            this.chPackagingType = new System.Windows.Forms.ColumnHeader();
            this.ETAColumnHeader = new System.Windows.Forms.ColumnHeader();
            this.contextMenu2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miDropNumber = new System.Windows.Forms.ToolStripMenuItem();
            this.miDash = new System.Windows.Forms.ToolStripSeparator();
            this.miQtyLoaded = new System.Windows.Forms.ToolStripMenuItem();
            this.miLoadAll = new System.Windows.Forms.ToolStripMenuItem();
            this.miReset = new System.Windows.Forms.ToolStripMenuItem();
            this.miSetManifestPrinted = new System.Windows.Forms.ToolStripMenuItem();
            this.miSetPackingSlipPrinted = new System.Windows.Forms.ToolStripMenuItem();
            this.miPackagingType = new System.Windows.Forms.ToolStripMenuItem();
            this.splitAssembliesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.panellower_right = new System.Windows.Forms.Panel();
            this.btnDown = new System.Windows.Forms.Button();
            this.btnUp = new System.Windows.Forms.Button();
            this.miOrderByShipZone = new System.Windows.Forms.MenuItem();
            this.miOrderByDropNumber = new System.Windows.Forms.MenuItem();
            this.miOrderByBoth = new System.Windows.Forms.MenuItem();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.tabShipment.SuspendLayout();
            this.tpSummary.SuspendLayout();
            this.tpShipment.SuspendLayout();
            this.tpTrailer.SuspendLayout();
            this.contextMenu2.SuspendLayout();
            this.panellower_right.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabShipment
            // 
            this.tabShipment.Controls.Add(this.tpSummary);
            this.tabShipment.Controls.Add(this.tpShipment);
            this.tabShipment.Controls.Add(this.tpTrailer);
            this.tabShipment.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabShipment.Location = new System.Drawing.Point(0, 0);
            this.tabShipment.Name = "tabShipment";
            this.tabShipment.SelectedIndex = 0;
            this.tabShipment.Size = new System.Drawing.Size(683, 344);
            this.tabShipment.TabIndex = 0;
            this.tabShipment.Selecting += new System.Windows.Forms.TabControlCancelEventHandler(this.tabShipment_Selecting);
            // 
            // tpSummary
            // 
            this.tpSummary.Controls.Add(this.shipmentSummary1);
            this.tpSummary.Location = new System.Drawing.Point(4, 22);
            this.tpSummary.Name = "tpSummary";
            this.tpSummary.Padding = new System.Windows.Forms.Padding(3);
            this.tpSummary.Size = new System.Drawing.Size(675, 327);
            this.tpSummary.TabIndex = 0;
            this.tpSummary.Text = "Summary";
            this.tpSummary.UseVisualStyleBackColor = true;
            // 
            // shipmentSummary1
            // 
            this.shipmentSummary1.AutoScroll = true;
            this.shipmentSummary1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.shipmentSummary1.Location = new System.Drawing.Point(3, 3);
            this.shipmentSummary1.Name = "shipmentSummary1";
            this.shipmentSummary1.Size = new System.Drawing.Size(669, 321);
            this.shipmentSummary1.TabIndex = 1;
            // 
            // tpShipment
            // 
            this.tpShipment.Controls.Add(this.shipmentDetails1);
            this.tpShipment.Location = new System.Drawing.Point(4, 22);
            this.tpShipment.Name = "tpShipment";
            this.tpShipment.Padding = new System.Windows.Forms.Padding(3);
            this.tpShipment.Size = new System.Drawing.Size(675, 318);
            this.tpShipment.TabIndex = 1;
            this.tpShipment.Text = "Shipment";
            this.tpShipment.UseVisualStyleBackColor = true;
            // 
            // shipmentDetails1
            // 
            this.shipmentDetails1.AutoScroll = true;
            this.shipmentDetails1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.shipmentDetails1.Location = new System.Drawing.Point(3, 3);
            this.shipmentDetails1.Name = "shipmentDetails1";
            this.shipmentDetails1.Size = new System.Drawing.Size(669, 312);
            this.shipmentDetails1.TabIndex = 2;
            // 
            // tpTrailer
            // 
            this.tpTrailer.Controls.Add(this.shipmentTrailer1);
            this.tpTrailer.Location = new System.Drawing.Point(4, 22);
            this.tpTrailer.Name = "tpTrailer";
            this.tpTrailer.Padding = new System.Windows.Forms.Padding(3);
            this.tpTrailer.Size = new System.Drawing.Size(675, 327);
            this.tpTrailer.TabIndex = 2;
            this.tpTrailer.Text = "Trailer";
            this.tpTrailer.UseVisualStyleBackColor = true;
            // 
            // shipmentTrailer1
            // 
            this.shipmentTrailer1.AutoScroll = true;
            this.shipmentTrailer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.shipmentTrailer1.Location = new System.Drawing.Point(3, 3);
            this.shipmentTrailer1.Name = "shipmentTrailer1";
            this.shipmentTrailer1.Size = new System.Drawing.Size(669, 321);
            this.shipmentTrailer1.TabIndex = 3;
            // 
            // lvWorkOrderGroups
            // 
            this.lvWorkOrderGroups.AllowDrop = true;
            this.lvWorkOrderGroups.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chWONum,
            this.chSONum,
            this.chLineNumber,
            this.chStatus,
            this.chQtyLoaded,
            this.chQty,
            this.chWindowCount,
            this.chShippingName,
            this.chAddress1,
            this.chAddress2,
            this.chAddress3,
            this.chCity,
            this.chState,
            this.chShipZone,
            this.chDropNum,
            this.chShippingMethod,
            this.chContainerCode,
            this.chManifestPrinted,
            this.chPackingSlipPrinted,
            this.chTotalPackagingWeight,
            this.chPackagingType,
            this.ETAColumnHeader});
            this.lvWorkOrderGroups.ContextMenuStrip = this.contextMenu2;
            this.lvWorkOrderGroups.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvWorkOrderGroups.FullRowSelect = true;
            this.lvWorkOrderGroups.HideSelection = false;
            this.lvWorkOrderGroups.Location = new System.Drawing.Point(0, 0);
            this.lvWorkOrderGroups.Name = "lvWorkOrderGroups";
            this.lvWorkOrderGroups.Size = new System.Drawing.Size(643, 109);
            this.lvWorkOrderGroups.TabIndex = 6;
            this.lvWorkOrderGroups.UseCompatibleStateImageBehavior = false;
            this.lvWorkOrderGroups.View = System.Windows.Forms.View.Details;
            this.lvWorkOrderGroups.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvWorkOrderGroups_DragDrop);
            this.lvWorkOrderGroups.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvWorkOrderGroups_ColumnClick);
            this.lvWorkOrderGroups.DragEnter += new System.Windows.Forms.DragEventHandler(this.lvWorkOrderGroups_DragEnter);
            this.lvWorkOrderGroups.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.lvWorkOrderGroups_ItemDrag);
            // 
            // chWONum
            // 
            this.chWONum.Text = "WO#";
            this.chWONum.Width = 50;
            // 
            // chSONum
            // 
            this.chSONum.Text = "SO#";
            this.chSONum.Width = 50;
            // 
            // chLineNumber
            // 
            this.chLineNumber.Text = "Line #";
            // 
            // chStatus
            // 
            this.chStatus.Text = "Status";
            // 
            // chQtyLoaded
            // 
            this.chQtyLoaded.Text = "Qty Loaded";
            this.chQtyLoaded.Width = 70;
            // 
            // chQty
            // 
            this.chQty.Text = "Qty";
            this.chQty.Width = 50;
            // 
            // chWindowCount
            // 
            this.chWindowCount.Text = "Window Count";
            this.chWindowCount.Width = 85;
            // 
            // chShippingName
            // 
            this.chShippingName.Text = "Shipping Name";
            this.chShippingName.Width = 70;
            // 
            // chAddress1
            // 
            this.chAddress1.Text = "Address1";
            // 
            // chAddress2
            // 
            this.chAddress2.Text = "Address2";
            // 
            // chAddress3
            // 
            this.chAddress3.Text = "Address3";
            // 
            // chCity
            // 
            this.chCity.Text = "City";
            // 
            // chState
            // 
            this.chState.Text = "State";
            // 
            // chShipZone
            // 
            this.chShipZone.Text = "Ship Zone";
            this.chShipZone.Width = 80;
            // 
            // chDropNum
            // 
            this.chDropNum.Text = "Drop#";
            // 
            // chShippingMethod
            // 
            this.chShippingMethod.Text = "Shipping Method";
            this.chShippingMethod.Width = 100;
            // 
            // chContainerCode
            // 
            this.chContainerCode.Text = "Container Code";
            this.chContainerCode.Width = 100;
            // 
            // chManifestPrinted
            // 
            this.chManifestPrinted.Text = "Manifest Printed";
            this.chManifestPrinted.Width = 40;
            // 
            // chPackingSlipPrinted
            // 
            this.chPackingSlipPrinted.Text = "PackingSlip Printed";
            this.chPackingSlipPrinted.Width = 40;
            // 
            // chTotalPackagingWeight
            // 
            this.chTotalPackagingWeight.Text = "Total Packaging Weight";
            // 
            // chPackagingType
            // 
            this.chPackagingType.Text = "Packaging Type";
            // 
            // ETAColumnHeader
            // 
            this.ETAColumnHeader.Text = "ETA";
            this.ETAColumnHeader.Width = 150;
            // 
            // contextMenu2
            // 
            this.contextMenu2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miDropNumber,
            this.miDash,
            this.miQtyLoaded,
            this.miLoadAll,
            this.miReset,
            this.miSetManifestPrinted,
            this.miSetPackingSlipPrinted,
            this.miPackagingType,
            this.splitAssembliesToolStripMenuItem});
            this.contextMenu2.Name = "contextMenu2";
            this.contextMenu2.Size = new System.Drawing.Size(211, 186);
            this.contextMenu2.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenu2_Popup);
            // 
            // miDropNumber
            // 
            this.miDropNumber.Name = "miDropNumber";
            this.miDropNumber.Size = new System.Drawing.Size(210, 22);
            this.miDropNumber.Text = "Drop Number";
            this.miDropNumber.Click += new System.EventHandler(this.miDropNumber_Click);
            // 
            // miDash
            // 
            this.miDash.Name = "miDash";
            this.miDash.Size = new System.Drawing.Size(207, 6);
            // 
            // miQtyLoaded
            // 
            this.miQtyLoaded.Name = "miQtyLoaded";
            this.miQtyLoaded.Size = new System.Drawing.Size(210, 22);
            this.miQtyLoaded.Text = "Load";
            this.miQtyLoaded.Visible = false;
            this.miQtyLoaded.Click += new System.EventHandler(this.miQtyLoaded_Click);
            // 
            // miLoadAll
            // 
            this.miLoadAll.Name = "miLoadAll";
            this.miLoadAll.Size = new System.Drawing.Size(210, 22);
            this.miLoadAll.Text = "Load All";
            this.miLoadAll.Click += new System.EventHandler(this.miLoadAll_Click);
            // 
            // miReset
            // 
            this.miReset.Name = "miReset";
            this.miReset.Size = new System.Drawing.Size(210, 22);
            this.miReset.Text = "Reset";
            this.miReset.Click += new System.EventHandler(this.miReset_Click);
            // 
            // miSetManifestPrinted
            // 
            this.miSetManifestPrinted.Name = "miSetManifestPrinted";
            this.miSetManifestPrinted.Size = new System.Drawing.Size(210, 22);
            this.miSetManifestPrinted.Text = "Reset Manifest Printed";
            this.miSetManifestPrinted.Click += new System.EventHandler(this.miSetManifestPrinted_Click);
            // 
            // miSetPackingSlipPrinted
            // 
            this.miSetPackingSlipPrinted.Name = "miSetPackingSlipPrinted";
            this.miSetPackingSlipPrinted.Size = new System.Drawing.Size(210, 22);
            this.miSetPackingSlipPrinted.Text = "Reset Packing Slip Printed";
            this.miSetPackingSlipPrinted.Click += new System.EventHandler(this.miSetPackingSlipPrinted_Click);
            // 
            // miPackagingType
            // 
            this.miPackagingType.Name = "miPackagingType";
            this.miPackagingType.Size = new System.Drawing.Size(210, 22);
            this.miPackagingType.Text = "Packaging Type";
            this.miPackagingType.Click += new System.EventHandler(this.miPackagingType_Click);
            // 
            // splitAssembliesToolStripMenuItem
            // 
            this.splitAssembliesToolStripMenuItem.Name = "splitAssembliesToolStripMenuItem";
            this.splitAssembliesToolStripMenuItem.Size = new System.Drawing.Size(210, 22);
            this.splitAssembliesToolStripMenuItem.Text = "Split Assemblies...";
            this.splitAssembliesToolStripMenuItem.Click += new System.EventHandler(this.splitAssembliesToolStripMenuItem_Click);
            // 
            // panellower_right
            // 
            this.panellower_right.Controls.Add(this.btnDown);
            this.panellower_right.Controls.Add(this.btnUp);
            this.panellower_right.Dock = System.Windows.Forms.DockStyle.Right;
            this.panellower_right.Location = new System.Drawing.Point(643, 0);
            this.panellower_right.Name = "panellower_right";
            this.panellower_right.Size = new System.Drawing.Size(40, 109);
            this.panellower_right.TabIndex = 10;
            // 
            // btnDown
            // 
            this.btnDown.Location = new System.Drawing.Point(5, 49);
            this.btnDown.Name = "btnDown";
            this.btnDown.Size = new System.Drawing.Size(32, 40);
            this.btnDown.TabIndex = 9;
            this.btnDown.Text = "Dn";
            this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
            // 
            // btnUp
            // 
            this.btnUp.Location = new System.Drawing.Point(5, 3);
            this.btnUp.Name = "btnUp";
            this.btnUp.Size = new System.Drawing.Size(32, 40);
            this.btnUp.TabIndex = 8;
            this.btnUp.Text = "Up";
            this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
            // 
            // miOrderByShipZone
            // 
            this.miOrderByShipZone.Index = -1;
            this.miOrderByShipZone.Text = "Ship Zone";
            this.miOrderByShipZone.Click += new System.EventHandler(this.miOrderByShipZone_Click);
            // 
            // miOrderByDropNumber
            // 
            this.miOrderByDropNumber.Index = -1;
            this.miOrderByDropNumber.Text = "Drop#";
            this.miOrderByDropNumber.Click += new System.EventHandler(this.miOrderByDropNumber_Click);
            // 
            // miOrderByBoth
            // 
            this.miOrderByBoth.Index = -1;
            this.miOrderByBoth.Text = "Both";
            this.miOrderByBoth.Click += new System.EventHandler(this.miOrderByBoth_Click);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.AutoScroll = true;
            this.splitContainer1.Panel1.Controls.Add(this.tabShipment);
            this.splitContainer1.Panel1MinSize = 150;
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.lvWorkOrderGroups);
            this.splitContainer1.Panel2.Controls.Add(this.panellower_right);
            this.splitContainer1.Panel2MinSize = 100;
            this.splitContainer1.Size = new System.Drawing.Size(683, 457);
            this.splitContainer1.SplitterDistance = 344;
            this.splitContainer1.TabIndex = 3;
            // 
            // AddEditShipmentControl
            // 
            this.AutoScroll = true;
            this.AutoScrollMinSize = new System.Drawing.Size(0, 200);
            this.Controls.Add(this.splitContainer1);
            this.Name = "AddEditShipmentControl";
            this.Size = new System.Drawing.Size(683, 457);
            this.tabShipment.ResumeLayout(false);
            this.tpSummary.ResumeLayout(false);
            this.tpShipment.ResumeLayout(false);
            this.tpTrailer.ResumeLayout(false);
            this.contextMenu2.ResumeLayout(false);
            this.panellower_right.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

		#region Up/Down Button Events
		/// <summary>
		/// Moves only the first selected row up one place. At the top row nothing moves and Dirty
		/// isn't raised, but SaveWorkOrderGroupOrdering still fires.
		/// </summary>
		private void btnUp_Click(object sender, System.EventArgs e)
		{
			if( lvWorkOrderGroups.SelectedItems.Count > 0 )
			{
				ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[0];

				int iOrginalIndex = lvWorkOrderGroups.Items.IndexOf(lvItem);
				if(iOrginalIndex > 0)
				{
					// A ListView with a sorter re-sorts when an item is inserted, which would put
					// the row back where it was, so the sorter is cleared first.
					lvWorkOrderGroups.ListViewItemSorter = null;
					lvWorkOrderGroups.Items.RemoveAt(iOrginalIndex);

					// A row at index 3 is reinserted at index 2, pushing the former index-2 row
					// down to 3.
					iOrginalIndex--;

					lvWorkOrderGroups.Items.Insert(iOrginalIndex, lvItem);
					// Records the new positions in Ordering so the host saves the order the user
					// sees.
					SaveWOGroupOrdering();
					if (Dirty != null)
					{
						Dirty();
					}
				}

				// Removing the item cleared its selection, so it is selected and scrolled into
				// view again.
				lvItem.Selected = true;
				lvItem.Focused = true;
				lvItem.EnsureVisible();

				if (SaveWorkOrderGroupOrdering != null)
				{
					SaveWorkOrderGroupOrdering(this.m_oShipment);
				}
				
			}
		}
		/// <summary>
		/// Mirror of btnUp_Click: moves the first selected row down one place, and leaves the last
		/// row where it is.
		/// </summary>
		private void btnDown_Click(object sender, System.EventArgs e)
		{
			if( lvWorkOrderGroups.SelectedItems.Count > 0 )
			{
				ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[0];

				int iOrginalIndex = lvWorkOrderGroups.Items.IndexOf(lvItem);
				// With 5 rows the last index is 4, so only rows 0 to 3 can move down.
				if( iOrginalIndex < (int) (lvWorkOrderGroups.Items.Count - 1) )
				{
					lvWorkOrderGroups.ListViewItemSorter = null;
					lvWorkOrderGroups.Items.RemoveAt(iOrginalIndex);

					iOrginalIndex++;

					lvWorkOrderGroups.Items.Insert(iOrginalIndex, lvItem);
					SaveWOGroupOrdering();
					if (Dirty != null)
					{
						Dirty();
					}
				}

				lvItem.Selected = true;
				lvItem.Focused = true;
				lvItem.EnsureVisible();

				if (SaveWorkOrderGroupOrdering != null)
				{
					SaveWorkOrderGroupOrdering(this.m_oShipment);
				}

			}
		}
		#endregion

		#region Order By Button Event
		private void btnOrderBy_Click(object sender, System.EventArgs e)
		{

		}
		#endregion

		#region MenuItem Events
		/// <summary>
		/// All three order-by handlers call the same SortMe. PopulateListView then reassigns
		/// Ordering from the new row positions.
		/// </summary>
		private void miOrderByShipZone_Click(object sender, System.EventArgs e)
		{
			m_oShipment.WorkOrderGroups.SortMe();
			PopulateListView();

			if (Dirty != null)
			{
				Dirty();
			}
		}
		private void miOrderByDropNumber_Click(object sender, System.EventArgs e)
		{
			m_oShipment.WorkOrderGroups.SortMe();
			PopulateListView();

			if (Dirty != null)
			{
				Dirty();
			}
		}
		private void miOrderByBoth_Click(object sender, System.EventArgs e)
		{
			m_oShipment.WorkOrderGroups.SortMe();
			PopulateListView();

			if (Dirty != null)
			{
				Dirty();
			}
		}
		#endregion

		#region ListView Events
		private void lvWorkOrderGroups_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			// In dealer mode a displayed index at or past the window-count position maps one slot
			// further in the type table. For example, clicking displayed column 6 reads
			// m_oTypes[7], the customer column's string type.
			Type oType = m_oTypes[(m_oConfig.DealerSystem && e.Column >= WINDOW_COUNT_COL) ? e.Column + 1 : e.Column];

			// A new column always starts ascending. Clicking the same column again toggles between
			// ascending and descending.
			if (e.Column != m_iColumn)
			{
				m_iColumn = e.Column;
				m_eSortOrder = System.Windows.Forms.SortOrder.Ascending;
			}
			else
			{
				// Determine what the last sort order was and change it.
				if (m_eSortOrder == System.Windows.Forms.SortOrder.Ascending)
					m_eSortOrder = System.Windows.Forms.SortOrder.Descending;
				else
					m_eSortOrder = System.Windows.Forms.SortOrder.Ascending;
			}

			// The comparer receives the displayed index to read subitems and the full-layout type
			// to compare them.
			this.lvWorkOrderGroups.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, oType);

			// The visible order feeds SaveWOGroupOrdering on save, so a re-sort counts as a
			// change.
			if (Dirty != null)
			{
				Dirty();
			}
		}

		/// <summary>
		/// Handles work orders dropped from elsewhere. It checks the target, asks for confirmation
		/// in MoveWorkOrders, and on Yes moves completed and split work orders aside. It then adds
		/// the rest to this shipment and refreshes its status.
		/// </summary>
		private void lvWorkOrderGroups_DragDrop(object sender, DragEventArgs e)
		{
            string strWarningMessage = "";
			if( m_bDragDrop && (e.Data.GetDataPresent(typeof(WorkOrderList)))) 
			{
				WorkOrderList alWorkOrders = (WorkOrderList) e.Data.GetData(typeof(WorkOrderList));

				// Any Shipped shipment refuses drops here, whatever
				// CanRemoveWorkOrderOnShipmentClose says.
				if (m_oShipment.Status != ShipmentStatus.Shipped)

				{
					bool bNotSameShipZoneAndMethod = false;

					// True when the dropped work orders don't all match the shipment's zone and
					// method; the dialog shows this as a warning.
					bNotSameShipZoneAndMethod = !MyUtilities.IsShipZoneNShipMethodMatch(
						m_oShipment.ShippingZoneID, m_oShipment.ShippingMethodID, alWorkOrders);

					bool bOverCapacity =false;
					bool bOverAreaCapacity =false;

					// Capacity checks run only when the configuration enables them; otherwise both
					// flags stay false.
					if (m_oConfig.ShipmentOverCapacity)
					{
						bOverCapacity = MyUtilities.OverLoadCapacity(alWorkOrders, m_oShipment);
						bOverAreaCapacity = MyUtilities.OverAreaCapacity(alWorkOrders, m_oShipment);
					}

					// Each work order is reloaded by ID to get its current location. Each hit
					// overwrites strWarningMessage, so only the last warning found reaches the
					// dialog.
					if (m_oConfig.ShippingWarnOnInvalidLocation)
					{
						foreach (WorkOrder oWorkOrder in alWorkOrders)
						{
							string sLocation = string.Empty;
							WorkOrder oWO = m_oDataAccess.GetWorkOrderByWorkOrderID(oWorkOrder.WorkOrderID.ToString());
							if (oWO != null)
							{
								sLocation = oWO.Location;
							}

							// Internal shipments are compared with the receiving branch, by name
							// and by parent branch; other shipments compare their BranchID with
							// the parent branch of the work order's location.
							if (m_oShipment.InternalShipmentStatus != InternalShipmentStatus.UNDEFINE)
							{
								if (sLocation == m_oDataAccess.GetBranchName(m_oShipment.ReceivingBranchID))
								{
                                    strWarningMessage = "Warning: At least one Work Order is already located at the Shipment's Receiving Location";
								}
								else if (m_oDataAccess.GetParentBranchID(m_oShipment.ReceivingBranchID, true) != m_oDataAccess.GetParentBranchIDByQuoteID(oWorkOrder.QuoteID.ToString()))
								{
                                    strWarningMessage = "Warning: At least one Work Order has a shipping location different than the Shipment's Receiving Location";
								}
							}
							else
							{
								if (m_oShipment.BranchID != m_oDataAccess.GetParentBranchIDByBranchName(sLocation))
								{
                                    strWarningMessage = "Warning: At least one Work Order is not located at the Shipment's Branch";
								}
							}
						}
					}

					MoveWorkOrders oMoveWorkOrders = new MoveWorkOrders();
					oMoveWorkOrders.Initialize(alWorkOrders, m_oShipment.ShipmentNumber, m_oShipment.Status,
						bNotSameShipZoneAndMethod, bOverCapacity, bOverAreaCapacity,strWarningMessage,(m_oShipment.InternalShipmentStatus != InternalShipmentStatus.UNDEFINE), m_oShipment.WorkOrderGroups, m_oDataAccess);

					// Nothing changes unless the user answers Yes; the dialog is disposed either
					// way below.
					if( oMoveWorkOrders.ShowDialog(this) == System.Windows.Forms.DialogResult.Yes)
					{


						// A back-order reason chosen in the dialog is recorded against all dropped
						// work orders before any are filtered out.
						if (oMoveWorkOrders.BackOrderReasonID > 0)
						{
							m_oDataAccess.AddBackOrderReasonToWorkOrders(alWorkOrders, oMoveWorkOrders.BackOrderReasonID, oMoveWorkOrders.BackOrderComment, m_oShipment.ID);
						}

						//wo with split flag = true
						WorkOrderList alSplitableWO = new WorkOrderList();
						// Walks backwards so that RemoveAt doesn't shift items not yet visited.
						// Completed, closed and shipped work orders are dropped without notice.
						// Work orders with split assemblies go to a separate list for the split
						// dialog.
						for (int i = alWorkOrders.Count - 1; 0 <= i; i--)
						{
							WorkOrder oWorkOrder = alWorkOrders[i];

							if (oWorkOrder.CurrentScheduledStatus == ScheduledStatus.Completed
								|| oWorkOrder.CurrentScheduledStatus == ScheduledStatus.CLOSED
								|| oWorkOrder.CurrentScheduledStatus == ScheduledStatus.Shipped)
							{
								alWorkOrders.RemoveAt(i);
							}
							else if (oWorkOrder.HasSplitAssembly)
							{
								alWorkOrders.RemoveAt(i);
								alSplitableWO.Add(oWorkOrder);
							}
						}

						Refresh();
						// Marks the payload list itself as delivered, which is where the drag
						// source reads the outcome.
						alWorkOrders.DragNDropSuccess = true;

						if (alSplitableWO.Count > 0)
						{
							SplitWorkOrderIntoAssemblies oSplitWO = new SplitWorkOrderIntoAssemblies();
							oSplitWO.Initialize(m_oConfig, alSplitableWO, m_oShipment);
							oSplitWO.ShowDialog();
							oSplitWO.Dispose();
						}

						if (alWorkOrders.Count > 0)
						{
							// Only for non-internal shipments with a set ship date and the
							// communication option on. Work orders whose ship date would change
							// prompt for a note that is queued with them.
							if (m_oShipment.InternalShipmentStatus == InternalShipmentStatus.UNDEFINE)
							{
								if (m_oShipment.ShipDate != DateTime.MinValue && m_oConfig.SendShipDateCommunication)
								{
									WorkOrderList oList = m_oDataAccess.GetWorkOrdersWithChangedShipDate(alWorkOrders, m_oShipment.ShipDate, (int)ShipDateCheckTypes.ShipmentShipDate);
									if (oList.Count > 0)
									{
										FormChangeShipDate dlg = new FormChangeShipDate(true);
										dlg.HideDateTimePicker();
										dlg.FormTitle = "Add Communication Note";
										if (dlg.ShowDialog(this) == DialogResult.OK)
										{
											string strNote = dlg.CommunicationNotes;

											dlg.Close();
											dlg.Dispose();
											dlg = null;

											m_oDataAccess.SendWorkOrdersToShipDateComQueue(oList, strNote);
										}

									}
								}
							}

							// Clones are collected only for non-internal shipments. For internal
							// ones the list stays empty, so the next call has nothing to remove
							// from other groups.
							WorkOrderList oNewWorkOrders = new WorkOrderList();
							foreach (WorkOrder oWTO in alWorkOrders)
							{
								if (!m_oShipment.IsInternal)
								{
									oNewWorkOrders.Add(oWTO.CloneMe());
								}
							}

							m_oDataAccess.RemoveWorkOrderFromExistWorkOrderGroup(m_oShipment, oNewWorkOrders);

							OnAddWorkOrders(alWorkOrders);

							//Get WorkOrder Changed
							for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
							{
								WorkOrderGroup oWOGroup = m_oShipment.WorkOrderGroups[i];
								if (oWOGroup.StatusUpdate) m_oDataAccess.AddSmartWOGroup(oWOGroup);
							}
						}

						// -1 stands for "no status result" when the shipment has no ID yet.
						int iButton = -1;
						if (m_oShipment.ID != 0)
						{
							iButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, m_oShipment.ID);
						}

						if (OnRefreshShipment != null)
						{
							OnRefreshShipment(m_oShipment.ID, iButton, m_WindowCount, 0, -1,-1);
						}
					}

					if (oMoveWorkOrders != null)
					{
						oMoveWorkOrders.Close();
						oMoveWorkOrders.Dispose();
						oMoveWorkOrders = null;
					}
				}
				else
				{
					ZALDETIABox.Show("You can't add WorkOrder into Closed Shipment !", "Warning");
				}
			}
		}

		/// <summary>
		/// Offers Move only for a WorkOrderList payload and a user with the drag right; otherwise
		/// the effect stays at its default and the drop handler isn't reached.
		/// </summary>
		private void lvWorkOrderGroups_DragEnter(object sender, DragEventArgs e)
		{
			if( m_bDragDrop && e.Data.GetDataPresent(typeof(WorkOrderList))) 
					e.Effect = DragDropEffects.Move;

		}
		
		/// <summary>
		/// Drags the selected groups out of this shipment, then applies whatever the drop target
		/// reported on the same list: removal, or a move to another shipment. Afterwards it
		/// refreshes both shipments' status.
		/// </summary>
		private void lvWorkOrderGroups_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			if (m_bDragDrop)
			{
				ShipmentStatusShipped = false;
				if (!m_oConfig.CanRemoveWorkOrderOnShipmentClose
					&& m_oShipment != null
					&& m_oShipment.Status == ShipmentStatus.Shipped)
				{
					ShipmentStatusShipped = true;
				}

				if (!ShipmentStatusShipped)
				{
					WorkOrderGroupList alWorkOrderGroups = GetSelectedWOGroups();
					// DoDragDrop blocks until the drop ends. The target records DragNDropSuccess,
					// DragNDropTo, StatusMove and ShipmentID on this same list object.
					lvWorkOrderGroups.DoDragDrop(alWorkOrderGroups, DragDropEffects.Move);

					if (alWorkOrderGroups.DragNDropSuccess && alWorkOrderGroups.Count > 0)
					{
						int sLocation = 0;
						// Dropped on the base control: StatusMove 1 removes the groups from any
						// shipment, and StatusMove 2 moves them to the shipment ID the target
						// supplied.
						if (alWorkOrderGroups.DragNDropTo == "baseShippingControl1")
						{
							if (alWorkOrderGroups.StatusMove == 1)
							{
								m_oDataAccess.RemoveWOGroupFromShipmentRevised(alWorkOrderGroups);
							}
							else if (alWorkOrderGroups.StatusMove == 2)
							{
								m_oDataAccess.MoveWOGroupToDiffShipmentRevised(alWorkOrderGroups, alWorkOrderGroups.ShipmentID);
								sLocation = alWorkOrderGroups.ShipmentID;
							}
						}
						else if (alWorkOrderGroups.DragNDropTo == "advancedShippingControl1")
						{
							// Dropped on the advanced control: the target shipment is read from
							// the first group's ShipmentID, as set by the target. Internal targets
							// receive the work orders themselves, while other targets get the
							// groups moved.
							WorkOrderGroup oWorkOrderGroup = alWorkOrderGroups[0];
							Shipment oShipment = m_oDataAccess.GetShipment(oWorkOrderGroup.ShipmentID, null, false);
							if (oShipment.IsInternal)
							{
								m_oDataAccess.AddWorkOrders(ref oShipment, oWorkOrderGroup.WorkOrders);
								m_oDataAccess.AddSmartShipment(oShipment);
							}
							else
							{
								m_oDataAccess.MoveWOGroupToDiffShipmentRevised(alWorkOrderGroups, oWorkOrderGroup.ShipmentID);
							}

							sLocation = oWorkOrderGroup.ShipmentID;
						}

						// Bulk update to speed up the performance
						for (int ngroup = 0; ngroup < alWorkOrderGroups.Count; ngroup++)
						{
							WorkOrderGroup oWorkOrderGroup = alWorkOrderGroups[ngroup];
							String sSetClause = "ManifestPrinted = 0,PackingSlipPrinted =0 ";
							String sWhereClause = "WorkOrderGroupID ='" + oWorkOrderGroup.ID.ToString().Replace("'", "''") + "'";
							m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sWhereClause, sSetClause);
						}
						int iButton = -1;
						int iButton2 = -1;
						// Status is recalculated for this shipment, and for the destination when
						// there is one (sLocation not 0), so the host can refresh both.
						if (alWorkOrderGroups.DragNDropTo == "baseShippingControl1")
						{
							if (alWorkOrderGroups.StatusMove == 1)
							{
								if (m_oShipment.ID != 0)
								{
									iButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, m_oShipment.ID);
								}

								if (OnRefreshShipment != null)
								{
									OnRefreshShipment(m_oShipment.ID, iButton, -1, 0, -1, -1);
								}

								if (RefreshRemovedWorkOrderGroup != null)
								{
									RefreshRemovedWorkOrderGroup(alWorkOrderGroups, 0);
								}
							}
							else if (alWorkOrderGroups.StatusMove == 2)
							{
								if (m_oShipment.ID != 0)
								{
									iButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, m_oShipment.ID);
								}

								if (sLocation != 0)
								{
									iButton2 = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, sLocation);
								}

								if (OnRefreshShipment != null)
								{
									OnRefreshShipment(m_oShipment.ID, iButton, -1, sLocation, iButton2, -1);
								}
							}
						}
						else if (alWorkOrderGroups.DragNDropTo == "advancedShippingControl1")
						{
							if (m_oShipment.ID != 0)
							{
								iButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, m_oShipment.ID);
							}

							if (sLocation != 0)
							{
								iButton2 = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, sLocation);
							}

							if (OnRefreshShipment != null)
							{
								OnRefreshShipment(m_oShipment.ID, iButton, -1, sLocation, iButton2, -1);
							}
						}
					}
				}
				else
				{
					ZALDETIABox.Show("You can not remove this workorder, because this shipment has been closed", "Warning", MessageBoxButtons.OK);
				}
			}
		}
		#endregion

		#region Task Event Handlers
		/// <summary>
		/// Saves the trailer's input before the details control is refreshed from m_oShipment.
		/// </summary>
		private void OnRefreshData()
		{
			shipmentTrailer1.SaveInput();
			shipmentDetails1.RefreshControl(m_oShipment);
		}
		/// <summary>
		/// Passes sub-control changes up to this control's own Dirty subscribers.
		/// </summary>
		private void OnDirty()
		{
			if (Dirty != null)
			{
				Dirty();
			}
		}
		/// <summary>
		/// A handler must be attached to PrintExceptionReport before the summary raises this, since
		/// the event is invoked directly.
		/// </summary>
		private void OnPrintExceptionReport()
		{
			PrintExceptionReport(m_oShipment);
		}
		/// <summary>
		/// Applies a shipping-method override picked in the details control to every work order and
		/// group row. A name not found in the method list is ignored.
		/// </summary>
		private void OnOverrideShipMethod(string newShipMethod)
		{
			ShippingMethod oShipMethod = MyUtilities.FindSelectedShipMethod(m_alShippingMethods, newShipMethod);
			if (oShipMethod == null)
			{
				return;
			}

			for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
			{
				WorkOrderGroup oWorkOrderGroup = m_oShipment.WorkOrderGroups[i];
				for (int j = 0; j < oWorkOrderGroup.WorkOrders.Count; j++)
				{
					WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[j];
					oWorkOrder.ShippingMethod2 = oShipMethod.Name;
					oWorkOrder.ShippingMethod2ID = oShipMethod.ShippingMethodID;
				}
				oWorkOrderGroup.ShippingMethod = oShipMethod.Name;
			}
			PopulateListView();
		}
		/// <summary>
		/// Same as OnOverrideShipMethod for the shipping zone; an unknown zone name changes
		/// nothing.
		/// </summary>
		private void OnOverrideShipZone(string newShipZone)
		{
			ShippingZone oShipZone = MyUtilities.FindSelectedShipZone(m_alShippingZones, newShipZone);
			if (oShipZone == null)
			{
				return;
			}

			for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
			{
				WorkOrderGroup oWorkOrderGroup = m_oShipment.WorkOrderGroups[i];
				for (int j = 0; j < oWorkOrderGroup.WorkOrders.Count; j++)
				{
					WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[j];
					oWorkOrder.ShippingZone2 = oShipZone.Name;
					oWorkOrder.ShippingZone2ID = oShipZone.ShippingZoneID;
				}
				oWorkOrderGroup.ShippingZone2 = oShipZone.Name;
			}
			PopulateListView();
		}
		/// <summary>
		/// Sets the tracking number on each loaded work order. The group rows have no tracking
		/// column, so the list looks the same after the rebuild.
		/// </summary>
		private void OnOverrideTrackingNumber(string newTrackingNumber)
		{
			for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
			{
				WorkOrderGroup oWorkOrderGroup = m_oShipment.WorkOrderGroups[i];
				for (int j = 0; j < oWorkOrderGroup.WorkOrders.Count; j++)
				{
					WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[j];
					oWorkOrder.TrackingNumber = newTrackingNumber;
				}
			}
			PopulateListView();
		}
		/// <summary>
		/// Stores the trailer decision and passes it to the trailer control.
		/// </summary>
		private void OnShippingMethodChanged(object sender,bool isTrailerNeeded, EventArgs e)
		{
			m_bTrailerNeeded = isTrailerNeeded;
			shipmentTrailer1.SetIsTrailerNeeded(isTrailerNeeded);
		}
		/// <summary>
		/// Adds work orders to the shipment. Inside the AddEditShipment form it first clears their
		/// printed flags and assigns drop numbers. Afterwards it reapplies the details control's
		/// method, zone and tracking overrides and recomputes each group's window count and drop
		/// number.
		/// </summary>
		private void OnAddWorkOrders(WorkOrderList workOrders)
		{
			if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
			{
				for (int nWorkOrder = 0; nWorkOrder < workOrders.Count; nWorkOrder++)
				{
					WorkOrder oWorkOrder = workOrders[nWorkOrder];
					oWorkOrder.DropNumber = 0;
					oWorkOrder.WOManifestPrinted = 0;
					oWorkOrder.WOPackingSlipPrinted = 0;
				}
				// A client that already has a group keeps that group's drop number, and a new
				// client takes the next number. For example, if FindGlobalDropNumber returns 3 and
				// the clients are A (existing, drop 2), B and B, then A gets 2, the first B gets 4
				// and the second B is copied 4.
				int iGlobalDropNumber = 0;
				iGlobalDropNumber = AdvancedShippingControl.FindGlobalDropNumber(this.m_oShipment.WorkOrderGroups);
				for (int WorkOrderCount = 0; WorkOrderCount < workOrders.Count; WorkOrderCount++)
				{
					WorkOrder oNewWorkOrder = workOrders[WorkOrderCount];
					// add the new Work Order to the grid
					// first set the drop number for the new WO
					if (oNewWorkOrder.DropNumber == 0)
					{
						int iDropNumber = AdvancedShippingControl.GetDropNumberByClient(this.m_oShipment.WorkOrderGroups, oNewWorkOrder.ClientID.ToString());
						if (iDropNumber == -1)
						{
							iGlobalDropNumber++;
							iDropNumber = iGlobalDropNumber;
						}
						workOrders[WorkOrderCount].DropNumber = iDropNumber;

						//fix drag and drop
						for (int a = 0; a < workOrders.Count; a++)
						{
							WorkOrder tmpWorkOrder = workOrders[a];
							if (tmpWorkOrder.ClientID == oNewWorkOrder.ClientID)
							{
								workOrders[a].DropNumber = oNewWorkOrder.DropNumber;
							}
						}
					}
				}

			}

			// Add Work Orders to Shipment
			// add the WorkOrders and save the shipment
			m_oDataAccess.AddWorkOrders(ref m_oShipment, workOrders);		

			if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
			{
				ShippingMethod oShipMethod = null;
				if (shipmentDetails1.NewShippingMethod.Length > 0)
				{
					oShipMethod = MyUtilities.FindSelectedShipMethod(m_alShippingMethods, shipmentDetails1.NewShippingMethod);
				}

				ShippingZone oShipZone = null;
				if (shipmentDetails1.NewShippingZone.Length > 0)
				{
					oShipZone = MyUtilities.FindSelectedShipZone(m_alShippingZones, shipmentDetails1.NewShippingZone);
				}

				string tNumber = shipmentDetails1.NewTrackingNumber;

				// Recomputes each group from its work orders, applying the overrides from the
				// details control.
				for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
				{
					WorkOrderGroup oWorkOrderGroup = m_oShipment.WorkOrderGroups[i];
					int newWindowCount = 0;
					int TrackingDropNumber = 0;
					ArrayList alShipMethods = new ArrayList();
					for (int j = 0; j < oWorkOrderGroup.WorkOrders.Count; j++)
					{
						WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[j];

						// Split work orders add up their window counts, while a non-split one
						// overwrites the total with its own count.
						if (oWorkOrder.SplitFlag)
						{
							newWindowCount += oWorkOrder.WindowCount;
						}
						else
						{
							newWindowCount = oWorkOrder.WindowCount;
						}
                        // The group takes the highest drop number among its work orders.
                        if (TrackingDropNumber < oWorkOrder.DropNumber)
                        {
                            TrackingDropNumber = oWorkOrder.DropNumber;
                        }

						//Tracking number
						oWorkOrder.TrackingNumber = tNumber;

						//ship method
						if (oShipMethod != null)
						{
							oWorkOrder.ShippingMethod2 = oShipMethod.Name;
							oWorkOrder.ShippingMethod2ID = oShipMethod.ShippingMethodID;
						}
						else
						{
							// Without an override, the distinct method names of the group's work
							// orders are collected and joined, for example "Truck, Courier".
							if(alShipMethods.IndexOf(oWorkOrder.ShippingMethod2) == -1)
							{
								alShipMethods.Add(oWorkOrder.ShippingMethod2);
							}
						}

						//ship zone
						if (oShipZone != null)
						{
							oWorkOrder.ShippingZone2 = oShipZone.Name;
							oWorkOrder.ShippingZone2ID = oShipZone.ShippingZoneID;
						}

					}

					if (oShipMethod != null)
					{
						oWorkOrderGroup.ShippingMethod = oShipMethod.Name;
					}
					else
					{
						String sShipMethods = "";
						for (int k = 0; k < alShipMethods.Count; k++)
						{
							sShipMethods += Convert.ToString(alShipMethods[k]);
							if (k<alShipMethods.Count-1)
								sShipMethods += ", ";
						}

						oWorkOrderGroup.ShippingMethod = sShipMethods;
					}

					oWorkOrderGroup.DropNumber = TrackingDropNumber;

					//
					//128 Split picked Flag&Quantity Mark to "N"
					if (oWorkOrderGroup.SplitFlag == false)
					{
						newWindowCount *=  Convert.ToInt32(oWorkOrderGroup.Quantity);
					}

					oWorkOrderGroup.TotalWindowCount = newWindowCount;
				}
				
					PopulateListView();
			}

				// Raised even outside the AddEditShipment form, where only the data-access add
				// took place.
				if (Dirty != null)
				{
					Dirty();
				}
		}
		#endregion

		#region Quantity Loaded Handler
		/// <summary>
		/// Records a loaded quantity for the first selected group only and updates each work
		/// order's loaded status to match. It then refreshes the shipment status.
		/// </summary>
		private void miQtyLoaded_Click(object sender, System.EventArgs e)
		{
			if( lvWorkOrderGroups.SelectedItems.Count <= 0 )
				return;

			//Get first select item -- only care about first item
			ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[0];
			WorkOrderGroup oWorkOrderGroup = (WorkOrderGroup) lvItem.Tag;

			// For not-configured and incomplete-search groups, the work orders are fetched if none
			// are loaded, so the per-order loop below has something to mark.
			if (oWorkOrderGroup.ConfiguratorTypes == ConfiguratorTypes.NotConfigured
				|| oWorkOrderGroup.ConfiguratorTypes == ConfiguratorTypes.IncompleteSearch)
			{
				if (oWorkOrderGroup.WorkOrders.Count <= 0)
				{
					//Get workorder
					oWorkOrderGroup.WorkOrders.AddRange(m_oDataAccess.GetWorkOrdersForWorkOrderGroup(
						oWorkOrderGroup.ID));
				}
			}

			AddQuantityLoaded oAddQtyLoaded = new AddQuantityLoaded();
			oAddQtyLoaded.Initialize(oWorkOrderGroup);
			oAddQtyLoaded.ShowDialog(this);
			int nQuantityLoaded = oAddQtyLoaded.QuantityLoaded;

			//
			// Keep the dialog result before the dialog is released
			//
			bool bDialogResult = false;
			// DialogResult is captured before the dialog is closed and disposed.
			if (oAddQtyLoaded.DialogResult == DialogResult.OK)
			{
				bDialogResult = true;
			}
			oAddQtyLoaded.Close();
			oAddQtyLoaded.Dispose();
			oAddQtyLoaded = null;

			if (!bDialogResult)
				return;

			this.Refresh();

			ConfiguratorTypes eConfiguratorTypes = ConfiguratorTypes.NotConfigured;
			eConfiguratorTypes = oWorkOrderGroup.ConfiguratorTypes;
			// These two types add the entered amount to what is already loaded (2 + 3 = 5). The
			// other types replace it (3).
			if (oWorkOrderGroup.ConfiguratorTypes == ConfiguratorTypes.NotConfigured
				|| oWorkOrderGroup.ConfiguratorTypes == ConfiguratorTypes.IncompleteSearch)
			{
				oWorkOrderGroup.QuantityLoaded = oWorkOrderGroup.QuantityLoaded + Convert.ToDouble(nQuantityLoaded);
			}
			else
			{
				oWorkOrderGroup.QuantityLoaded = Convert.ToDouble(nQuantityLoaded);
			}

			m_oDataAccess.UpdateWOGroupQtyLoaded(oWorkOrderGroup.ID, oWorkOrderGroup.QuantityLoaded);

			double dblNextWOQty = Convert.ToDouble(nQuantityLoaded);

			if (oWorkOrderGroup.WorkOrders.Count > 0)
			{
				for (int nWO = 0; nWO < oWorkOrderGroup.WorkOrders.Count; nWO++)
				{
					bool bLoaded = false;
					bool bGoToUpdateQty = false;

					WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[nWO];
					switch (eConfiguratorTypes)
					{
							case ConfiguratorTypes.NotConfigured:
							case ConfiguratorTypes.IncompleteSearch:

							// A work order counts as loaded when the remaining entered amount
							// equals its quantity exactly and it isn't loaded yet. For example,
							// entering 5 against orders of 3 and 5 marks only the second. Once the
							// group is fully loaded, every order is marked.
							if (dblNextWOQty == oWorkOrder.WorkOrderQty && !oWorkOrder.IsLoaded)
							{
								dblNextWOQty -= oWorkOrder.WorkOrderQty;
								bLoaded = true;
								bGoToUpdateQty = true;
							}

							else if (oWorkOrderGroup.QuantityLoaded == oWorkOrderGroup.Quantity)
							{
								bLoaded = true;
								bGoToUpdateQty = true;
							}

							break;
						default:

							// The first QuantityLoaded work orders are marked loaded and the rest
							// unloaded. With QuantityLoaded 2 and four orders, indices 0 and 1 are
							// loaded and 2 and 3 are not.
							if (nWO < oWorkOrderGroup.QuantityLoaded)
								bLoaded = true;
							else
								bLoaded = false;
							bGoToUpdateQty = true;
							break;

					}

					if (bGoToUpdateQty)
					{
						m_oDataAccess.UpdateWOLoadStatus(oWorkOrder, ref bLoaded);
						oWorkOrder.IsLoaded = bLoaded;
					}

				}
			}
			else
			{
				// A group without work orders is written twice, first with quantity 0 and not
				// loaded, then with the group's total and loaded.
				switch (eConfiguratorTypes)
				{
					case ConfiguratorTypes.NotConfigured:
					case ConfiguratorTypes.IncompleteSearch:
						bool bLoaded = false;

						//Update with loaded qty=0
						m_oDataAccess.UpdateWOLoadStatus(oWorkOrderGroup.ID, oWorkOrderGroup.LineItemID.ToString(),
							ref bLoaded, oWorkOrderGroup.ShipmentNumber.ToString(), 0);

						//Update with loaded qty=xxx
						bLoaded = true;
						m_oDataAccess.UpdateWOLoadStatus(oWorkOrderGroup.ID, oWorkOrderGroup.LineItemID.ToString(),
							ref bLoaded, oWorkOrderGroup.ShipmentNumber.ToString(), Convert.ToInt32(oWorkOrderGroup.QuantityLoaded));

						break;
				}
			}

			int sShipmentID = oWorkOrderGroup.ShipmentID;
			int newButton = -1;
			if (sShipmentID != 0)
			{
				newButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, sShipmentID);
			}

			// Inside the AddEditShipment form the list is rebuilt around this updated group;
			// elsewhere the host refreshes through OnRefreshShipment.
			if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
			{
				PopulateListView(oWorkOrderGroup);
			}
			if (OnRefreshShipment != null)
			{
				OnRefreshShipment(oWorkOrderGroup.ShipmentID, newButton, m_oShipment.TotalWindowCount, 0, -1,-1);
			}
		}

		/// <summary>
		/// Sets the loaded quantity of the selected groups back to zero and marks every work order
		/// unloaded. Groups already at zero are left out, and if none remain the user is told and
		/// nothing changes.
		/// </summary>
		private void miReset_Click(object sender, System.EventArgs e)
		{
            WorkOrderGroupList alWorkOrderGroups = new WorkOrderGroupList();
            if (lvWorkOrderGroups.SelectedItems.Count > 0)
            {
                for (int i = 0; i < lvWorkOrderGroups.SelectedItems.Count; i++)
                {
                    ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[i];
                    WorkOrderGroup oWOGroup = (WorkOrderGroup)lvItem.Tag;

                    if (oWOGroup.QuantityLoaded != 0)
                    {
                        alWorkOrderGroups.Add(oWOGroup);
                    }
                }
            }

            if (alWorkOrderGroups.Count == 0)
            {
                ZALDETIABox.Show("All Workorders have been unloaded !", "Warning", MessageBoxButtons.OK);
                return;
            }

            DialogResult iReturn = ZALDETIABox.Show("Do you want to reset the Quantity Loaded?", "Warning", MessageBoxButtons.YesNo);
            if (iReturn == DialogResult.Yes)
            {
                // Holds the last processed group's shipment, whose status is recalculated once
                // after the loop.
                int sShipmentID = 0;
                int newButton = -1;
                for (int ngroup = 0; ngroup < alWorkOrderGroups.Count; ngroup++)
                {
                    WorkOrderGroup oWOGroup = alWorkOrderGroups[ngroup];
                    sShipmentID = oWOGroup.ShipmentID;
                    if (oWOGroup.QuantityLoaded != 0)
                    {
                        m_oDataAccess.UpdateWOGroupQtyLoaded(oWOGroup.ID, 0);

                        oWOGroup.QuantityLoaded = 0;

                        if (oWOGroup.WorkOrders.Count > 0)
                        {
                            for (int idWo = 0; idWo < oWOGroup.WorkOrders.Count; idWo++)
                            {
                                WorkOrder oWorkOrder = oWOGroup.WorkOrders[idWo];

                                bool bLoaded = false;
                                m_oDataAccess.UpdateWOLoadStatus(oWorkOrder, ref bLoaded);
                                oWorkOrder.IsLoaded = bLoaded;
                            }

                        }
                        else
                        {
                            bool bLoaded = false;
                            m_oDataAccess.UpdateWOLoadStatus(oWOGroup.ID, oWOGroup.LineItemID.ToString(),
                                ref bLoaded, oWOGroup.ShipmentNumber.ToString(), 0);
                        }
                    }
                }
                if (sShipmentID != 0)
                {
                    newButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, sShipmentID);
                }

                if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
                {
                    PopulateListView();
                }
                if (OnRefreshShipment != null && sShipmentID != 0)
                {
                    OnRefreshShipment(sShipmentID, newButton, m_oShipment.TotalWindowCount, 0, -1, -1);
                }
			}
		}
		#endregion

		#region Drop Number Handler
		/// <summary>
		/// Sets one drop number on all selected groups and their work orders.
		/// </summary>
		private void miDropNumber_Click(object sender, System.EventArgs e)
		{
            if (lvWorkOrderGroups.SelectedItems.Count <= 0)
                return;

            WorkOrderGroupList alWorkOrderGroups = GetSelectedWOGroups();

            AddDropNumber oAddDropNumber = new AddDropNumber();
            // The highest drop number among the selection is offered as the dialog's starting
            // value.
            int dropmaxnumber = 0;
            for (int groupcount = 0; groupcount < alWorkOrderGroups.Count; groupcount++)
            {
                WorkOrderGroup oWOGroup = alWorkOrderGroups[groupcount];
                if (dropmaxnumber < oWOGroup.DropNumber)
                {
                    dropmaxnumber = oWOGroup.DropNumber;
                }
            }
            oAddDropNumber.Initialize(dropmaxnumber);
            oAddDropNumber.ShowDialog(this);
            if (oAddDropNumber.DialogResult == DialogResult.OK)
            {
                int nDropNumber = oAddDropNumber.DropNumber;

                int newButton = -1;
                int sShipmentID = 0;

                WorkOrderGroupList alWorkOrderGroupsNew = GetSelectedWOGroups();
                for (int ngrp = 0; ngrp < alWorkOrderGroupsNew.Count; ngrp++)
                {
                    WorkOrderGroup oWOGroup = alWorkOrderGroups[ngrp];
                    sShipmentID = oWOGroup.ShipmentID;

                    if (oWOGroup.WorkOrders.Count > 0)
                    {
                        for (int idWo = 0; idWo < oWOGroup.WorkOrders.Count; idWo++)
                        {
                            WorkOrder oWorkOrder = oWOGroup.WorkOrders[idWo];

                            oWorkOrder.DropNumber = nDropNumber;
                            m_oDataAccess.UpdateWODropNumber(oWorkOrder.LineItemID.ToString(), oWorkOrder.WorkOrderID, oWorkOrder.DropNumber);
                        }
                    }
                    else
                    {
                        m_oDataAccess.UpdateWODropNumber(oWOGroup.ID, nDropNumber);
                    }

                    oWOGroup.DropNumber = nDropNumber;
                }
                if (sShipmentID != 0)
                {
                    newButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, sShipmentID);
                }

                if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
                {
                    PopulateListView();
                }
                if (OnRefreshShipment != null)
                {
                    OnRefreshShipment(sShipmentID, newButton, m_oShipment.TotalWindowCount, 0, -1, -1);
                }
            }

            if (oAddDropNumber != null)
            {
                oAddDropNumber.Close();
                oAddDropNumber.Dispose();
                oAddDropNumber = null;
            }

		}
		#endregion

		#region Task Cleanup fields on Right-Click
		/// <summary>
		/// Shows or hides items by index each time the menu opens (see the index list on
		/// InitializeComponent). The choice depends on the shipped lock and on selecting none, one
		/// or several rows.
		/// </summary>
		private void contextMenu2_Popup(object sender, System.EventArgs e)
		{
			ShipmentStatusShipped = false;
			if (!m_oConfig.CanRemoveWorkOrderOnShipmentClose
				&& m_oShipment != null
				&& m_oShipment.Status == ShipmentStatus.Shipped)
			{
				ShipmentStatusShipped = true;
			}

			// A locked shipment shows only the two reset-printed items.
			if (ShipmentStatusShipped)
			{
				contextMenu2.Items[0].Visible = false;
				contextMenu2.Items[1].Visible = false;
				contextMenu2.Items[2].Visible = false;
				contextMenu2.Items[3].Visible = false;
				contextMenu2.Items[4].Visible = false;
				contextMenu2.Items[5].Visible = true;
				contextMenu2.Items[6].Visible = true;
				contextMenu2.Items[7].Visible = false;
				splitAssembliesToolStripMenuItem.Visible = false;
				return;
			}

			if (lvWorkOrderGroups.SelectedItems != null)
			{
				if (this.lvWorkOrderGroups.SelectedItems.Count == 0)
				{
					this.contextMenu2.Items[0].Visible = false;
					this.contextMenu2.Items[1].Visible = false;
					this.contextMenu2.Items[2].Visible = false;
					this.contextMenu2.Items[3].Visible = false;
					this.contextMenu2.Items[4].Visible = false;
					this.contextMenu2.Items[5].Visible = false;
					this.contextMenu2.Items[6].Visible = false;
					this.contextMenu2.Items[7].Visible = false;
					this.splitAssembliesToolStripMenuItem.Visible = false;
					return;
				}
				else if (this.lvWorkOrderGroups.SelectedItems.Count == 1)
				{
					this.contextMenu2.Items[0].Visible = true;
					this.contextMenu2.Items[1].Visible = true;
					this.contextMenu2.Items[2].Visible = true;

					//Get first select item -- only care about first item
					ListViewItem lvItem = this.lvWorkOrderGroups.SelectedItems[0];
					WorkOrderGroup oWorkOrderGroup = (WorkOrderGroup)lvItem.Tag;
					// The reset items are enabled only when the flag is currently set and the
					// user has the set-printed right.
					this.contextMenu2.Items[5].Enabled = m_bSetPrinted && oWorkOrderGroup.ManifestPrinted;
					this.contextMenu2.Items[6].Enabled = m_bSetPrinted && oWorkOrderGroup.PackingSlipPrinted;
					if (oWorkOrderGroup.WorkOrders.Count > 0)
					{
						WorkOrder oWorkOrder = (WorkOrder)oWorkOrderGroup.WorkOrders[0];
						if (oWorkOrder.ConfiguratorType == ConfiguratorTypes.NotConfigured
							|| oWorkOrder.ConfiguratorType == ConfiguratorTypes.IncompleteSearch)
						{
							if (oWorkOrderGroup.Quantity == oWorkOrderGroup.QuantityLoaded)
							{
								this.contextMenu2.Items[2].Visible = false;
							}
						}
					}

					// Both branches make the same choice, so isEdit doesn't affect items 3 and 4.
					if (m_bIsEdit)
					{
						this.contextMenu2.Items[3].Visible = true;
						this.contextMenu2.Items[4].Visible = true;
					}
					else
					{
						this.contextMenu2.Items[3].Visible = true;
						this.contextMenu2.Items[4].Visible = true;

					}
					this.contextMenu2.Items[5].Visible = true;
					this.contextMenu2.Items[6].Visible = true;
					this.contextMenu2.Items[7].Visible = true;
					this.splitAssembliesToolStripMenuItem.Visible = true;
				}
				else
				{

					// Several rows: drop number is shown, the separator, single-row Load and Split
					// are hidden. Enabled on items 5 and 6 isn't reassigned here, so it keeps
					// whatever was last set.
					this.contextMenu2.Items[0].Visible = true;
					this.contextMenu2.Items[1].Visible = false;
					this.contextMenu2.Items[2].Visible = false;
					if (m_bIsEdit)
					{
						this.contextMenu2.Items[3].Visible = true;
						this.contextMenu2.Items[4].Visible = true;
					}
					else
					{
						this.contextMenu2.Items[3].Visible = true;
						this.contextMenu2.Items[4].Visible = true;
					}
					this.contextMenu2.Items[5].Visible = true;
					this.contextMenu2.Items[6].Visible = true;
					this.contextMenu2.Items[7].Visible = true;
					this.splitAssembliesToolStripMenuItem.Visible = false;
				}


			}
			else
			{
				this.contextMenu2.Items[0].Visible = false;
				this.contextMenu2.Items[1].Visible = false;
				this.contextMenu2.Items[2].Visible = false;
				this.contextMenu2.Items[3].Visible = false;
				this.contextMenu2.Items[4].Visible = false;
				this.contextMenu2.Items[5].Visible = false;
				this.contextMenu2.Items[6].Visible = false;
				this.contextMenu2.Items[7].Visible = false;
				this.splitAssembliesToolStripMenuItem.Visible = false;
			}

		}
		#endregion

		#region Set Manifest Printed  Handler
		/// <summary>
		/// Clears the manifest-printed flag on the selected groups and their work orders. The
		/// database is written only when the parent form isn't AddEditShipment.
		/// </summary>
		private void miSetManifestPrinted_Click(object sender, System.EventArgs e)
		{
			if( lvWorkOrderGroups.SelectedItems.Count <= 0 )
				return;

			WorkOrderGroupList alWorkOrderGroups = GetSelectedWOGroups();

			int iButton = -1;
			int sShipmentID = 0;
			for (int ngroup = 0; ngroup < alWorkOrderGroups.Count; ngroup++)
			{
				WorkOrderGroup oWOGroup = alWorkOrderGroups[ngroup];
				oWOGroup.ManifestPrinted = false;
				sShipmentID = oWOGroup.ShipmentID;

				if (oWOGroup.WorkOrders.Count > 0)
				{
					for (int idWo = 0; idWo < oWOGroup.WorkOrders.Count; idWo++)
					{
						WorkOrder oWorkOrder = oWOGroup.WorkOrders[idWo];
						oWorkOrder.WOManifestPrinted = 0;
						if (this.ParentForm.Name.ToLower() != "AddEditShipment".ToLower())
							m_oDataAccess.UpdateManifestPackingSlipPrintedforWorkOrders(oWorkOrder);
					}

				}
				else
				{
					if (this.ParentForm.Name.ToLower() != "AddEditShipment".ToLower())
					{
						// A group without loaded work orders is updated by its group ID; the quote
						// doubling keeps the ID inside the SQL string literal.
						String sSetClause = "ManifestPrinted = 0 ";
						String sWhereClause = "WorkOrderGroupID ='" + oWOGroup.ID.ToString().Replace("'", "''") + "'";
						m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sWhereClause, sSetClause);
					}
				}
			}

			if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
			{
				PopulateListView();
			}
			if (OnRefreshShipment != null)
			{
				OnRefreshShipment(sShipmentID, iButton, m_oShipment.TotalWindowCount, 0, -1, -1);
			}
		}
		#endregion

		#region Set PackingSlip Printed  Handler
		/// <summary>
		/// Same as miSetManifestPrinted_Click for the packing-slip flag.
		/// </summary>
		private void miSetPackingSlipPrinted_Click(object sender, System.EventArgs e)
		{
			if( lvWorkOrderGroups.SelectedItems.Count <= 0 )
				return;

			WorkOrderGroupList alWorkOrderGroups = GetSelectedWOGroups();

			int iButton = -1;
			int sShipmentID = 0;
			for (int ngroup = 0; ngroup < alWorkOrderGroups.Count; ngroup++)
			{
				WorkOrderGroup oWOGroup = alWorkOrderGroups[ngroup];
				oWOGroup.PackingSlipPrinted = false;
				sShipmentID = oWOGroup.ShipmentID;

				if (oWOGroup.WorkOrders.Count > 0)
				{
					for (int idWo = 0; idWo < oWOGroup.WorkOrders.Count; idWo++)
					{
						WorkOrder oWorkOrder = oWOGroup.WorkOrders[idWo];
						oWorkOrder.WOPackingSlipPrinted = 0;
						if (this.ParentForm.Name.ToLower() != "AddEditShipment".ToLower())
							m_oDataAccess.UpdateManifestPackingSlipPrintedforWorkOrders(oWorkOrder);
					}

				}
				else
				{
					if (this.ParentForm.Name.ToLower() != "AddEditShipment".ToLower())
					{
						String sSetClause = " PackingSlipPrinted = 0 ";
						String sWhereClause = " WorkOrderGroupID ='" + oWOGroup.ID.ToString().Replace("'", "''") + "'";
						m_oDataAccess.UpdatePackingSlipPrintedforWorkOrders(sWhereClause, sSetClause);
					}
				}
			}
			if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
			{
				PopulateListView();
			}
			if (OnRefreshShipment != null)
			{
				OnRefreshShipment(sShipmentID, iButton, m_oShipment.TotalWindowCount, 0, -1, -1);
			}
		}
		#endregion

		#region Load All Handler
		/// <summary>
		/// Sets each selected group that isn't fully loaded to its full quantity and marks all its
		/// work orders loaded. If every selected group is already full, the user is told and
		/// nothing changes.
		/// </summary>
		private void  miLoadAll_Click(object sender, System.EventArgs e)
		{
			WorkOrderGroupList alWorkOrderGroups = new WorkOrderGroupList();
			if (lvWorkOrderGroups.SelectedItems.Count > 0)
			{
                for (int i = 0; i < lvWorkOrderGroups.SelectedItems.Count; i++)
                {
                    ListViewItem lvItem = lvWorkOrderGroups.SelectedItems[i];
                    WorkOrderGroup oWOGroup = (WorkOrderGroup)lvItem.Tag;

                    if (oWOGroup.QuantityLoaded != oWOGroup.Quantity)
                    {
                        alWorkOrderGroups.Add(oWOGroup);
                    }
				}
			}

			if (alWorkOrderGroups.Count == 0)
			{
				ZALDETIABox.Show("All Workorders have been loaded !", "Warning", MessageBoxButtons.OK);
				return;
			}

			DialogResult iReturn = ZALDETIABox.Show("Do you want to load all quantity ?", "Warning", MessageBoxButtons.YesNo);
			if (iReturn == DialogResult.Yes)
			{
				int sShipmentID = 0;
				int newButton = -1;
				for (int ngroup = 0; ngroup < alWorkOrderGroups.Count; ngroup++)
				{
					WorkOrderGroup oWOGroup = alWorkOrderGroups[ngroup];
					sShipmentID = oWOGroup.ShipmentID;
					if (oWOGroup.QuantityLoaded != oWOGroup.Quantity)
					{
						m_oDataAccess.UpdateWOGroupQtyLoaded(oWOGroup.ID, oWOGroup.Quantity);

						oWOGroup.QuantityLoaded = oWOGroup.Quantity;

						if (oWOGroup.WorkOrders.Count > 0)
						{
							for (int idWo = 0; idWo < oWOGroup.WorkOrders.Count; idWo++)
							{
								WorkOrder oWorkOrder = oWOGroup.WorkOrders[idWo];

								bool bLoaded = true;
								m_oDataAccess.UpdateWOLoadStatus(oWorkOrder, ref bLoaded);
								oWorkOrder.IsLoaded = bLoaded;
							}

						}
						else
						{
							// A group without loaded work orders is marked loaded through the
							// group-level call, with 0 as its quantity argument.
							bool bLoaded = true;
							m_oDataAccess.UpdateWOLoadStatus(oWOGroup.ID, oWOGroup.LineItemID.ToString(),
								ref bLoaded, oWOGroup.ShipmentNumber.ToString(), 0);
						}
					}
				}
				if (sShipmentID != 0)
				{
					newButton = m_oDataAccess.UpdateShipmentStatus((SqlConnection)null, sShipmentID);
				}

				if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
				{
					PopulateListView();
				}
				if (OnRefreshShipment != null && sShipmentID != 0)
				{
					OnRefreshShipment(sShipmentID, newButton, m_oShipment.TotalWindowCount, 0, -1, -1);
				}
			}
		}

		#endregion

		#region PackagingType Handler
		/// <summary>
		/// Applies a packaging type chosen in the dialog to the selected groups, recomputing each
		/// work order's total weight.
		/// </summary>
		private void miPackagingType_Click(object sender, System.EventArgs e)
		{
			//ask user to input all information
			if( lvWorkOrderGroups.SelectedItems.Count <= 0 )
				return;

			bool bLoadIt = false;
			string sPackagingID = System.Guid.Empty.ToString();
			double dWeight = 0;
			string sName = string.Empty;

			{
				PackagingType oFormPackagingType = new PackagingType(m_clsAppObject, m_oDataAccess);

				// Checked before the dialog is shown, so a form that sets Cancel while being built
				// ends the action at once.
				if (oFormPackagingType.DialogResult == System.Windows.Forms.DialogResult.Cancel)
				{
					return;
				}
				else
				{
					oFormPackagingType.ShowDialog(this);

					if (oFormPackagingType.DialogResult == System.Windows.Forms.DialogResult.OK)
					{
						bLoadIt = true;
						sPackagingID = oFormPackagingType.PackagingID;
						dWeight = oFormPackagingType.Weight;
						sName = oFormPackagingType.PackagingName;
					}

					oFormPackagingType.Close();
					oFormPackagingType.Dispose();
					oFormPackagingType = null;
				}
			}

			if (bLoadIt)
			{
				WorkOrderGroupList alWorkOrderGroups = GetSelectedWOGroups();


				int iButton = -1;
				int sShipmentID = 0;
				for (int ngroup = 0; ngroup < alWorkOrderGroups.Count; ngroup++)
				{
					WorkOrderGroup oWOGroup = alWorkOrderGroups[ngroup];
					sShipmentID = oWOGroup.ShipmentID;

					if (oWOGroup.WorkOrders.Count > 0)
					{
						for (int n = 0; n < oWOGroup.WorkOrders.Count; n++)
						{
							WorkOrder oWorkOrder = oWOGroup.WorkOrders[n];

							if (oWorkOrder.SplitFlag)
							{
								// Removes the old packaging weight, counted per unit, to get the
								// bare weight, then adds the new one. For example, a total of 120
								// with packaging 5 and quantity 4 gives 100; new packaging of 7
								// makes it 128. Split orders count WorkOrderQty and the others
								// Quantity.
								oWorkOrder.Weight = oWorkOrder.TotalWeight - (oWorkOrder.PackagingWeight * oWorkOrder.WorkOrderQty);
							}
							else
							{
								oWorkOrder.Weight = oWorkOrder.TotalWeight - (oWorkOrder.PackagingWeight * oWorkOrder.Quantity);
							}
							oWorkOrder.PackagingID = sPackagingID;
							oWorkOrder.PackagingWeight = dWeight;
							oWorkOrder.PackagingName = sName;
							if (oWorkOrder.SplitFlag)
							{
								oWorkOrder.TotalWeight = oWorkOrder.Weight + (oWorkOrder.PackagingWeight * oWorkOrder.WorkOrderQty);
							}
							else
							{
								oWorkOrder.TotalWeight = oWorkOrder.Weight + (oWorkOrder.PackagingWeight * oWorkOrder.Quantity);
							}
							if (this.ParentForm.Name.ToLower() != "AddEditShipment".ToLower())
								m_oDataAccess.UpdatePackagingWorkOrders(oWorkOrder);
						}
					}
					else
					{
						oWOGroup.PackagingName = sName;
						oWOGroup.PackagingWeight = dWeight;
						if (this.ParentForm.Name.ToLower() != "AddEditShipment".ToLower())
							m_oDataAccess.UpdatePackagingWorkOrders(oWOGroup.ID, sPackagingID, dWeight);
					}
				}

				// Inside the AddEditShipment form nothing is written yet; the list and the
				// details' weight totals are refreshed from memory instead.
				if (this.ParentForm.Name.ToLower() == "AddEditShipment".ToLower())
				{
					PopulateListView();
					shipmentDetails1.RefreshWeightCalculations();
				}
				if (OnRefreshShipment != null)
				{
					OnRefreshShipment(sShipmentID, iButton, m_oShipment.TotalWindowCount, 0, -1, -1);
				}
			}
		}
        #endregion

        /// <summary>
        /// Opens the split-assemblies dialog for exactly one selected group, using its loaded work
        /// orders or else fetching them by group ID. Nothing opens when neither yields any.
        /// </summary>
        private void splitAssembliesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (lvWorkOrderGroups.SelectedItems != null && lvWorkOrderGroups.SelectedItems.Count == 1)
            {
                WorkOrderGroup oWorkOrderGroup = (WorkOrderGroup)lvWorkOrderGroups.SelectedItems[0].Tag;
                if (oWorkOrderGroup != null)
                {
                    WorkOrderList oList = oWorkOrderGroup.WorkOrders;
                    if (oList == null || oList.Count == 0)
                    {
                        oList = this.GetWorkOrdersByWorkOrderGroupID(oWorkOrderGroup.ID.ToString());
                    }
                    if (oList != null && oList.Count > 0)
                    {
                        SplitWorkOrderIntoAssemblies oSplitWO = new SplitWorkOrderIntoAssemblies();
                        oSplitWO.Initialize(m_oConfig, oList, m_oShipment);
                        oSplitWO.ShowDialog();
                        oSplitWO.Dispose();
                        oSplitWO = null;
                    }
                }
            }
        }
        /// <summary>
        /// Grap workorders by workordergroup id.
        /// </summary>
        /// <param name="workOrderGroupID"></param>
        /// <returns></returns>
        private WorkOrderList GetWorkOrdersByWorkOrderGroupID(string workOrderGroupID)
        {
            // Reads the group's work orders with a stored procedure, filling only the ID, number,
            // line item and split flag.
            WorkOrderList workOrders = new WorkOrderList();
            SqlConnection con = null;
            SqlDataReader dr = null;
            SqlCommand cmd = null;
            try
            {
                // The FENMERO schema uses its own connection string, and only the other schema takes
                // the database name parameter.
                if (m_oConfig.UseFENMEROSchema)
                {
                    // The FENMERO schema uses its own connection string, and only the other schema
                    // passes the database-name parameter.
                    con = new SqlConnection(m_oConfig.FENMEROConnectionString);
                }
                else
                {
                    con = new SqlConnection(m_oConfig.SchedulerConnectionString);
                }
                con.Open();
                cmd = new SqlCommand("GetWorkOrdersForWorkOrderGroupByWorkOrderGroupID", con);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = m_oConfig.CommandTimeOut;
                cmd.Parameters.Add("@WorkOrderGroupID", SqlDbType.UniqueIdentifier);
                // The Guid constructor throws on text that isn't a GUID; the catch below then
                // handles it.
                cmd.Parameters["@WorkOrderGroupID"].Value = new Guid(workOrderGroupID);

                if (!m_oConfig.UseFENMEROSchema)
                {
                    cmd.Parameters.Add("@CenterPointDatabase", SqlDbType.VarChar);
                    cmd.Parameters["@CenterPointDatabase"].Value = m_oConfig.CenterPointDatabase;
                }

                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    WorkOrder workOrder = new WorkOrder();
                    if (dr["WorkOrderID"] != DBNull.Value)
                    {
                        workOrder.WorkOrderID = Convert.ToInt32(dr["WorkOrderID"]);
                    }
                    if (dr["WorkOrderNumber"] != DBNull.Value)
                    {
                        workOrder.WorkOrderNumber = dr["WorkOrderNumber"].ToString();
                    }
                    if (dr["LineItemID"] != DBNull.Value)
                    {
                        workOrder.LineItemID = new Guid(dr["LineItemID"].ToString());
                    }
                    if (dr["SplitFlag"] != DBNull.Value)
                    {
                        // SplitFlag is true only when the column's text is exactly "1".
                        workOrder.SplitFlag = (dr["SplitFlag"].ToString() == "1");
                    }
                    workOrders.Add(workOrder);
                }

            }
            catch (Exception ex)
            {
                // On any error a dialog is shown and the list is returned with whatever rows were
                // read, possibly none.
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();

            }
            finally
            {
                // Closes the reader and then the connection whether or not reading succeeded.
                if (dr != null && !dr.IsClosed)
                {
                    dr.Close();
                    dr = null;
                }
                if (con != null)
                {
                    if (con.State != ConnectionState.Closed)
                    {
                        con.Close();
                        con = null;
                    }
                }
            }

            return workOrders;
        }

        /// <summary>
        /// Every tab change puts the splitter back at 295 pixels.
        /// </summary>
        private void tabShipment_Selecting(object sender, TabControlCancelEventArgs e)
        {
            this.splitContainer1.SplitterDistance = 295;
        }
	}

}
