/*
 * Hosts a master-schedule tree beside tabbed child schedule controls (pending, WIP, complete, all
 * and batched) and routes work between them. Initialize stores the shared application, data access
 * and configuration objects. IntializeControls then passes them to every child control, subscribes
 * this control's handlers to their events, fills the date filter list and builds the tree, after
 * which tabs are dropped according to the configuration. The m_bShowAll flag and
 * m_eCurrentStatusView together pick which child receives searches, view preference lookups and
 * preference saves. RunMachines turns selected WIP items or selected batches into machine output
 * or release queue entries, and Initialize has to run first because the other methods read the
 * fields it sets.
 */
using System;
using System.Threading;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.InventoryManager;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.Preference;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;
using ZALDETIA.User;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	/// <summary>
	/// Summary description for MainSchedulesControl.
	/// </summary>
    public partial class MainSchedulesControl : System.Windows.Forms.UserControl
	{
		private const Int32 m_PageSizeAll = 750;		// Purpose of this variable is to prevent memory consumption
		private string m_sBatchName = "";
		private System.Collections.ArrayList m_SelectedItemsWithArrayList;
		private int m_positionScroll;
		
		private ZALDETIA.View.ListViewPagingList m_ListViewPagingList;
		
		#region Events		
		public event OnViewEditFilterEventHandler ViewEditFilter;
		public event SearchFilterEventHandler SearchFilter;
		/// <summary>
		/// Raised by InitializeScheduleList with the schedule name after a fixed prefix, and only
		/// when it picks the first node itself and a handler is subscribed.
		/// </summary>
		public event UpdateMainTitleHandler UpdateTitle;
		#endregion
		#region Variables
		private System.Threading.Thread m_Thread;
		private System.Windows.Forms.Timer m_Timer;
		private TabPreference m_TabPreference;

		private ZALDETIA.InventoryManager.ApplicationObject m_InvAppObject;

		private ZALDETIA.ApplicationObject.clsApplicationObject m_clsAppObject;

		private bool m_StatusSelected;
		
		private BaseDataAccess m_oDataAccess;
		private SchedulerConfiguration m_oConfig;
		private bool m_bEditMode;
		private IView m_oView;
		
		private ViewTypes m_eCurrentViewType;
		/// <summary>
		/// Null after Initialize until InitializeScheduleList selects a first node;
		/// GetViewPreference and RunMachines read its ScheduleID, so they need it set.
		/// </summary>
		private MasterSchedule m_oCurrentMasterSchedule;
		private MasterScheduleList m_alMasterSchedules;
		private ParentMasterScheduleList m_alParentMasterSchedules;

		private bool m_bOnChangeView;
        /// <summary>
        /// Starts as Pending in Initialize; together with m_bShowAll it decides which child control
        /// StartSearch, GetViewPreference and SaveUserPreferences call, and it is passed to the
        /// count query in GetCountSearch.
        /// </summary>
        private AssemblyStatus m_eCurrentStatusView;
		/// <summary>
		/// False from the constructor; when true it wins over m_eCurrentStatusView and routes those
		/// same calls to allControl1.
		/// </summary>
		private bool m_bShowAll;
		/// <summary>
		/// Set from the date type combo box and passed, with m_dtStartDate and m_dtEndDate, to
		/// GetCountMasterScheduleViewList.
		/// </summary>
		private FilterTypeDateSchedule m_eDateFilterType;
		private System.DateTime m_dtStartDate;
		private System.DateTime m_dtEndDate;
		
		#endregion
		/// <summary>
		/// The node highlighted as the user's choice; after the tree is rebuilt,
		/// InitializeScheduleList looks up its replacement by its Name and its parent's Name and
		/// stores that replacement here.
		/// </summary>
		private TreeNode m_oSelectedNode;
		private System.Collections.ArrayList AssBatchOrders;

		#region Constructors
        public MainSchedulesControl()
		{
			///
			/// Required for Windows Form Designer support
			///

			InitializeComponent();
			m_bShowAll = false;

			this.m_Timer = new System.Windows.Forms.Timer();
			// 30000 ms gives 30 seconds between ticks; the timer is created and wired here but not
			// started in the constructor.
			m_Timer.Interval = 30000;			
			m_Timer.Tick += new EventHandler(this.TimerEventProcessor);
		}
		#endregion
		#region IDisposable Members
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Runs before the disposing check, so it happens on the finalizer path as well as on
			// an explicit Dispose.
			AbortThreadAll();

			if(disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Initialization and Clean Up Methods
		/// <summary>
		/// Must be called before the control is used, and the field assignments have to come before
		/// IntializeControls, which hands these same objects to each child control. Each tab is
		/// removed on its own flag: Complete when ShowTabCompleteOnSchedule is false, All when
		/// ShowTabAllOnSchedule is false (in either branch), Batched when
		/// BackgroundReleaseSchedules is false.
		/// </summary>
		public void Initialize(clsApplicationObject ClsAppObject, BaseDataAccess oDataAccess, SchedulerConfiguration oConfig, bool editMode, ZALDETIA.InventoryManager.ApplicationObject InvAppObject)
		{
			this.m_clsAppObject = ClsAppObject;

			m_InvAppObject = InvAppObject;
						
			m_oDataAccess = oDataAccess;
			m_oConfig = oConfig;
			m_bEditMode = editMode;
            // These defaults are what the child controls receive: every child is initialized with
            // the Assembly view type, even if the first schedule picked in the tree later changes
            // m_eCurrentViewType to WorkOrder.
            m_eCurrentStatusView = AssemblyStatus.Pending;
			m_eCurrentViewType = ViewTypes.Assembly;
			m_oCurrentMasterSchedule = null;
			IntializeControls();
			if (!m_oConfig.ShowTabCompleteOnSchedule)
			{
				// RemoveByKey finds the tab page by its Name property.
				tabSchedules.TabPages.RemoveByKey(this.tpComplete.Name);
				if(!m_oConfig.ShowTabAllOnSchedule)
				{
					tabSchedules.TabPages.RemoveByKey(this.tpAll.Name);
				}
			}else if(!m_oConfig.ShowTabAllOnSchedule)
			{
				tabSchedules.TabPages.RemoveByKey(this.tpAll.Name);
			}
			if(!m_oConfig.BackgroundReleaseSchedules)
			{
				tabSchedules.TabPages.RemoveByKey(this.tpBatched.Name);
			}
		}

		public void RefreshControl()
		{
			// Refreshing runs the Find button's click handler with empty event arguments, so a
			// refresh repeats the same search path.
			this.btnFind_Click(this, new System.EventArgs());
		}

		private void StartSearch()
		{
			// m_bShowAll takes precedence over the status; any status other than Pending, WIP or
			// Complete starts no search.
			if(m_bShowAll)
			{
				allControl1.StartSearch();
				return;
			}
			switch(m_eCurrentStatusView)
			{
                case AssemblyStatus.Pending:
					this.pendingControl1.StartSearch();
					break;
                case AssemblyStatus.WIP:
					this.wipControl1.StartSearch();
					break;
                case AssemblyStatus.Complete:
					this.completeControl1.StartSearch();
					break;
			}
		}

		/// <summary>
		/// Asks the active child for the view saved for the current schedule, keyed by ScheduleID
		/// as a string. It dereferences m_oCurrentMasterSchedule, so a schedule must be selected;
		/// it returns null for a status without a matching control when m_bShowAll is false.
		/// </summary>
		private ZALDETIA.View.IView GetViewPreference()
		{
		    if(m_bShowAll)
			{
				return this.allControl1.GetViewPreference(m_oCurrentMasterSchedule.ScheduleID.ToString(), false);
			}

			switch(m_eCurrentStatusView)
			{
                case AssemblyStatus.Pending:
					return this.pendingControl1.GetViewPreference(m_oCurrentMasterSchedule.ScheduleID.ToString(), false);					
                case AssemblyStatus.WIP:
					return this.wipControl1.GetViewPreference(m_oCurrentMasterSchedule.ScheduleID.ToString(), false);					
                case AssemblyStatus.Complete:
					return this.completeControl1.GetViewPreference(m_oCurrentMasterSchedule.ScheduleID.ToString(), false);
				default:
					return null;
			}
		}

		/// <summary>
		/// Returns the index of the first field whose text, lowercased, equals "start date", or -1
		/// when there is none; for fields Name, Start Date, START DATE it returns 1.
		/// </summary>
		private int GetFontColor(ZALDETIA.View.IView View)
		{
            int iFontColorIdx = -1;
            for(int i=0; i<View.Fields.Count; i++)
            {
                if (View.Fields[i].ToString().ToLower() == "start date")
                {
                    iFontColorIdx = i;
                    break;
                }
            }
			return iFontColorIdx;
		}
		/// <summary>
		/// Reloads both schedule lists; any of the five listed exception types is shown to the user
		/// and ends the method, so if the first call fails the parent list keeps its old value.
		/// Other exception types are not caught here.
		/// </summary>
		private void LoadSchedulesWorkcentersShifts()
		{
			try
			{
				m_alMasterSchedules = (MasterScheduleList) m_oDataAccess.GetAllMasterSchedules(true, true, m_clsAppObject.User.UserID.ToString());
				m_alParentMasterSchedules = (ParentMasterScheduleList)m_oDataAccess.GetAllParentMasterSchedules(true);
			}
			catch(ViewNotReadyException exp){ExceptionHandler.ShowException(exp); return;}
			catch(UserNotPermittedException exp){ExceptionHandler.ShowException(exp); return;}
			catch(LockViolationException exp){ExceptionHandler.ShowException(exp); return;}
			catch(NetworkException exp){ExceptionHandler.ShowException(exp); return;}
			catch(GeneralException exp){ExceptionHandler.ShowException(exp); return;}
		}
		#endregion
		/// <summary>
		/// Wires the five child controls to the shared handlers; each call adds another
		/// subscription, so a second call would make every handler run twice per event. The WIP and
		/// batched controls both raise RunMachinesEvent into RunMachines, which tells them apart by
		/// its ScheduleControlSource argument.
		/// </summary>
		private void IntializeControls()
		{
			 this.pendingControl1.Initialize(this.m_clsAppObject,m_oDataAccess,m_oConfig,m_bEditMode,m_eCurrentViewType, this.m_InvAppObject);

			 this.pendingControl1.ChangeStart += new ChangeStartEventHandler(this.OnChangeStart);
			 this.pendingControl1.ChangeCompletion += new ChangeCompletionEventHandler(this.OnChangeCompletion);
			 this.pendingControl1.ChangePlanShipDate += new ChangeDateEventHandler(this.OnChangePlanShipDate);
			 this.pendingControl1.ChangeToHold += new ChangeHoldEventHandler(this.OnChangeToHold);
			 this.pendingControl1.ChangeLoad += new ChangeLoadDateEventHandler(this.OnChangeLoadDate);
			 this.pendingControl1.ViewEditFilter += new OnViewEditFilterEventHandler(this.OnViewEditFilter);
			 this.pendingControl1.ChangeView += new ChangeViewEventHandler(this.OnChangeView);
			 this.pendingControl1.MarkAsRush += new MarkAsRushEventHandler(this.OnMarkAsRush);
			 this.pendingControl1.ViewPurchasedParts +=new ViewPurchasedPartsEventHandler(this.OnViewPurchasedParts);
			 this.pendingControl1.ReleaseToWIP +=new ReleaseToWIPEventHandler(this.OnReleaseToWIP);
			 this.pendingControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(this.OnColumnClick);
			 this.pendingControl1.DisplayReports += new DisplayReportsEventHandler(this.OnDisplayReports);
             this.pendingControl1.ExportReportXml +=new ExportReportXmlEventHandler(this.OnExportReportXml);
			 this.pendingControl1.ViewEditWorkOrder +=new ViewEditWorkOrderEventHandler(this.OnViewEditWorkOrder);
			 this.pendingControl1.Sort += new OnSortHandler(this.OnSort);
			 this.pendingControl1.RemoveOverridenSort += new OnRemoveOverridenSortHandler(this.OnRemoveOverridenSort);
			 this.pendingControl1.MoveItem += new OnMoveItemEventHandler(this.OnMoveItem);
			 this.pendingControl1.RemoveItem += new OnRemoveItemEventHandler(this.OnRemoveItem);
			 this.pendingControl1.AddItem += new OnAddItemEventHandler(this.OnAddItem);
			 this.pendingControl1.RefreshControl += new System.EventHandler(this.OnRefresh);
			 this.pendingControl1.Barcoding += new System.EventHandler(this.OnScanBarcode);
			 this.pendingControl1.SearchFilter +=new SearchFilterEventHandler(this.OnSearchFilter);
			 this.pendingControl1.SearchAgain +=new SearchFilterEventHandler(this.OnSearchAgain);
			 this.pendingControl1.LoadBalance += new LoadBalanceEventHandler(this.OnLoadBalance);

			this.wipControl1.Initialize(this.m_clsAppObject,m_oDataAccess,m_oConfig,m_bEditMode,m_eCurrentViewType, this.m_InvAppObject);
			this.wipControl1.ChangeCompletion += new ChangeCompletionEventHandler(this.OnChangeCompletion);
			this.wipControl1.ChangePlanShipDate += new ChangeDateEventHandler(this.OnChangePlanShipDate);
			this.wipControl1.ChangeLoad += new ChangeLoadDateEventHandler(this.OnChangeLoadDate);
			this.wipControl1.ChangeView += new ChangeViewEventHandler(this.OnChangeView);
			this.wipControl1.SaveSortOrder += new SaveSortOrderEventHandler(this.OnSaveSortOrder);
			this.wipControl1.MarkAsRush += new MarkAsRushEventHandler(this.OnMarkAsRush);
			this.wipControl1.SetBinLocation += new SetBinLocationEventHandler(this.OnSetBinLocation);
			this.wipControl1.ReleaseToPending +=new ReleaseToPendingEventHandler(this.OnReleaseToPending);
			this.wipControl1.ReleaseToComplete += new ReleaseToCompleteEventHandler(this.OnReleaseToComplete);
			this.wipControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(this.OnColumnClick);
			this.wipControl1.DisplayReports += new DisplayReportsEventHandler(this.OnDisplayReports);
            this.wipControl1.ExportReportXml += new ExportReportXmlEventHandler(this.OnExportReportXml);
			this.wipControl1.ViewEditWorkOrder +=new ViewEditWorkOrderEventHandler(this.OnViewEditWorkOrder);
			this.wipControl1.Sort += new OnSortHandler(this.OnSort);
			this.wipControl1.RemoveOverridenSort += new OnRemoveOverridenSortHandler(this.OnRemoveOverridenSort);
			this.wipControl1.RefreshControl +=new EventHandler(this.OnRefresh);
			this.wipControl1.ViewEditFilter += new OnViewEditFilterEventHandler(this.OnViewEditFilter);
			this.wipControl1.SearchFilter +=new SearchFilterEventHandler(this.OnSearchFilter);
			this.wipControl1.SearchAgain +=new SearchFilterEventHandler(this.OnSearchAgain);
			this.wipControl1.RunMachinesEvent += new RunMachinesEventHandler(RunMachines);

			this.completeControl1.Initialize(this.m_clsAppObject,m_oDataAccess,m_oConfig,m_bEditMode,m_eCurrentViewType, this.m_InvAppObject);
			this.completeControl1.ChangeView += new ChangeViewEventHandler(this.OnChangeView);
			this.completeControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(this.OnColumnClick);
			this.completeControl1.DisplayReports += new DisplayReportsEventHandler(this.OnDisplayReports);
            this.completeControl1.ExportReportXml += new ExportReportXmlEventHandler(this.OnExportReportXml);
			this.completeControl1.ViewEditWorkOrder +=new ViewEditWorkOrderEventHandler(this.OnViewEditWorkOrder);
			this.completeControl1.Sort += new OnSortHandler(this.OnSort);
			this.completeControl1.RemoveOverridenSort += new OnRemoveOverridenSortHandler(this.OnRemoveOverridenSort);
			this.completeControl1.RefreshControl +=new EventHandler(this.OnRefresh);
			this.completeControl1.ViewEditFilter += new OnViewEditFilterEventHandler(this.OnViewEditFilter);
			this.completeControl1.SearchFilter +=new SearchFilterEventHandler(this.OnSearchFilter);
			this.completeControl1.SearchAgain +=new SearchFilterEventHandler(this.OnSearchAgain);

			// The batched control gets only data access and configuration, and only its report and
			// machine events are handled.
			this.ctlBatch.Initialize(m_oDataAccess,m_oConfig);
            this.ctlBatch.DisplayReports += new DisplayReportsEventHandler(this.OnDisplayReports);
			this.ctlBatch.RunMachinesEvent +=new RunMachinesEventHandler(RunMachines);

			this.allControl1.Initialize(this.m_clsAppObject,m_oDataAccess,m_oConfig,m_bEditMode,m_eCurrentViewType, this.m_InvAppObject);
			this.allControl1.ChangeView += new ChangeViewEventHandler(this.OnChangeView);
			this.allControl1.ColumnClick += new ZALDETIAColumnClickEventHandler(this.OnColumnClick);
			this.allControl1.DisplayReports += new DisplayReportsEventHandler(this.OnDisplayReports);
            this.allControl1.ExportReportXml += new ExportReportXmlEventHandler(this.OnExportReportXml);
			this.allControl1.ViewEditWorkOrder +=new ViewEditWorkOrderEventHandler(this.OnViewEditWorkOrder);
			this.allControl1.Sort += new OnSortHandler(this.OnSort);
			this.allControl1.RemoveOverridenSort += new OnRemoveOverridenSortHandler(this.OnRemoveOverridenSort);
			this.allControl1.RefreshControl +=new EventHandler(this.OnRefresh);
			this.allControl1.ViewEditFilter += new OnViewEditFilterEventHandler(this.OnViewEditFilter);
			this.allControl1.SearchFilter +=new SearchFilterEventHandler(this.OnSearchFilter);
			this.allControl1.SearchAgain +=new SearchFilterEventHandler(this.OnSearchAgain);
			
			// Every FilterTypeDateSchedule value except DesignReleaseDate, ShipDate and PCD is
			// offered, in enum order; BeginUpdate and EndUpdate keep the list from repainting per
			// added item.
			this.comboxBoxTypeDate.BeginUpdate();
			this.comboxBoxTypeDate.Items.Clear();
			foreach (FilterTypeDateSchedule item in Enum.GetValues(typeof(FilterTypeDateSchedule)))
			{
				if(item!=FilterTypeDateSchedule.DesignReleaseDate && item!= FilterTypeDateSchedule.ShipDate && item!= FilterTypeDateSchedule.PCD)
				{
   				    this.comboxBoxTypeDate.Items.Add(item);
				}
			}
			this.comboxBoxTypeDate.EndUpdate();
			
			if(this.comboxBoxTypeDate.Items.Count>0)
			{
			    this.comboxBoxTypeDate.SelectedIndex = 0;
				// The selected index, not the selected item, is cast, so the starting filter type
				// is the enum member whose value is 0.
				this.m_eDateFilterType = (FilterTypeDateSchedule) this.comboxBoxTypeDate.SelectedIndex;
			}

			this.InitializeScheduleList();

            // The legend half of the splitter starts hidden.
            this.splitScheduleLegend.Panel2Collapsed = true;
		}

		/// <summary>
		/// Rebuilds the tree from scratch. A schedule becomes a top-level node unless it was
		/// already placed as a child; its related schedules other than itself become its children,
		/// are recorded in oScheduleIDs and replace any top-level node with the same key. For
		/// masters A then B, where only B lists A as related, A is added at the top, then B is
		/// added with child A and the top-level A is removed.
		/// </summary>
		private void InitializeScheduleList()
		{
			try
			{	
				tvSchedules.BeginUpdate();
				tvSchedules.Nodes.Clear();
				// The master list is reloaded here as well, replacing whatever
				// LoadSchedulesWorkcentersShifts stored.
				m_alMasterSchedules = (MasterScheduleList)m_oDataAccess.GetAllMasterSchedules(true, true, m_clsAppObject.User.UserID.ToString());
				ArrayList oScheduleIDs = new ArrayList();


				if(m_alMasterSchedules.Count > 0)
				{
					foreach (MasterSchedule item in m_alMasterSchedules)
					{
						if (item != null)
						{
                            // Only child IDs are recorded, so this check skips schedules already
                            // nested under an earlier parent, not repeated top-level entries.
                            if (!oScheduleIDs.Contains(item.ScheduleID))
							{
								TreeNode oParent = new TreeNode();
								oParent.Text = item.Name;
								oParent.Tag = item;
								oParent.Name = item.ScheduleID.ToString();

								// One related-schedule query runs per top-level candidate, so the
								// number of data calls grows with the number of schedules.
								MasterScheduleList oRelatedSchedules = m_oDataAccess.GetRelatedSchedulesCount(item.ScheduleID, m_clsAppObject.User.UserID.ToString());

								foreach (MasterSchedule oSchedule in oRelatedSchedules)
								{
									if (oSchedule.ScheduleID != item.ScheduleID)
									{
										TreeNode oChild = new TreeNode();
										oChild.Text = oSchedule.Name;
										oChild.Tag = oSchedule;
										oChild.Name = oSchedule.ScheduleID.ToString();

										oParent.Nodes.Add(oChild);
										oScheduleIDs.Add(oSchedule.ScheduleID);

										if (tvSchedules.Nodes.ContainsKey(oChild.Name))
										{
											tvSchedules.Nodes.RemoveByKey(oChild.Name);
										}
									}
								}

								tvSchedules.Nodes.Add(oParent);
							}
						}
					}
				}

				// After a reload the previously selected node is found again by its key, since the
				// old TreeNode no longer belongs to the tree. The key indexer returns null when
				// the key is gone, and then no node is reselected.
				if (m_oSelectedNode != null)
				{
					TreeNode oNodeToSelect = null;

					if (m_oSelectedNode.Parent != null)
					{
						TreeNode parentNode = tvSchedules.Nodes[m_oSelectedNode.Parent.Name];
						oNodeToSelect = parentNode != null ? parentNode.Nodes[m_oSelectedNode.Name] : null;
					}
					else
					{
						oNodeToSelect = tvSchedules.Nodes[m_oSelectedNode.Name];
					}

					if (oNodeToSelect != null)
					{
						// The restored node gets a light blue background and bold font, but
						// m_oCurrentMasterSchedule, the view type and btnFind are left as they
						// were.
						oNodeToSelect.BackColor = Color.LightBlue;
						oNodeToSelect.NodeFont = new Font(tvSchedules.Font, FontStyle.Bold);
						m_oSelectedNode = oNodeToSelect;
						tvSchedules.SelectedNode = oNodeToSelect;
					}
				}
				else if ((tvSchedules.Nodes != null) && (tvSchedules.Nodes.Count > 0))
				{
					// With no earlier choice the first node is taken before the Sort below, so it
					// is the first in load order rather than alphabetically. An Assembly schedule
					// gives the Assembly view type and any other type gives WorkOrder.
					tvSchedules.SelectedNode = tvSchedules.Nodes[0];
					m_oCurrentMasterSchedule = (MasterSchedule)tvSchedules.SelectedNode.Tag;
					m_eCurrentViewType = m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.Assembly ? ViewTypes.Assembly : ViewTypes.WorkOrder;

					if (UpdateTitle != null)
					{
						UpdateTitle("CalnoVio - Schedules - " + m_oCurrentMasterSchedule.Name);
					}

					btnFind.Enabled = true;
				}
				else
				{
					// With no schedules in the tree, Find cannot be used.
					btnFind.Enabled = false;
				}

				// Sort all of the tree nodes alphabetically
				tvSchedules.Sort();
				
				if (m_oSelectedNode != null && tvSchedules.SelectedNode == null)
				{
					tvSchedules.SelectedNode = m_oSelectedNode;
				}
				
				// EndUpdate is called on both the normal and the error path so the tree does not
				// stay in update mode; any exception is shown in an ErrorHandler dialog.
				tvSchedules.EndUpdate();
			}
			catch(System.Exception exp)
			{
				tvSchedules.EndUpdate();
				((Form)(new ErrorHandler(exp))).ShowDialog();
			}
		}

		/// <summary>
		/// Attaches a view to each item of oMasterScheduleViewList and then asks the data access
		/// layer to fill in counts. All default view IDs are fetched in one GetView call; an item
		/// with a non-empty, non-"0" ID gets the fetched view with that ID, or null if none
		/// matches, and other items get the default assembly or work order view for their schedule
		/// type.
		/// </summary>
		private void GetCountSearch(ref MasterScheduleViewList oMasterScheduleViewList,ref ParentMasterScheduleList oParentMasterScheduleList, ref MasterScheduleViewList oMasterScheduleViewListTemp)
		{
			try
			{
				ArrayList vids = new ArrayList();
				// Empties the list object the caller passed as the temporary list, before the
				// parameter is pointed elsewhere.
				oMasterScheduleViewListTemp.Clear();

				for(int i =0 ; i< oMasterScheduleViewList.Count ; i++)
				{
					MasterScheduleView mms = (MasterScheduleView)oMasterScheduleViewList[i];
					vids.Add(mms.DefaultViewID);
				}
				vids = m_oDataAccess.GetView(vids);
				ScheduleTypes oScheduleType = ScheduleTypes.Assembly;
				
				for(int i =0 ; i< oMasterScheduleViewList.Count ; i++)
				{
					ZALDETIA.View.MasterScheduleView mms = (ZALDETIA.View.MasterScheduleView)oMasterScheduleViewList[i];
					
					ZALDETIA.View.IView aView = null;
					
					if(aView != null && aView.ID != System.Guid.Empty.ToString() && aView.ID !="0")
					{
						aView = GetViewPreference();
					}
					else if(mms.DefaultViewID != System.Guid.Empty.ToString() && mms.DefaultViewID !="0")
					{
						for(int j = 0 ; j < vids.Count ; j++)
						{
							ZALDETIA.View.IView anotherView = (ZALDETIA.View.IView)vids[j];
							if(anotherView.ID == mms.DefaultViewID)
							{
								aView = anotherView;
								break;
							}
						}
					}
					else if(mms.ScheduleType == ScheduleTypes.Assembly)
					{   //load assembly view.
						aView = ZALDETIA.View.AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
					else
					{   //load work order view
						aView = ZALDETIA.View.WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
					mms.IView = aView;
				}
				// Both ref parameters now refer to the same list, so the counts are written into
				// the items the caller passed in oMasterScheduleViewList, and the caller's
				// temporary variable ends up pointing at that list. The schedule type passed is
				// Assembly on every call.
				oMasterScheduleViewListTemp = oMasterScheduleViewList;
				m_oDataAccess.GetCountMasterScheduleViewList(ref oMasterScheduleViewListTemp,oScheduleType,m_eCurrentStatusView,m_bShowAll,m_dtStartDate,m_dtEndDate, m_eDateFilterType);
			}
			catch(ViewNotReadyException exp){ExceptionHandler.ShowException(exp); return;}
			catch(UserNotPermittedException exp){ExceptionHandler.ShowException(exp); return;}
			catch(LockViolationException exp){ExceptionHandler.ShowException(exp); return;}
			catch(NetworkException exp){ExceptionHandler.ShowException(exp); return;}
			catch(GeneralException exp){ExceptionHandler.ShowException(exp); return;}
		}
		
		#region Run Machines
		/// <summary>
		/// Sends selected work to machines chosen in FormSelectMachines, which lists the machines
		/// for the current master schedule. From WIP, items are grouped by BatchID and one machine
		/// output is made per batch; from the batched tab, each selected batch ID is added to the
		/// release queue with the chosen machines. Nothing is sent when no items are selected, the
		/// dialog is cancelled or no machine is chosen.
		/// </summary>
		private void RunMachines(ScheduleControlSource FromWIP)
		{
            if (FromWIP == ScheduleControlSource.FromWIP)
            {
				IView oView = this.CreateViewWithSelectedItems();
				if (oView.ViewItems.Count > 0)
				{
					FormSelectMachines formMachines = new FormSelectMachines();
					formMachines.Initialize(m_oDataAccess.GetMachinesScheduleForMasterScheduleByScheduleID(m_oCurrentMasterSchedule.ScheduleID), m_oConfig.AlternateRowColor, this.ParentForm.Icon);
					
					if (formMachines.ShowDialog() == DialogResult.OK)
					{
						if (formMachines.SelectedMachines.Count>0)
						{
							this.Cursor = Cursors.WaitCursor;						
							
							//Divided by Batchs
							System.Collections.Generic.Dictionary<string,ViewItemCollection> Batchs = new System.Collections.Generic.Dictionary<string, ViewItemCollection>();
							System.Collections.Generic.Dictionary<string,System.Collections.ArrayList> ScheduleBatchsIDs = new System.Collections.Generic.Dictionary<string, System.Collections.ArrayList>();
							ZALDETIA.View.ViewItemCollection coll =new ZALDETIA.View.ViewItemCollection();
							ArrayList ScheduleIDs=new ArrayList() ;
  			                
							string viewFilterID = System.Guid.Empty.ToString();
							string BatchID=String.Empty;
							ZALDETIA.View.IView oView1 = oView.CloneMe();
							foreach (ZALDETIA.View.ViewItem item in oView.ViewItems  )
							{
								ZALDETIA.View.ViewTag vt =(ZALDETIA.View.ViewTag)item.Tag;
								BatchID = vt.BatchID ;
								// Items whose BatchID is "0" or the empty GUID are left out, so
								// unbatched items produce no output. For items in batches X, X, Y
								// and one unbatched item, X collects two items and two sequence
								// IDs, Y one, and two output calls follow.
								if(BatchID!="0" && BatchID!= System.Guid.Empty.ToString())
								{
									if(Batchs.ContainsKey(BatchID))
									{
										coll=Batchs[BatchID];
										coll.Add(item);
										Batchs[BatchID]=coll;
										ScheduleIDs=ScheduleBatchsIDs[BatchID];
										ScheduleIDs.Add(vt.SequenceID);
										ScheduleBatchsIDs[BatchID]=ScheduleIDs;
									}
									else
									{
										coll=new ZALDETIA.View.ViewItemCollection();
										coll.Add(item);
										Batchs.Add(BatchID,coll);
										ScheduleIDs=new ArrayList();
										ScheduleIDs.Add(vt.SequenceID);
										ScheduleBatchsIDs.Add(BatchID,ScheduleIDs);
									}
								}
							}
							
							// One clone is reused for every batch, with its ViewItems replaced by
							// that batch's items before each call; the filter ID built from the
							// batch's sequence IDs is purged right after its output.
							foreach (string key in Batchs.Keys)
							{
								viewFilterID=m_oDataAccess.PopulateViewFilterIDs(ScheduleBatchsIDs[key]);
								oView1.ViewItems =Batchs[key]  ;
							
				
							OutputMachineFiles(oView1, formMachines.SelectedMachines , key,  string.Empty, this.m_oCurrentMasterSchedule.ScheduleID.ToString(), m_oCurrentMasterSchedule.ScheduleType,viewFilterID  );
							
							m_oDataAccess.PurgeViewFilterIDs(viewFilterID);
						}
							this.Cursor = Cursors.Default;
							}
					}
					// The form is disposed whether or not the dialog was confirmed.
					formMachines.Dispose();
					formMachines = null;
				}			
			}
            else
            {
				ArrayList SelectedItems = this.ctlBatch.GetSelectedItems(true);
				if (SelectedItems.Count > 0)
				{
					FormSelectMachines formMachines = new FormSelectMachines();
					formMachines.Initialize(m_oDataAccess.GetMachinesScheduleForMasterScheduleByScheduleID(m_oCurrentMasterSchedule.ScheduleID), m_oConfig.AlternateRowColor, this.ParentForm.Icon);

					if (formMachines.ShowDialog() == DialogResult.OK)
					{
						if (formMachines.SelectedMachines.Count>0)
						{
							// A single ViewBatch stamped with the current time is shared by every
							// queued batch ID, and each call passes empty item lists with the
							// batch ID as a string.
							ZALDETIA.View.ViewBatch Batch = new ViewBatch();
							Batch.StartDate = System.DateTime.Now;
							Batch.CompletionDate = System.DateTime.Now;
							foreach (string Batchid in SelectedItems)
							{
								m_oDataAccess.AddToScheduleReleaseQueue(new ArrayList(), Batch, m_clsAppObject.User.UserID, m_clsAppObject.User.MachineID, System.Guid.Empty.ToString(), this.m_oCurrentMasterSchedule.ScheduleType,0,this.m_oCurrentMasterSchedule.ScheduleID, new ArrayList(), formMachines.SelectedMachines , false, null, Batchid,true,true, false);
							}
						}
					}
					formMachines.Dispose();
					formMachines = null;
				}
			}
		}
		#endregion

		/// <summary>
		/// Routes the column list to the same child control that StartSearch would use.
		/// </summary>
		private void SaveUserPreferences(System.Collections.ArrayList alColumns)
		{		
			if(m_bShowAll)
			{
				this.allControl1.SaveUserPreferences(alColumns);
				return;
			}
			switch(m_eCurrentStatusView)
			{
                case AssemblyStatus.Pending:
					this.pendingControl1.SaveUserPreferences(alColumns);
					break;
                case AssemblyStatus.WIP:
					this.wipControl1.SaveUserPreferences(alColumns);
					break;
                case AssemblyStatus.Complete:
					this.completeControl1.SaveUserPreferences(alColumns);
					break;
			}
		}

		/// <summary>
		/// Loads the named assembly by reflection and creates the named class with a
		/// case-insensitive lookup; an empty name shows a message and returns null. CreateInstance
		/// returns null when the class is not found, so callers have to handle a null result.
		/// </summary>
		private IBinLogic CreateBinLogicObject(string assemblyName, string className)
		{
			IBinLogic oBinLogic = null;
			// Load the assembly
			string sBinLogicAssembly = assemblyName;
			string sBinLogicClass = className;
			if(sBinLogicAssembly.Length == 0 || sBinLogicClass.Length == 0)
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show("BinLogic's assembly and/or class fields are not set; please setup the BinLogic and try again.", "Error", MessageBoxButtons.OK);
				return oBinLogic;
			}
			System.Reflection.Assembly oAssembly = System.Reflection.Assembly.Load(sBinLogicAssembly);
			if(oAssembly != null)
			{
				// Create an object of type BinLogic
				oBinLogic = (IBinLogic) oAssembly.CreateInstance(sBinLogicClass, true);
			}
			else // Could not load the BinLogic assembly
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show("Error occurred when attempting to create IBinLogic object " + assemblyName + "." + className, "Error", MessageBoxButtons.OK);
			}

			return oBinLogic;
		}

		/// <summary>
		/// Same pattern as CreateBinLogicObject, for the machine integration file writer: empty
		/// names give a message and null, and an unknown class name also yields null.
		/// </summary>
		private ICreateMachineIntegrationFile CreateMachineIntegrationObject(string assemblyName, string className)
		{
			ICreateMachineIntegrationFile oMachParser = null;
			// Load the assembly
			string sAssemblyName = assemblyName;
			string sClassName = className;
			if(sAssemblyName.Length == 0 || sClassName.Length == 0)
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show("Machine's assembly and/or class fields are not set; please setup the machine and try again.", "Error", MessageBoxButtons.OK);
				return oMachParser;
			}
			System.Reflection.Assembly oAssembly = System.Reflection.Assembly.Load(sAssemblyName);
			if(oAssembly != null)
			{
				oMachParser = (ICreateMachineIntegrationFile) oAssembly.CreateInstance(sClassName, true);
			}
			else // Could not load the machine integration assembly
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show("Error occurred when attempting to create ICreateMachineIntegrationFile object " + assemblyName + "." + className, "Error", MessageBoxButtons.OK);
			}

			return oMachParser;
		}
	}
}
