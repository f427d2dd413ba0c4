/*
 * A user control for the shipping tab. It stacks an advanced shipping control in a top panel, a
 * splitter, and a base shipping control in a bottom panel that fills the remaining space.
 * Initialize stores the application object, data access and configuration, then shows the top pane
 * only when AdvancedShippingModule is on, initializes the children and subscribes to the base
 * control's events. Ship-date, status, completion, load-date and split requests are passed up
 * through this control's public events. Refresh, view-change, removed-group and
 * split-into-assemblies requests are handled here by refreshing the child controls. TabPreference
 * saves and restores the three pane sizes.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.SchedulerNET.Preference;
using CommonLibrary = ZALDETIA.CommonLibrary;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for MainShippingControl.
	/// </summary>
	public class MainShippingControl : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panelTop;
		private System.Windows.Forms.Panel panelBottom;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_clsAppObject = null;
		private ZALDETIA.SchedulerNET.ShippingRevised.AdvancedShippingControl advancedShippingControl1;
		private ZALDETIA.SchedulerNET.ShippingRevised.BaseShippingControl baseShippingControl1;
        	/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

        public event OnSortHandler Sort;
        public event OnChangeStatusHandler ChangeStatus;
		public event OnChangeShipDateHandler ChangeShipDate;
        public event OnChangeCompletionEventHandler ChangeCompletionDate;
		public event OnChangeLoadDateEventHandler ChangeLoadDate;
		public event OnSplitWorkOrdersHandler SplitWorkOrders;

		/// <summary>
		/// The setter also pushes the view into the advanced control. OnChangeView calls it
		/// whenever the base control changes its view.
		/// </summary>
		public IView CurrentView
		{
			get
			{
				return m_oCurrentView;
			}
			set
			{
				m_oCurrentView = value;
				advancedShippingControl1.CurrentView = m_oCurrentView;
			}
		}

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
		/// Copied into the advanced control on each RefreshControl call in advanced mode.
		/// </summary>
		private bool m_ChangeData;
		private BaseDataAccess m_oDataAccess = null;
        private ZALDETIA.View.IView m_oCurrentView;
		private SchedulerConfiguration m_oConfig = null;

		public MainShippingControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// This subscription is made in the constructor, so view changes are passed on even
			// before Initialize runs.
			baseShippingControl1.ChangeView += new OnChangeViewHandler(this.OnChangeView);
		}

		/// <summary>
		/// Clean up any resources being used.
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
			base.Dispose( disposing );
		}

		#region Public Methods

		/// <summary>
		/// Call this once before RefreshControl or any split action, since both read m_oConfig.
		/// Each call subscribes the child event handlers again, so a second call would run every
		/// handler twice.
		/// </summary>
		public void Initialize(clsApplicationObject ClsAppObject
			, BaseDataAccess dataAccess, SchedulerConfiguration config)
		{
			m_clsAppObject = ClsAppObject;
			m_oDataAccess = dataAccess;
			m_oConfig = config;

			this.InitializeControl();
		}

		TabPreference m_TabPreference;
		/// <summary>
		/// Each read builds a new snapshot of the current sizes. Size1 is the top panel, Size2 the
		/// shipment list in the advanced control, and Size3 the search area of the base control.
		/// </summary>
		public TabPreference TabPreference
		{
			get
			{
				GetTabPreferences();
				return m_TabPreference;
			}
			set
			{
				m_TabPreference = value;
				SetTabPreferences();
			}
		}

		private void SetTabPreferences()
		{
			this.panelTop.Width = m_TabPreference.Size1.Width;
			this.panelTop.Height = m_TabPreference.Size1.Height;

			this.advancedShippingControl1.SizeListShipment = m_TabPreference.Size2;

			this.baseShippingControl1.SizeSearchControl = m_TabPreference.Size3;
		}

		private void GetTabPreferences()
		{
			m_TabPreference = new TabPreference();
			m_TabPreference.CurrentTab = CurrentTab.Shipping;
			m_TabPreference.Size1 = new Size(this.panelTop.Width, this.panelTop.Height);
			m_TabPreference.Size2 = this.advancedShippingControl1.SizeListShipment;
			m_TabPreference.Size3 = this.baseShippingControl1.SizeSearchControl;
		}

		public void RefreshControl()
		{
			// ChangeData is copied before the advanced control refreshes so that the refresh sees
			// the current flag. The base list is refreshed first.
			if (m_oConfig.AdvancedShippingModule)
			{
				this.advancedShippingControl1.ChangeData = this.ChangeData;
				this.baseShippingControl1.RefreshControl();
				this.advancedShippingControl1.RefreshControl();
			}
			else
			{
				this.baseShippingControl1.RefreshControl();
			}
		}

		#endregion

		private void InitializeControl()
		{
			if (m_oConfig.AdvancedShippingModule)
			{
				this.panelTop.Visible = true;
				this.splitter1.Visible = true;
				this.panelBottom.Visible = true;
				this.baseShippingControl1.Initialize(m_clsAppObject, m_oDataAccess, m_oConfig);
				this.advancedShippingControl1.Initialize(m_clsAppObject, m_oDataAccess,m_oConfig);
				// Groups removed from a shipment in the advanced control are listed again in the
				// base control. The shipment id is not used.
				this.advancedShippingControl1.RefreshRemovedWorkOrderGroup  += new ShippingEventHandler5(this.OnRefreshRemovedWorkOrderGroup);
			}
			else
			{
				// Hiding the top panel and splitter lets the fill-docked bottom panel take the
				// whole control.
				this.panelTop.Visible = false;
				this.splitter1.Visible = false;
				this.panelBottom.Visible = true;
				this.baseShippingControl1.Initialize(m_clsAppObject, m_oDataAccess, m_oConfig);
			}

			// These subscriptions are made in both modes.
			this.baseShippingControl1.ChangeShipDate += new OnChangeShipDateHandler(this.OnChangeShipDate);
			this.baseShippingControl1.ChangeStatus += new OnChangeStatusHandler(this.OnChangeStatus);
			this.baseShippingControl1.SplitWorkOrders += new OnSplitWorkOrdersHandler (this.OnSplitWorkOrders);
			this.baseShippingControl1.RefreshWorkOrders += new OnRefreshWorkOrdersHandler (this.OnRefreshWorkOrders);
			this.baseShippingControl1.ChangeCompletionDate += new OnChangeCompletionEventHandler(this.OnChangeCompletion);
			this.baseShippingControl1.ChangeLoadDate += new OnChangeLoadDateEventHandler(this.OnChangeLoadDate);
			this.baseShippingControl1.SplitAssembliesToShipment += new OnSplitAssembliesToShipment (baseShippingControl1_SplitAssembliesToShipment);
		}

		//SplitAssembliesToShipment
		private void baseShippingControl1_SplitAssembliesToShipment( CommonLibrary.Scheduling.WorkOrderList alWorkOrders)
		{
			// The request is ignored unless the advanced module is on, because the dialog needs
			// the shipment selected in the advanced control. On OK, the data is marked as changed
			// and both the summary and the base list are refreshed.
			if (m_oConfig.AdvancedShippingModule)
			{
				Shipment oShipment = this.advancedShippingControl1.GetSelectedShipment();

				SplitWorkOrderIntoAssemblies frmSplitWorkOrderIntoAssemblies =	new SplitWorkOrderIntoAssemblies();
				frmSplitWorkOrderIntoAssemblies.Initialize(m_oConfig ,alWorkOrders , oShipment);
				if (frmSplitWorkOrderIntoAssemblies.ShowDialog() == DialogResult.OK)
				{
					this.advancedShippingControl1.ChangeData = true; 
					this.advancedShippingControl1.RefreshShipmentSummary();
					//For refresh view , if this workorder is inside one group may need show two group
					this.baseShippingControl1.RefreshControl();
				}
			}
		}

		private void OnRefreshRemovedWorkOrderGroup(ZALDETIA.CommonLibrary.Scheduling.WorkOrderGroupList oWorkOrderGroupList, int ShipmentID)
		{
			this.baseShippingControl1.AddWorkOrdersToListView(oWorkOrderGroupList);
		}

		private void InitializeComponent()
		{
			this.panelTop = new System.Windows.Forms.Panel();
			this.advancedShippingControl1 = new ZALDETIA.SchedulerNET.ShippingRevised.AdvancedShippingControl();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panelBottom = new System.Windows.Forms.Panel();
			this.baseShippingControl1 = new ZALDETIA.SchedulerNET.ShippingRevised.BaseShippingControl();
			this.panelTop.SuspendLayout();
			this.panelBottom.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelTop
			// 
			this.panelTop.BackColor = System.Drawing.SystemColors.Control;
			this.panelTop.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.advancedShippingControl1});
			this.panelTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelTop.Name = "panelTop";
			this.panelTop.Size = new System.Drawing.Size(968, 328);
			this.panelTop.TabIndex = 0;
			// 
			// advancedShippingControl1
			// 
			this.advancedShippingControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.advancedShippingControl1.Name = "advancedShippingControl1";
			this.advancedShippingControl1.Size = new System.Drawing.Size(968, 328);
			this.advancedShippingControl1.TabIndex = 0;
			// 
			// splitter1
			// 
			this.splitter1.Dock = System.Windows.Forms.DockStyle.Top;
			this.splitter1.Location = new System.Drawing.Point(0, 328);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(968, 3);
			this.splitter1.TabIndex = 1;
			this.splitter1.TabStop = false;
			// 
			// panelBottom
			// 
			this.panelBottom.BackColor = System.Drawing.SystemColors.Control;
			this.panelBottom.Controls.AddRange(new System.Windows.Forms.Control[] {
																					  this.baseShippingControl1});
			this.panelBottom.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelBottom.Location = new System.Drawing.Point(0, 331);
			this.panelBottom.Name = "panelBottom";
			this.panelBottom.Size = new System.Drawing.Size(968, 461);
			this.panelBottom.TabIndex = 2;
			// 
			// baseShippingControl1
			// 
			this.baseShippingControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.baseShippingControl1.Name = "baseShippingControl1";
			this.baseShippingControl1.Size = new System.Drawing.Size(968, 461);
			this.baseShippingControl1.TabIndex = 0;
			// 
			// MainShippingControl
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panelBottom,
																		  this.splitter1,
																		  this.panelTop});
			this.Name = "MainShippingControl";
			this.Size = new System.Drawing.Size(968, 792);
			this.panelTop.ResumeLayout(false);
			this.panelBottom.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// Returns false when nobody is subscribed. Otherwise it returns the subscriber's answer,
		/// which goes back to the base control. The status, completion and load-date forwarders
		/// below work the same way.
		/// </summary>
		private bool OnChangeShipDate(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList WorkOrders , bool ActualShipdate)
		{
			bool bResult = false;
			if (ChangeShipDate != null)
			{
				bResult = this.ChangeShipDate(WorkOrders , ActualShipdate);
			}
			return bResult;
		}

		private void OnChangeView()
		{
			// Assigning through the property, rather than the field, also updates the advanced
			// control.
			this.CurrentView = this.baseShippingControl1.CurrentView;
		}

		private void OnSort()
		{
			if (Sort != null)
			{
				Sort();
			}
		}

		private bool OnChangeStatus(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList WorkOrders)
		{
			bool bResult = false;
			if (ChangeStatus != null)
			{
				bResult = this.ChangeStatus(WorkOrders);
			}
			return bResult;
		}

		private bool OnChangeCompletion(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList WorkOrders)
		{
			bool bResult = false;
			if (ChangeCompletionDate != null)
			{
				bResult = this.ChangeCompletionDate(WorkOrders);
			}
			return bResult;
		}

		private bool OnChangeLoadDate(ZALDETIA.CommonLibrary.Scheduling.WorkOrderList WorkOrders)
		{
			bool bResult = false;
			if (ChangeLoadDate != null)
			{
				bResult = this.ChangeLoadDate(WorkOrders);
			}
			return bResult;
		}
		
		/// <summary>
		/// bRefresh is passed by reference so a subscriber can tell the base control whether to
		/// refresh. It is left unchanged when nobody is subscribed.
		/// </summary>
		private void OnSplitWorkOrders (ZALDETIA.CommonLibrary.Scheduling.WorkOrderList WorkOrders, ref bool bRefresh)
		{
			if (SplitWorkOrders != null)
			{
				SplitWorkOrders (WorkOrders, ref bRefresh);
			}
		}

		/// <summary>
		/// Refresh requests are handled here and not raised to the owner.
		/// </summary>
		private void OnRefreshWorkOrders ()
		{
			baseShippingControl1.RefreshControl();
		}

	}
}
