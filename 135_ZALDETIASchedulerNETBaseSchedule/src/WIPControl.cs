/*
 * A Windows Forms user control that puts a toolbar above a list view of schedule items in the
 * in-process status and relays their activity to a host. Most child events are handled by a
 * private method that re-raises the matching public event, so a host subscribes here and not to
 * the children. The host must call Initialize after construction. Initialize stores the
 * application, inventory, data-access and configuration objects, sets up both children with them,
 * wires the handlers and applies the permission that controls the Complete button. The active view
 * is cached in m_oView and updated on view changes and list refreshes, while the public methods
 * mostly forward to the list view.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary;

using ZALDETIA.View;


namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	#region delegates
	
	/// <summary>
	/// Delegate types used by the events below and by the child controls' events.
	/// </summary>
	public delegate void ChangeViewEventHandler(ZALDETIA.View.IView oView);
	public delegate void ViewEditFilterHandler(ZALDETIA.View.IView oView);
	public delegate void RefreshTabStripPanelProgressBarDelegate(string Value);
	public delegate void RefreshTabStripPanelDelegate(System.Boolean CreateDummy, System.Int32 PageNumber, IView iView);
	public delegate void ViewEditWorkOrderEventHandler(IViewTag Tag);
	public delegate void ShowModelEventHandler(AssemblyStatus status);

	#endregion

	/// <summary>
	/// Raises each public event only when it has a subscriber, so an unhandled child action is
	/// silently dropped.
	/// </summary>
	public class WIPControl : System.Windows.Forms.UserControl
	{
		private BaseListViewControl baseListViewControl1;
		private BaseToolBarControl baseToolBarControl1;
		private System.ComponentModel.Container components = null;
		private ZALDETIA.ApplicationObject.clsApplicationObject m_clsAppObject = null;
		private ZALDETIA.InventoryManager.ApplicationObject m_InvAppObject = null;
		/// <summary>
		/// Whether the user may release items to complete; it stays false until SetUserSecurity
		/// reads it, and it gates every call that enables the Complete button.
		/// </summary>
		private bool m_bbtnRelease = false;

		#region Custom Events

		/// <summary>
		/// Public events re-raised from the child controls; a host subscribes to these after
		/// calling Initialize.
		/// </summary>
		public event SearchFilterEventHandler SearchAgain;
		public event ChangeViewEventHandler ChangeView;
		public event SaveSortOrderEventHandler SaveSortOrder;
		public event ChangeCompletionEventHandler ChangeCompletion;
		public event ChangeDateEventHandler ChangePlanShipDate;
		public event ChangeLoadDateEventHandler ChangeLoad;
		public event OnViewEditFilterEventHandler ViewEditFilter;
		public event SearchFilterEventHandler SearchFilter;
		public event MarkAsRushEventHandler MarkAsRush;
		public event SetBinLocationEventHandler SetBinLocation;
		public event ReleaseToPendingEventHandler ReleaseToPending;
		public event ReleaseToCompleteEventHandler ReleaseToComplete;
		public event ZALDETIAColumnClickEventHandler ColumnClick;
		public event ExportReportXmlEventHandler ExportReportXml;
		public event DisplayReportsEventHandler DisplayReports;
		public event ViewEditWorkOrderEventHandler ViewEditWorkOrder;
		public event OnSortHandler Sort;
		public event OnRemoveOverridenSortHandler RemoveOverridenSort;
		public event System.EventHandler RefreshControl;
		public event RunMachinesEventHandler RunMachinesEvent;

		#endregion

        #region Fields

        private BaseDataAccess m_oDataAccess = null;

        private SchedulerConfiguration m_oConfig = null;

        private bool m_bEditMode = false;

        private IView m_oView = null;

        private ViewTypes m_eViewType = ViewTypes.Dispatch;

        /// <summary>
        /// Set once in the constructor and handed to the list view in InitializeControls; nothing
        /// in this control changes it afterwards.
        /// </summary>
        private AssemblyStatus m_eCurrentStatus;

        #endregion

		#region Constructors



        public WIPControl()
        {
            this.InitializeComponent();
            // Fixes the status before Initialize runs, because InitializeControls passes it to the
            // list view.
            this.m_eCurrentStatus = AssemblyStatus.InProcess;
        }

		#endregion

        #region Protected Methods


        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }


        #endregion

        #region Public Methods


        /// <summary>
        /// All fields are assigned before InitializeControls, which reads them, and SetUserSecurity
        /// runs after the toolbar has been initialized. Calling this more than once adds another
        /// handler to each child event with +=, so each child event would be relayed more than
        /// once.
        /// </summary>
        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject ClsAppObject, 
			BaseDataAccess oDataAccess, 
			SchedulerConfiguration oConfig, bool editMode, 
			ViewTypes viewType, ZALDETIA.InventoryManager.ApplicationObject InvAppObject)
        {
			this.m_clsAppObject = ClsAppObject;
			this.m_InvAppObject = InvAppObject;
            this.m_oDataAccess = oDataAccess;
			this.m_oConfig = oConfig;
    	    this.m_bEditMode = editMode;
			this.m_eViewType = viewType;
            
			InitializeControls();
			SetUserSecurity();
        }

		public ViewTypes ViewType
		{
			get
			{
				return m_eViewType;
			}
			// The type is stored even when the list view is absent; when it exists, the list view
			// receives the same value.
			set
			{
				m_eViewType = value;
				if (this.baseListViewControl1 != null)
					this.baseListViewControl1.ViewType = m_eViewType;
			}
		}

		/// <summary>
		/// The flag is applied before and after the lookup, so the Complete button reflects the
		/// current flag at once. With no application object the lookup is skipped and the flag
		/// keeps its previous value.
		/// </summary>
		private void SetUserSecurity()
		{

			this.SetSecurityToControl();

			if(this.m_clsAppObject!=null)
			{
				this.m_bbtnRelease = BaseDataAccess.GetUserSecurity(this.m_clsAppObject.User, "MPSchReleaseWIPToComplete");
			}

			this.SetSecurityToControl();
		}

		private void SetSecurityToControl()
		{
			this.baseToolBarControl1.SetCompleteEnabled(this.m_bbtnRelease);
		}
		/// <summary>
		/// Same as the two-argument overload with Status set to true.
		/// </summary>
		public IView GetViewPreference(string gScheduleID )
		{
			return this.baseListViewControl1.GetViewPreference(gScheduleID, true);
		}
        public void SetFocusItems()
        {
            this.baseListViewControl1.SetFocusItems();
        }
        public IView GetViewPreference(string gScheduleID, System.Boolean Status)
        {
            return this.baseListViewControl1.GetViewPreference(gScheduleID, Status);
        }

        public void DisableMenuDisplay()
        {
            this.baseListViewControl1.DisableMenu();
        }
        
        public void EnableMenuDisplay()
        {
            this.baseListViewControl1.EnableMenu();
        }

        /// <summary>
        /// The argument is inverted: EnabledButton(true) always disables Complete, and
        /// EnabledButton(false) enables it only when m_bbtnRelease is true, so a user without the
        /// permission never gets the button.
        /// </summary>
        public void EnabledButton(bool enabled)
        {
            this.baseToolBarControl1.SetCompleteEnabled(!enabled && this.m_bbtnRelease);
        }

        public IView View
        {
            get
            {
                return m_oView;
            }
        }

        public void StartSearch()
        {
            baseListViewControl1.StartSearch();
        }

        public System.Collections.ArrayList GetSelectedItems()
        {
            return baseListViewControl1.GetSelectedItems();
        }

        public void SetItems(System.Collections.ArrayList ItemID)
        {
            baseListViewControl1.SetItems(ItemID);
        }

        public void SetCurrentView(string currentView)
        {
            baseListViewControl1.SetCurrentView(currentView);
        }

        public void SaveUserPreferences(System.Collections.ArrayList alColumns)
        {
            baseListViewControl1.SaveUserPreferences(alColumns);
        }
		public System.Collections.ArrayList SorterObjects
		{
			get
			{
				return baseListViewControl1.SorterObjects;
			}
		}

		#endregion

        #region Private Methods
 
		/// <summary>
		/// The list view is initialized before its events are wired and before its View and toolbar
		/// items are read, so those reads see the initialized state.
		/// </summary>
		private void InitializeControls()
        {
			baseListViewControl1.Initialize(m_clsAppObject, m_oDataAccess, m_eCurrentStatus, m_eViewType, 
				m_InvAppObject,
				this.m_oConfig);

			baseListViewControl1.ChangeView += new ChangeViewEventHandler(OnChangeView);
			baseListViewControl1.ChangeCompletion += new ChangeCompletionEventHandler(OnChangeCompletion);
			baseListViewControl1.ChangePlanShipDate +=new ChangeDateEventHandler(OnChangePlanShipDate);
			baseListViewControl1.ChangeLoad += new ChangeLoadDateEventHandler(OnChangeLoadDate);
			baseListViewControl1.MarkAsRush +=new MarkAsRushEventHandler(OnMarkAsRush);
			baseListViewControl1.SetBinLocation +=new SetBinLocationEventHandler(OnSetBinLocation);
			baseListViewControl1.ReleaseToPending += new ReleaseToPendingEventHandler(OnMoveToPending);
			baseListViewControl1.ReleaseToComplete +=new ReleaseToCompleteEventHandler(OnMarkAsComplete);
			baseListViewControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(OnColumnClick);
			baseListViewControl1.ViewEditWorkOrder += new ViewEditWorkOrderEventHandler(OnViewEditWorkOrder);
			baseListViewControl1.Sort +=new OnSortHandler(OnSort);
			baseListViewControl1.RemoveOverridenSort +=new OnRemoveOverridenSortHandler(OnRemoveOverridenSort);
			baseListViewControl1.ViewEditFilter +=new OnViewEditFilterEventHandler(OnViewEditFilter);
			baseListViewControl1.SearchFilter +=new SearchFilterEventHandler(OnSearchFilter);
			baseListViewControl1.SearchAgain += new SearchFilterEventHandler(OnSearchAgain);


			// The toolbar gets only the application object; its Refresh, Complete, Move Up/Down
			// and Run Machines clicks are routed here.
			baseToolBarControl1.Initialize(this.m_clsAppObject);
			baseToolBarControl1.RefreshClick +=new System.EventHandler(OnRefresh);
			baseToolBarControl1.CompleteClick += new EventHandler(baseToolBarControl1_CompleteClick);
			baseToolBarControl1.MoveUpClick += new EventHandler(baseToolBarControl1_MoveUpClick);
            baseToolBarControl1.MoveDownClick += new EventHandler(baseToolBarControl1_MoveDownClick);
    		baseToolBarControl1.RunMachinesEvent +=new RunMachinesEventHandler(baseToolBarControl1_RunMachinesEvent);

			// Shows the Machines, Complete and both Move buttons on the toolbar.
			baseToolBarControl1.SetMachinesVisibility(true);
			baseToolBarControl1.SetCompleteVisibility(true);
			baseToolBarControl1.SetMoveDownVisibility(true);
			baseToolBarControl1.SetMoveUpVisibility(true);


			// Keeps the list view's initial view so that View returns a value before any
			// ChangeView or refresh.
			m_oView = this.baseListViewControl1.View;

			// Custom toolstrip menuitems
			baseToolBarControl1.AddItems(this.baseListViewControl1.GetToolStripItems());

        }

		#endregion

		/// <summary>
		/// Passes the toolbar's source value unchanged to RunMachinesEvent subscribers.
		/// </summary>
		private void baseToolBarControl1_RunMachinesEvent(ScheduleControlSource FromWIP)
		{
			if(this.RunMachinesEvent != null)
			{
				this.RunMachinesEvent(FromWIP);
			}
		}

		/// <summary>
		/// Moving items is handled entirely inside the list view and raises no event here.
		/// </summary>
		private void baseToolBarControl1_MoveDownClick(object sender, EventArgs e)
		{
			baseListViewControl1.MoveDown();
		}

		private void baseToolBarControl1_MoveUpClick(object sender, EventArgs e)
		{
			baseListViewControl1.MoveUp();

		}

		/// <summary>
		/// With an empty selection the user gets a warning and nothing is raised. Otherwise the
		/// selection takes the same OnMarkAsComplete path as a release started from the list view.
		/// </summary>
		private void baseToolBarControl1_CompleteClick(object sender, EventArgs e)
		{
			System.Collections.ArrayList alSelected = this.baseListViewControl1.GetSelectedItems();
			if(alSelected.Count < 1)
			{
                ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
			}
			else
				OnMarkAsComplete(alSelected);
		}
		#region Custom Events Raised

		/// <summary>
		/// Places the list view 28 pixels down, under the 28-pixel toolbar, and anchors both to
		/// resize with the control. The report buttons are wired here, so they relay from
		/// construction, before Initialize.
		/// </summary>
		private void InitializeComponent()
		{
            this.baseListViewControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.BaseListViewControl();
            this.baseToolBarControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.BaseToolBarControl();
            this.SuspendLayout();
            // 
            // baseListViewControl1
            // 
            this.baseListViewControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.baseListViewControl1.Location = new System.Drawing.Point(0, 28);
            this.baseListViewControl1.Name = "baseListViewControl1";
            this.baseListViewControl1.Size = new System.Drawing.Size(908, 504);
            this.baseListViewControl1.TabIndex = 0;
            this.baseListViewControl1.ViewType = ZALDETIA.View.ViewTypes.Dispatch;
            // 
            // baseToolBarControl1
            // 
            this.baseToolBarControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.baseToolBarControl1.Location = new System.Drawing.Point(0, 0);
            this.baseToolBarControl1.Name = "baseToolBarControl1";
            this.baseToolBarControl1.Size = new System.Drawing.Size(908, 28);
            this.baseToolBarControl1.TabIndex = 16;
            this.baseToolBarControl1.ReportButtonClick += new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.DisplayReportsEventHandler(this.OnDisplayReports);
            this.baseToolBarControl1.ReportXmlButtonClick += new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.ExportReportXmlEventHandler(this.OnExportReportXml);
            // 
            // WIPControl
            // 
            this.Controls.Add(this.baseToolBarControl1);
            this.Controls.Add(this.baseListViewControl1);
            this.Name = "WIPControl";
            this.Size = new System.Drawing.Size(910, 531);
            this.ResumeLayout(false);

		}

		private void OnChangeCompletion(System.Collections.ArrayList items, DateTime completionDate)
		{
			if(ChangeCompletion != null)
			{
				ChangeCompletion(items, completionDate);
			}
		}

		protected void OnChangePlanShipDate(System.Collections.ArrayList items, 
			System.DateTime oDateTime)
		{
			if(ChangePlanShipDate != null)
			{
				ChangePlanShipDate(items, oDateTime);
			}
		}

		private void OnChangeLoadDate(System.Collections.ArrayList items, DateTime loadDate)
		{
			if(ChangeLoad != null)
			{
				ChangeLoad(items, loadDate);
			}
		}

		private void OnMarkAsRush(System.Collections.ArrayList items)
		{
			if(MarkAsRush != null)
			{
				MarkAsRush(items);
			}
		}

		private void OnSetBinLocation(System.Collections.ArrayList items)
		{
			if(SetBinLocation != null)
			{
				SetBinLocation(items);
			}
		}

        private void OnMoveToPending(System.Collections.ArrayList items)
        {
            if (ReleaseToPending != null)
            {
                ReleaseToPending(items);
            }
        }

        private void OnMarkAsComplete(System.Collections.ArrayList items)
        {
            if (ReleaseToComplete != null)
            {
                ReleaseToComplete(items);
            }
        }

        private void OnSaveSortOrder(System.Collections.ArrayList items)
        {
            if (SaveSortOrder != null)
            {
                SaveSortOrder(items);
            }
        }

		/// <summary>
		/// The view is cached before the event is raised, so a handler that reads View sees the new
		/// one.
		/// </summary>
		private void OnChangeView(IView view)
		{
			m_oView = view;
			if(ChangeView != null)
			{
				ChangeView(view);
			}
		}

		private void OnColumnClick(int ColumnNumber, System.Windows.Forms.SortOrder Order)
		{
			if(ColumnClick != null)
			{
				ColumnClick(ColumnNumber, Order);
			}
		}

		private void OnExportReportXml()
		{
			if(ExportReportXml != null)
			{
				ExportReportXml();
			}
		}

		private void OnDisplayReports()
		{
			if(DisplayReports != null)
			{
				DisplayReports();
			}
		}

		private void OnViewEditWorkOrder(IViewTag Tag)
		{
			if(ViewEditWorkOrder != null)
			{
				ViewEditWorkOrder(Tag);
			}
		}

		private void OnSort()
		{
			if(Sort != null)
			{
				Sort();
			}
		}

		private void OnRemoveOverridenSort()
		{
			if(RemoveOverridenSort != null)
			{
				RemoveOverridenSort();
			}
		}

		/// <summary>
		/// Forwards the toolbar's sender and args unchanged to RefreshControl subscribers.
		/// </summary>
		private void OnRefresh(Object sender, System.EventArgs e)
		{
			if(RefreshControl != null)
			{
				RefreshControl(sender,e);
			}
		}

		/// <summary>
		/// Button is passed by ref, so a value set by the host's handler flows back to the list
		/// view that raised the event.
		/// </summary>
		private void OnViewEditFilter(System.Collections.ArrayList oView, ref byte Button)
		{
			if(ViewEditFilter != null)
			{
				this.ViewEditFilter(oView,ref Button);
			}
		}

		/// <summary>
		/// Like OnViewEditFilter, a Button value set by a subscriber is returned to the list view
		/// through the ref argument.
		/// </summary>
		private void OnSearchFilter(Object Object,ref byte Button)
		{
			if(SearchFilter != null)
			{
				this.SearchFilter(Object,ref Button);
			}
		}
		/// <summary>
		/// Forwards the progress text to the list view.
		/// </summary>
		public void ProgressBar(System.String Value)
		{
			this.baseListViewControl1.ProgressBar(Value);
		}

		/// <summary>
		/// Sets m_eViewType directly and not through ViewType, because the list view receives the
		/// type as an argument here. m_oView is updated only after the list view refresh returns.
		/// </summary>
		public void RefreshListView(IView oIView, ViewTypes viewType, String scheduleID, String scheduleViewID, System.Boolean CreateDummy, System.Int32 PageNumber)
		{
			m_eViewType = viewType;
			this.baseListViewControl1.RefreshListView(oIView, m_eViewType, scheduleID, scheduleViewID, CreateDummy, PageNumber);
			m_oView = oIView;
		}

        /// <summary>
        /// Same ref pass-through as OnSearchFilter, but it raises SearchAgain.
        /// </summary>
        private void OnSearchAgain(object Object, ref byte Button)
        {
            if (this.SearchAgain != null)
            {
                this.SearchAgain(Object, ref Button);
            }
        }

		#endregion Custom Events Raised
	}

}
