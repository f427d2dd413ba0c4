/*
 * Hosts a list view and a toolbar as one scheduling control, stacking the toolbar above the list,
 * and passes most public calls straight through to the list view. Initialize stores the caller's
 * application objects, data access, configuration, edit flag and view type, then hands them to the
 * children and subscribes to their events. Each child event is re-raised through an event of the
 * same kind on this control, so a host only has to subscribe here. The current view is cached in
 * m_oView and replaced on initialization, on RefreshListView and whenever the list view raises
 * ChangeView.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.ApplicationObject;
using ZALDETIA.InventoryManager;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class AllControl : UserControl
    {
        clsApplicationObject m_clsAppObject;
        ZALDETIA.InventoryManager.ApplicationObject m_InvAppObject;

        public event SearchFilterEventHandler SearchAgain;
        public event ChangeViewEventHandler ChangeView;
        public event ZALDETIAColumnClickEventHandler ColumnClick;
        public event ExportReportXmlEventHandler ExportReportXml;
        public event DisplayReportsEventHandler DisplayReports;
        public event ViewEditWorkOrderEventHandler ViewEditWorkOrder;
        public event EventHandler RefreshControl;
        public event OnViewEditFilterEventHandler ViewEditFilter;
        public event SearchFilterEventHandler SearchFilter;
        public event OnSortHandler Sort;
        public event OnRemoveOverridenSortHandler RemoveOverridenSort;

        BaseDataAccess m_oDataAccess;
        SchedulerConfiguration m_oConfig;

        bool m_bEditMode;
        ZALDETIA.View.IView m_oView ;
        ViewTypes m_eViewType;
        /// <summary>
        /// Fixed to Shipped by the constructor and passed to the list view during initialization;
        /// nothing shown here changes it afterwards.
        /// </summary>
        protected AssemblyStatus m_eCurrentStatus;

        private BaseListViewControl baseListViewControl1;
        private BaseToolBarControl baseToolBarControl1;
        private System.ComponentModel.Container components = null;

        public  AllControl()
        {
            InitializeComponent();
            m_eCurrentStatus = AssemblyStatus.Shipped;		
        }

        /// <summary>
        /// Setting this also pushes the value to the list view when the list view exists, so the
        /// two stay in step.
        /// </summary>
        public ViewTypes ViewType
        {
            get
            {
                return m_eViewType;
            }
            set
            {
                m_eViewType = value;
                if (this.baseListViewControl1 != null)
                {
                    baseListViewControl1.ViewType = m_eViewType;
                }

            }

        }

        public void SetItems(ArrayList ItemID)
        {
            this.baseListViewControl1.SetItems(ItemID);
        }
        /// <summary>
        /// Delegates with true as the status argument; use the two-argument overload to pass false.
        /// </summary>
        public IView GetViewPreference(string gScheduleID)
        {
            return this.baseListViewControl1.GetViewPreference(gScheduleID,true);
        }
        public void SetFocusItems()
        {
            this.baseListViewControl1.SetFocusItems();
        }
        public IView GetViewPreference(string gScheduleID,bool Status)
        {
            return this.baseListViewControl1.GetViewPreference(gScheduleID,Status);
        }
        public void DisableMenuDisplay()
        {
            this.baseListViewControl1.DisableMenu();
        }
        public void EnableMenuDisplay()
        {
            this.baseListViewControl1.EnableMenu();
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// All arguments are kept in fields before InitializeControls runs, because that method
        /// reads them from the fields. The relay handlers are added on every call, so a second call
        /// subscribes them a second time.
        /// </summary>
        public void Initialize(clsApplicationObject ClsAppObject, 
            BaseDataAccess oDataAccess, 
            SchedulerConfiguration oConfig,
            bool editMode,
            ViewTypes viewType,
            ZALDETIA.InventoryManager.ApplicationObject InvAppObject)
        {
            m_clsAppObject = ClsAppObject;
            m_InvAppObject = InvAppObject;

            m_oDataAccess = oDataAccess;
            m_oConfig = oConfig;
            m_bEditMode = editMode;
            m_eViewType = viewType;
            InitializeControls();
           
        }
        /// <summary>
        /// Holds whatever view was last set by initialization, RefreshListView or ChangeView; it is
        /// null until Initialize has run.
        /// </summary>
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
            get
            {
                return baseListViewControl1.SorterObjects;
            }
        }

        #region Private Internal Functions
        /// <summary>
        /// The list view is initialized first because the toolbar's extra items and the cached view
        /// both come from it afterwards. The toolbar gets its application object before AddItems is
        /// called.
        /// </summary>
        private void InitializeControls()
        {

            this.baseListViewControl1.Initialize(m_clsAppObject,
                                                 m_oDataAccess,
                                                 m_eCurrentStatus,
                                                 m_eViewType,
                                                 m_InvAppObject,
                                                 m_oConfig);

            // Each child event is routed to a private relay that raises the matching public event
            // of this control.
            this.baseListViewControl1.ViewEditWorkOrder += new ViewEditWorkOrderEventHandler(this.OnViewEditWorkOrder);  
            this.baseListViewControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(this.OnColumnClick);
            this.baseListViewControl1.ViewEditFilter += new OnViewEditFilterEventHandler(this.OnViewEditFilter);
            this.baseListViewControl1.Sort += new OnSortHandler(this.OnSort);
            this.baseListViewControl1.RemoveOverridenSort += new OnRemoveOverridenSortHandler(this.OnRemoveOverridenSort);
            this.baseListViewControl1.SearchFilter += new SearchFilterEventHandler(this.OnSearchFilter);
            this.baseListViewControl1.SearchAgain += new SearchFilterEventHandler(this.OnSearchAgain);
            this.baseListViewControl1.ChangeView += new ChangeViewEventHandler(this.OnChangeView);
           
            // The toolbar's report, XML export and refresh buttons are relayed the same way as the
            // list view's events.
            this.baseToolBarControl1.ReportXmlButtonClick += new ExportReportXmlEventHandler(this.OnExportReportXml);
            this.baseToolBarControl1.ReportButtonClick += new DisplayReportsEventHandler(this.OnDisplayReports);
            this.baseToolBarControl1.RefreshClick += new EventHandler(this.OnRefresh);
            this.baseToolBarControl1.Initialize(m_clsAppObject);

            this.baseToolBarControl1.AddItems(baseListViewControl1.GetToolStripItems());
            // Reading View only after the list view's Initialize means the cache holds the view
            // that the list view set up.
            m_oView = this.baseListViewControl1.View ;

        }        
        /// <summary>
        /// The toolbar is 28 pixels high at the top, and the list view starts at y = 28, so the
        /// list sits directly below it. The list is anchored on all four sides so it resizes with
        /// the control, while the toolbar keeps its height.
        /// </summary>
        private void InitializeComponent()
        {
            this.baseListViewControl1 = new BaseListViewControl();
            this.baseToolBarControl1 = new BaseToolBarControl();
            this.SuspendLayout();
            // 
            // baseListViewControl1
            // 
            this.baseListViewControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.baseListViewControl1.Location = new System.Drawing.Point(0, 28);
            this.baseListViewControl1.Name = "baseListViewControl1";
            this.baseListViewControl1.Size = new System.Drawing.Size(868, 463);
            this.baseListViewControl1.TabIndex = 0;
            this.baseListViewControl1.ViewType = default(ViewTypes);
            // 
            // baseToolBarControl1
            // 
            this.baseToolBarControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.baseToolBarControl1.Location = new System.Drawing.Point(0, 0);
            this.baseToolBarControl1.Name = "baseToolBarControl1";
            this.baseToolBarControl1.Size = new System.Drawing.Size(868, 28);
            this.baseToolBarControl1.TabIndex = 1;
            // 
            // AllControl
            // 
            this.Controls.Add(this.baseToolBarControl1);
            this.Controls.Add(this.baseListViewControl1);
            this.Name = "AllControl";
            this.Size = new System.Drawing.Size(912, 528);
            this.ResumeLayout(false);
        }
        /// <summary>
        /// Every relay below follows the same pattern: if nothing has subscribed to this control's
        /// event, the child's event is silently dropped.
        /// </summary>
        private void OnViewEditWorkOrder(ZALDETIA.View.IViewTag Tag)
        {
            if (this.ViewEditWorkOrder != null)
            {
                this.ViewEditWorkOrder(Tag);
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
        private void OnColumnClick(int ColumnNumber, System.Windows.Forms.SortOrder Order)
        {
            if (this.ColumnClick != null)
            {
                this.ColumnClick(ColumnNumber, Order);
            }
        }
        private void OnExportReportXml()
        {
            if (this.ExportReportXml != null)
            {
                this.ExportReportXml();
            }
        }
        private void OnDisplayReports()
        {
            if (this.DisplayReports != null)
            {
                this.DisplayReports();
            }
        }
        /// <summary>
        /// Passes the toolbar's own sender and arguments through unchanged, so subscribers see the
        /// toolbar as the sender.
        /// </summary>
        private void OnRefresh(object sender, EventArgs e)
        {
            if (RefreshControl != null)
            {
                this.RefreshControl(sender, e);
            }
        }
        /// <summary>
        /// Button is passed by reference, so a value set by a subscriber here goes back to the list
        /// view that raised the event.
        /// </summary>
        void OnViewEditFilter(ArrayList oView, ref byte Button)
        {
            if (ViewEditFilter != null)
            {
                ViewEditFilter(oView, ref Button);
            }
        }
        void OnSearchFilter(object Object, ref byte Button)
        {
            if (SearchFilter != null)
            {
                SearchFilter(Object, ref Button);
            }
        }
        #endregion


        #region Public InterFace Functions
        public void ProgressBar(string Value)
        {
            this.baseListViewControl1.ProgressBar(Value);
        }
        /// <summary>
        /// The view type is stored before the list view is refreshed, and the cached view is
        /// replaced only after the refresh call returns.
        /// </summary>
        public void RefreshListView(IView oIView, ViewTypes viewType, string scheduleID,string scheduleViewID, bool CreateDummy, int PageNumber)
        {
            m_eViewType = viewType;
            this.baseListViewControl1.RefreshListView(oIView, m_eViewType,scheduleID, scheduleViewID, CreateDummy, PageNumber);
            m_oView = oIView;
        }
        #endregion
        /// <summary>
        /// Like OnSearchFilter, the ref Button lets the subscriber's choice flow back to the list
        /// view.
        /// </summary>
        private void OnSearchAgain(object Object, ref Byte Button)
        {
            if (SearchAgain != null)
            {
                this.SearchAgain(Object,ref Button);
            }
        }
        /// <summary>
        /// The cache is updated before the event is raised, so a subscriber that reads View during
        /// the event sees the new view.
        /// </summary>
        private void OnChangeView(IView view)
        {
            m_oView = view;
            if (this.ChangeView != null)
            {
                this.ChangeView(view);
            }
        }
    }
}
