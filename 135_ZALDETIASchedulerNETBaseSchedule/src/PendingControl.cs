/*
 * A user control that shows pending items in a list view under a toolbar, and passes what happens
 * in those two children to the hosting form. The constructor fixes the status to pending;
 * Initialize must then store the shared application, data-access and configuration objects before
 * InitializeControls hands them to the list view and subscribes the forwarding handlers. Until
 * Initialize runs, no child event reaches the host. Almost every child event is raised again
 * unchanged through an event of the same shape on this control. The release button is the
 * exception: it checks the selection first, and it is enabled only when the user's permission
 * allows it.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.View;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.InventoryManager;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	/// <summary>
	/// Summary description for PendingControl.
	/// </summary>
	public partial class PendingControl : System.Windows.Forms.UserControl
	{
        #region Initilize
        #region Event
        /// <summary>
        /// Events the host subscribes to instead of the child controls; the handlers in the Invoke
        /// region raise them, always checking first that a subscriber exists.
        /// </summary>
        public event SearchFilterEventHandler SearchAgain;
        public event ChangeHoldEventHandler ChangeToHold;
        public event ChangeDateEventHandler ChangePlanShipDate;
        public event ChangeViewEventHandler ChangeView;
        public event ChangeStartEventHandler ChangeStart;
        public event ChangeCompletionEventHandler ChangeCompletion;
        public event ChangeLoadDateEventHandler ChangeLoad;
        public event OnViewEditFilterEventHandler ViewEditFilter;
        public event SearchFilterEventHandler SearchFilter;
        public event MarkAsRushEventHandler MarkAsRush;
        public event ViewPurchasedPartsEventHandler ViewPurchasedParts;
		public event ReleaseToWIPEventHandler ReleaseToWIP;
        public event ZALDETIAColumnClickEventHandler ColumnClick;
        public event ExportReportXmlEventHandler ExportReportXml;  
        public event DisplayReportsEventHandler DisplayReports;
        public event ViewEditWorkOrderEventHandler ViewEditWorkOrder;
        public event OnSortHandler Sort;
        public event OnRemoveOverridenSortHandler RemoveOverridenSort;
        public event ShowModelEventHandler DisplayModel;
		public event OnMoveItemEventHandler MoveItem;
		public event OnRemoveItemEventHandler RemoveItem;
		public event OnAddItemEventHandler AddItem;
        public event System.EventHandler RefreshControl;
        public event System.EventHandler Barcoding;
        public event LoadBalanceEventHandler LoadBalance;
        #endregion
        private clsApplicationObject m_clsAppObject;
        private ZALDETIA.InventoryManager.ApplicationObject m_InvAppObject;
        /// <summary>
        /// Whether the current user may release to WIP; false until SetUserSecurity reads the
        /// permission, and combined with the caller's flag in EnabledButton.
        /// </summary>
        private bool m_bbtnRelease = false;
        private BaseDataAccess m_oDataAccess;
        private SchedulerConfiguration m_oConfig;
        private bool m_bEditMode;
        private IView m_oView;
        /// <summary>
        /// View type handed to the list view at initialization; RefreshListView and the ViewType
        /// setter keep it in step with the list view.
        /// </summary>
        private ViewTypes m_eViewType;
        /// <summary>
        /// Set once in the constructor and passed to the list view's Initialize, so the list view
        /// is configured for pending items.
        /// </summary>
        private AssemblyStatus m_eCurrentStatus;

        public PendingControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
            // Must be assigned here, before the host calls Initialize, because InitializeControls
            // reads it when initializing the list view.
            m_eCurrentStatus = AssemblyStatus.ePending;
        }

        /// <summary>
        /// Fields are stored first because InitializeControls reads them. Security is applied last,
        /// so the release button's enabled state is set after InitializeControls has made it
        /// visible.
        /// </summary>
        public void Initialize(clsApplicationObject ClsAppObject, BaseDataAccess oDataAccess, SchedulerConfiguration oConfig, bool editMode, ViewTypes viewType, ZALDETIA.InventoryManager.ApplicationObject InvAppObject)
		{
			m_clsAppObject = ClsAppObject;		
            m_InvAppObject = InvAppObject;
			m_oDataAccess = oDataAccess;
			m_oConfig = oConfig;
			m_bEditMode = editMode;
			m_eViewType = viewType;
			InitializeControls();
			SetUserSecurity();
        }

        public ViewTypes ViewType
        {
            get { return m_eViewType; }
            set 
            { 
                m_eViewType = value; 
                // The local value is updated in every case; it is only pushed to the list view
                // when that child exists.
                if (baseListViewControl1 != null)
                {
                    baseListViewControl1.ViewType = m_eViewType;
                }
            }
        }

        /// <summary>
        /// Applies the current flag, then reads the "MPSchReleaseToWIPBatch" permission when an
        /// application object is present, and applies the flag again. With no application object
        /// the flag keeps its earlier value, which is false on the first call.
        /// </summary>
        private void SetUserSecurity()
        {
            SetSecurityToControl();
            if (m_clsAppObject != null)
            {
                m_bbtnRelease = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPSchReleaseToWIPBatch");
            }
            SetSecurityToControl();
        }

        private void SetSecurityToControl()
        {
            // Only the enabled state is set here; InitializeControls sets the button's visibility.
            baseToolBarControl1.SetReleaseEnabled(m_bbtnRelease);
        }

        public void SetFocusItems()
        {
            baseListViewControl1.SetFocusItems();
        }

        /// <summary>
        /// Same as the two-argument overload, with Status passed as true.
        /// </summary>
        public IView GetViewPreference(string gScheduleID)
        {
            return baseListViewControl1.GetViewPreference(gScheduleID, true);
        }

        public IView GetViewPreferenceRelatedSchedule(string gScheduleID)
        {
            return baseListViewControl1.GetViewPreferenceRelatedSchedule(gScheduleID, true);
        }

        public IView GetViewPreference(string gScheduleID, bool Status)
        {
            return baseListViewControl1.GetViewPreference(gScheduleID, Status);
        }

        public void DisableMenuDisplay()
        {
            baseListViewControl1.DisableMenu();
        }

        public void EnableMenuDisplay()
        {
            baseListViewControl1.EnableMenu();
        }

        /// <summary>
        /// The argument works inverted: enabled = true always disables release, and enabled = false
        /// enables it only when the user has the permission. For example, false with permission
        /// gives enabled; false without permission gives disabled.
        /// </summary>
        public void EnabledButton(bool enabled)
        {
            baseToolBarControl1.SetReleaseEnabled(!enabled && m_bbtnRelease);
        }

        /// <summary>
        /// The view type is stored before the list view refresh. The passed view becomes the one
        /// the View property returns once the refresh has been called.
        /// </summary>
        public void RefreshListView(IView oIView, ViewTypes viewType, string scheduleID, string scheduleViewID, bool CreateDummy, int PageNumber)
        {
            m_eViewType = viewType;
            baseListViewControl1.RefreshListView(oIView, m_eViewType, scheduleID, scheduleViewID, CreateDummy, PageNumber);
            m_oView = oIView;
        }

        /// <summary>
        /// reurns IView created by user control
        /// </summary>
        public IView View
        {
            // Taken from the list view during initialization, then replaced by RefreshListView and
            // by view changes the list view reports.
            get { return m_oView; }
        }

        public void StartSearch()
        {
            baseListViewControl1.StartSearch();
        }

        public ArrayList GetSelectedItems()
        {
            return baseListViewControl1.GetSelectedItems();
        }

        public void SetCurrentView(string currentView)
        {
            baseListViewControl1.SetCurrentView(currentView);
        }

        public void SaveUserPreferences(ArrayList alColumns)
        {
            baseListViewControl1.SaveUserPreferences(alColumns);
        }

        public ArrayList SorterObjects
        {
            get { return baseListViewControl1.SorterObjects; }
        }

        /// <summary>
        /// The list view's Initialize comes before its events are subscribed. Handlers are added
        /// with +=, so every further call of Initialize adds one more subscription, and each child
        /// event is then forwarded once per call.
        /// </summary>
        private void InitializeControls()
        {
            baseListViewControl1.Initialize(m_clsAppObject, m_oDataAccess, m_eCurrentStatus, m_eViewType, m_InvAppObject, m_oConfig);
            baseListViewControl1.ChangeStart += new ChangeStartEventHandler(OnChangeStart);
            baseListViewControl1.ChangeCompletion += new ChangeCompletionEventHandler(OnChangeCompletion);
            baseListViewControl1.ChangePlanShipDate += new ChangeDateEventHandler(OnChangePlanShipDate);
            baseListViewControl1.ChangeToHold += new ChangeHoldEventHandler(OnChangeToHold);
            baseListViewControl1.ChangeLoad += new ChangeLoadDateEventHandler(OnChangeLoadDate);
            baseListViewControl1.ViewEditFilter += new OnViewEditFilterEventHandler(OnViewEditFilter);
            baseListViewControl1.ChangeView += new ChangeViewEventHandler(OnChangeView);
            baseListViewControl1.MarkAsRush += new MarkAsRushEventHandler(OnMarkAsRush);
            baseListViewControl1.ViewPurchasedParts += new ViewPurchasedPartsEventHandler(OnViewPurchasedParts);
            baseListViewControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(OnColumnClick);
            baseListViewControl1.ViewEditWorkOrder += new ViewEditWorkOrderEventHandler(OnViewEditWorkOrder);
            baseListViewControl1.Sort += new OnSortHandler(OnSort);
            baseListViewControl1.RemoveOverridenSort += new OnRemoveOverridenSortHandler(OnRemoveOverridenSort);
            baseListViewControl1.MoveItem += new OnMoveItemEventHandler(OnMoveItem);
            baseListViewControl1.RemoveItem += new OnRemoveItemEventHandler(OnReMoveItem);
            baseListViewControl1.AddItem += new OnAddItemEventHandler(OnAddItem);
            baseListViewControl1.SearchFilter += new SearchFilterEventHandler(OnSearchFilter);
            baseListViewControl1.SearchAgain += new SearchFilterEventHandler(OnSearchAgain);
            baseListViewControl1.LoadBalance += new LoadBalanceEventHandler(OnLoadBalance);
            baseToolBarControl1.Initialize(m_clsAppObject);
            baseToolBarControl1.ReportXmlButtonClick += new ExportReportXmlEventHandler(OnExportReportXml);
            baseToolBarControl1.ReportButtonClick += new DisplayReportsEventHandler(OnDisplayReports);
            baseToolBarControl1.ModelButtonClick += new ModelEventHandler(OnDisplayModel);
            baseToolBarControl1.RefreshClick += new System.EventHandler(OnRefresh);
            baseToolBarControl1.BarcodingClick += new System.EventHandler(OnScanBarcode);
            baseToolBarControl1.ReleaseClick += new System.EventHandler(OnReleaseClick);
            baseToolBarControl1.MoveUpClick += new System.EventHandler(baseToolBarControl1_MoveUpClick);
            baseToolBarControl1.MoveDownClick += new System.EventHandler(baseToolBarControl1_MoveDownClick);
            // Makes the release and move buttons visible; whether release is enabled is decided
            // afterwards by SetUserSecurity.
            baseToolBarControl1.SetReleaseVisibility(true);
            baseToolBarControl1.SetMoveUpVisibility(true);
            baseToolBarControl1.SetMoveDownVisibility(true);
            // Read after the list view's Initialize, so it holds the view the list view set up.
            m_oView = baseListViewControl1.View;
            // Shows the list view's own tool strip items in the toolbar as well.
            baseToolBarControl1.AddItems(baseListViewControl1.GetToolStripItems());
        }

        /// <summary>
        /// Toolbar move buttons act directly on the list view, and no host event is raised for
        /// them.
        /// </summary>
        void baseToolBarControl1_MoveDownClick(object sender, EventArgs e)
        {
            baseListViewControl1.MoveDown();
        }

        void baseToolBarControl1_MoveUpClick(object sender, EventArgs e)
        {
            baseListViewControl1.MoveUp();
        }
        #endregion

        public void SetItems(ArrayList ItemID)
        {
            baseListViewControl1.SetItems(ItemID);
        }

        private void btnUp_Click(object sender, System.EventArgs e)
		{
            baseListViewControl1.MoveUp();
		}

		private void btnDown_Click(object sender, System.EventArgs e)
		{
            baseListViewControl1.MoveDown();
        }

        #region Invoke
        private void OnChangeStart(ArrayList items, DateTime startDate, string shiftID)
        {
            // Raising an event with no subscribers would throw a NullReferenceException; this
            // check turns it into a no-op. Every forwarding handler below follows the same
            // pattern.
            if (ChangeStart != null)
            {
                ChangeStart(items, startDate, shiftID);
            }
        }

        private void OnChangeCompletion(ArrayList items, DateTime completionDate)
        {
            if (ChangeCompletion != null)
            {
                ChangeCompletion(items, completionDate);
            }
        }

        protected void OnChangePlanShipDate(ArrayList items, DateTime oDateTime)
        {
            if (ChangePlanShipDate != null)
            {
                ChangePlanShipDate(items, oDateTime);
            }
        }

        protected void OnChangeToHold(ArrayList items, bool bHold)
        {
            if (ChangeToHold != null)
            {
                ChangeToHold(items, bHold);
            }
        }

        private void OnChangeLoadDate(ArrayList items, DateTime loadDate)
        {
            if (ChangeLoad != null)
            {
                ChangeLoad(items, loadDate);
            }
        }

        /// <summary>
        /// Button is passed by reference, so a value the host handler writes goes back to the list
        /// view that raised the event.
        /// </summary>
        private void OnViewEditFilter(ArrayList oView, ref Byte Button)
        {
            if (ViewEditFilter != null)
            {
                ViewEditFilter(oView, ref Button);
            }
        }

        private void OnSearchFilter(object Object, ref Byte Button)
        {
            if (SearchFilter != null)
            {
                SearchFilter(Object, ref Button);
            }
        }

        private void OnDisplayModel()
        {
            if (DisplayModel != null)
            {
                // Ignores whatever the toolbar reports and always tells the host to show the model
                // for the pending status.
                DisplayModel(AssemblyStatus.ePending);
            }
        }

        private void OnMoveItem(ArrayList items)
        {
            if (MoveItem != null)
            {
                MoveItem(items);
            }
        }

        private void OnReMoveItem(ArrayList items)
        {
            if (RemoveItem != null)
            {
                RemoveItem(items);
            }
        }

        private void OnAddItem(ArrayList items)
        {
            if (AddItem != null)
            {
                AddItem(items);
            }
        }

        private void OnMarkAsRush(ArrayList items)
        {
            if (MarkAsRush != null)
            {
                MarkAsRush(items);
            }
        }

        private void OnViewPurchasedParts(ArrayList items)
        {
            if (ViewPurchasedParts != null)
            {
                ViewPurchasedParts(items);
            }
        }

        private void OnChangeView(IView view)
        {
            // The stored view is replaced before the host is notified, so a host handler that
            // reads View already sees the new one.
            m_oView = view;
            if (ChangeView != null)
            {
                ChangeView(view);
            }
        }

        private void OnColumnClick(int ColumnNumber, SortOrder Order)
        {
            if (ColumnClick != null)
            {
                ColumnClick(ColumnNumber, Order);
            }
        }

        private void OnExportReportXml()
        {
            if (ExportReportXml != null)
            {
                ExportReportXml();
            }
        }

        private void OnDisplayReports()
        {
            if (DisplayReports != null)
            {
                DisplayReports();
            }
        }

        private void OnViewEditWorkOrder(IViewTag Tag)
        {
            if (ViewEditWorkOrder != null)
            {
                ViewEditWorkOrder(Tag);
            }
        }

        private void OnSort()
        {
            if (Sort != null)
            {
                Sort();
            }
        }

        private void OnRemoveOverridenSort()
        {
            if (RemoveOverridenSort != null)
            {
                RemoveOverridenSort();
            }
        }

        private void OnRefresh(object sender, EventArgs e)
        {
            if (RefreshControl != null)
            {
                RefreshControl(sender, e);
            }
        }

        private void OnReleaseClick(object sender, EventArgs e)
        {
            // Three outcomes are possible. With no selection and the list not on hold, a warning
            // is shown. With no selection while the list is on hold, nothing happens and no
            // message is shown. With at least one selected item, ReleaseToWIP is raised with that
            // list.
            ArrayList SelectedItems = baseListViewControl1.GetSelectedItems();
			if (SelectedItems.Count == 0 && !baseListViewControl1.StatusHold)
            {
                ZALDETIABox.Show("Please select at least one item !", "Warning", MessageBoxButtons.OK);
                return; 
            }
			else if (SelectedItems.Count != 0)
			{
				if(ReleaseToWIP != null)
				{
					ReleaseToWIP(SelectedItems);
				}
            }
        }

        private void OnScanBarcode(object sender, EventArgs e)
        {
            if (Barcoding != null)
            {
                Barcoding(sender, e);
            }
        }

        /// <summary>
        /// Passes the text straight to the list view, which decides how it is displayed.
        /// </summary>
        public void ProgressBar(string Value)
        {
            baseListViewControl1.ProgressBar(Value);
            
        }

        /// <summary>
        /// Same by-reference forwarding as OnSearchFilter, but for the list view's repeated search.
        /// </summary>
        void OnSearchAgain(Object Object, ref Byte Button)
        {
            if (SearchAgain != null)
            {
                SearchAgain(Object, ref Button);
            }
        }

        /// <summary>
        /// Passes the list view's items to the host unchanged for load balancing.
        /// </summary>
        void OnLoadBalance(ArrayList items)
        {
            if (LoadBalance != null)
            {
                LoadBalance(items);
            }

        }
        #endregion

    }
}
