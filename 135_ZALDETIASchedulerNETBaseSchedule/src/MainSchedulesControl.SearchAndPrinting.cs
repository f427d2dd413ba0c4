/*
 * Runs the schedule search for the selected master schedule and prints its release reports.
 * DoSearch picks a view, fetches the first page with its record count and shows it in the active
 * status tab's list control. For the two threaded search styles, it then hands the remaining pages
 * to a worker thread. That worker walks m_ListViewPagingList, fetches each page marked Updating
 * under a lock, and passes results back to the UI through RefreshTabStripPanel and
 * RefreshTabStripPanelProgressBar. Tab, tree, column and date events update the shared fields
 * m_oView, m_eCurrentStatusView, m_bShowAll and the date filter before calling DoSearch.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;
using System.Threading;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	public partial class MainSchedulesControl : System.Windows.Forms.UserControl
	{
		#region Search

		/// <summary>
		/// Refreshes the list for the current schedule and tab. The view is chosen here unless
		/// m_bOnChangeView is set; in that case the view already in m_oView, such as one passed to
		/// OnSearchAgain, is kept.
		/// </summary>
		private void DoSearch()
		{
			// No search runs while m_StatusSelected is set.
			if (m_StatusSelected)
				return;

			// DoSearch needs a selected schedule node; without one nothing is fetched or shown.
			if (tvSchedules.SelectedNode == null)
			{
				return;
			}

			RefreshTabStripPanelProgressBar("Searching data  ...");

			try
			{
				this.Refresh();
				this.Cursor = Cursors.WaitCursor;
				// Any page-fetching thread left from an earlier search is stopped before the new
				// search starts, so it cannot keep filling pages of the previous view.
				AbortThreadAll();
				StartSearch();

				wipControl1.EnableMenuDisplay();
				completeControl1.EnableMenuDisplay();
				pendingControl1.EnableMenuDisplay();
				allControl1.EnableMenuDisplay();
				// Only the Pending and WIP controls get their buttons set from the schedule's
				// ReleaseLocked flag.
				pendingControl1.EnabledButton(m_oCurrentMasterSchedule.ReleaseLocked);
				wipControl1.EnabledButton(m_oCurrentMasterSchedule.ReleaseLocked);

				if (!m_bOnChangeView)
				{
					// View precedence is a stored preference with a real ID, then the schedule's
					// DefaultViewID, then whatever m_oView already holds. An ID equal to the empty
					// Guid text or "0" counts as unset.
					IView oViewPref = GetViewPreference();
					if (oViewPref != null && oViewPref.ID != System.Guid.Empty.ToString()
						&& oViewPref.ID != "0")
					{
                        m_oView = oViewPref;
					}
					else if (m_oCurrentMasterSchedule.DefaultViewID.ToString() != System.Guid.Empty.ToString()
						&& m_oCurrentMasterSchedule.DefaultViewID.ToString() != "0")
					{
						m_oView = m_oDataAccess.GetView(m_oCurrentMasterSchedule.DefaultViewID.ToString());
					}
					else if (m_oView == null)
					{
						// Reached only when both IDs are unset and no view is held; oViewPref may
						// itself be null or carry an unset ID here.
						m_oView = oViewPref;
					}
					// The last resort is a generated default view matching the current view type.
					if (m_oView == null)
					{
						if (m_eCurrentViewType.ToString() == "Assembly")
						{
							m_oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
						}
						else
						{
							m_oView = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
						}
					}

					// A default view built for the other view type, for example after moving from
					// an assembly schedule to a work-order one, is replaced with the default for
					// the current type. Non-default views are kept as they are.
					if (m_oView.Default)
					{
						if (m_oView.ViewType != m_eCurrentViewType)
						{
							if (m_eCurrentViewType.ToString() == "Assembly")
							{
								m_oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
							}
							else
							{
								m_oView = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
							}
						}
					}
				}

				// CheckSearchStyleWithVirtualListview is given m_oView, which the steps above have
				// made non-null unless m_bOnChangeView kept a null one.
				CheckSearchStyleWithVirtualListview(m_oView);

				// The first fetch asks for both rows and the total record count;
				// DoSearchWithThreading uses that count in Paging.ItemCount to size the page list.
				m_oView.Paging.GetData = true;
				m_oView.Paging.GetRecordCount = true;

				// Assembly views read assembly sequences and every other view type reads work
				// orders, with the same status, show-all and date-filter arguments.
				if (m_eCurrentViewType == ViewTypes.Assembly)
				{
					m_oDataAccess.GetAssemblySequenceViewItemsWithPaging(m_oView, m_oCurrentMasterSchedule.ScheduleID,
						m_eCurrentStatusView, m_bShowAll, m_dtStartDate, m_dtEndDate, m_eDateFilterType);
				}
				else
				{
					m_oDataAccess.GetWorkOrderViewItemsWithPaging(m_oView, m_oCurrentMasterSchedule.ScheduleID,
						m_eCurrentStatusView, m_bShowAll, m_dtStartDate, m_dtEndDate, m_eDateFilterType);
				}

				if (m_oView != null)
				{
					// m_Timer is switched on here; TimerEventProcessor, in share-threading mode,
					// restarts a stopped worker and switches m_Timer off once the paging list
					// reports HaveChecked.
					m_Timer.Enabled = true;

					// Passing CreateDummy true with a null view makes RefreshTabStripPanel show
					// m_oView as page 1.
					RefreshTabStripPanel(true, 1, null);

					// Only the two threaded styles fetch the remaining pages in the background;
					// any other style stops after the first page.
					if ((m_oConfig.SearchStyleWithVirtualListview == eSearchMetodWithVirtualList.SearchWithShareThreading)
						|| (m_oConfig.SearchStyleWithVirtualListview == eSearchMetodWithVirtualList.SearchWithSchedule))
					{
						DoSearchWithThreading(m_oView);
					}
				}
			}
			catch (ViewNotReadyException ex)
			{
				// Each of these exception types is shown to the user and the search ends; other
				// exceptions propagate after the finally block resets the cursor.
				ExceptionHandler.ShowException(ex);
			}
			catch (UserNotPermittedException ex)
			{
				ExceptionHandler.ShowException(ex);
			}
			catch (LockViolationException ex)
			{
				ExceptionHandler.ShowException(ex);
			}
			catch (NetworkException ex)
			{
				ExceptionHandler.ShowException(ex);
			}
			catch (GeneralException ex)
			{
				ExceptionHandler.ShowException(ex);
			}
			finally
			{
				// The cursor is reset whether or not the search succeeded.
				this.Cursor = Cursors.Default;
			}
			// Runs after success and after any of the handled exceptions; an exception that is not
			// caught above skips it.
			SetFocusItems();
		}

		/// <summary>
		/// Pushes m_eCurrentViewType only to the active tab's list control: the All control when
		/// m_bShowAll is set, otherwise the one matching m_eCurrentStatusView. Other statuses, such
		/// as Batched, change nothing.
		/// </summary>
		private void SetViewType()
		{
			if (m_bShowAll)
			{
				allControl1.ViewType = m_eCurrentViewType;
			}
			else
			{
				switch (m_eCurrentStatusView)
				{
					case AssemblyStatus.Pending:
						pendingControl1.ViewType = m_eCurrentViewType;
						break;
					case AssemblyStatus.WIP:
						wipControl1.ViewType = m_eCurrentViewType;
						break;
					case AssemblyStatus.Complete:
						completeControl1.ViewType = m_eCurrentViewType;
						break;
					default:
						break;
				}
			}
		}

		/// <summary>
		/// Can be called from the page worker thread. InvokeRequired reroutes the call through
		/// Invoke, so the progress text is set on the UI thread while the caller blocks until it
		/// has run.
		/// </summary>
		public void RefreshTabStripPanelProgressBar(string Value)
		{
			if (InvokeRequired) 
			{
				RefreshTabStripPanelProgressBarDelegate method = new RefreshTabStripPanelProgressBarDelegate(RefreshTabStripPanelProgressBar);
				Invoke(method, new object[] { Value });
			}
			else
			{
				// Uses the same tab routing as SetViewType.
				if (m_bShowAll)
				{
					allControl1.ProgressBar(Value);
				}
				else
				{
					switch (m_eCurrentStatusView)
					{
						case AssemblyStatus.Pending:
							pendingControl1.ProgressBar(Value);
							break;
						case AssemblyStatus.WIP:
							wipControl1.ProgressBar(Value);
							break;
						case AssemblyStatus.Complete:
							completeControl1.ProgressBar(Value);
							break;
						default:
							break;
					}
				}
			}
		}
		
		/// <summary>
		/// Shows a page of a view in the active tab's list control, moving to the UI thread the
		/// same way RefreshTabStripPanelProgressBar does. DoSearch calls it with CreateDummy true
		/// and no view for page 1. Each worker page call passes the filled view with CreateDummy
		/// false and its 1-based page number.
		/// </summary>
		public void RefreshTabStripPanel(bool CreateDummy, int PageNumber, ZALDETIA.View.IView iView)
		{
			if (InvokeRequired) 
			{
				RefreshTabStripPanelDelegate method = new RefreshTabStripPanelDelegate(RefreshTabStripPanel);
				Invoke(method, new object[] { CreateDummy, PageNumber, iView });
			}
			else 
			{
				ZALDETIA.View.IView view = null;
				// With CreateDummy true and no view, m_oView is used; in every other case the
				// given view is used. A null result ends the call.
				if (CreateDummy && iView == null)
					view = m_oView;
				else
					view = iView;

				if (view == null)
					return;
				// scheduleID and viewID are overwritten from the current schedule straight away.
				string scheduleID = "";
				string viewID = System.Guid.Empty.ToString();

				scheduleID = m_oCurrentMasterSchedule.ScheduleID.ToString();
				viewID = m_oCurrentMasterSchedule.DefaultViewID.ToString();

				// A non-default view is shown under its own ID, a default view under the
				// schedule's DefaultViewID.
				if (m_bShowAll)
				{
					if (!view.Default)
						allControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, view.ID, CreateDummy, PageNumber);
					else
						allControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, viewID, CreateDummy, PageNumber);
				}
				else
				{

					switch (m_eCurrentStatusView)
					{
						case AssemblyStatus.Pending:
							if (!view.Default)
								pendingControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, view.ID, CreateDummy, PageNumber);
							else
								pendingControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, viewID, CreateDummy, PageNumber);
							break;
						case AssemblyStatus.WIP:
							if (!view.Default)
								wipControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, view.ID, CreateDummy, PageNumber);
							else
								wipControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, viewID, CreateDummy, PageNumber);
							break;
						case AssemblyStatus.Complete:
							if (!view.Default)
								completeControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, view.ID, CreateDummy, PageNumber);
							else
								completeControl1.RefreshListView(view, m_eCurrentViewType, scheduleID, viewID, CreateDummy, PageNumber);
							break;
						default:
							break;
					}
				}
			}
		}

		#region Threading
		/// <summary>
		/// Builds one ListViewPaging entry per page, all sharing the same view object, then starts
		/// a worker thread that fetches them. Nothing happens when the first fetch reported no
		/// items.
		/// </summary>
		private void DoSearchWithThreading(IView iView)
		{
			if (iView.Paging.ItemCount > 0)
			{
				int itemCount = iView.Paging.ItemCount;
				// The page size is forced to m_PageSizeAll for the background pages.
				iView.Paging.PageSize = m_PageSizeAll;
				int pageSize = iView.Paging.PageSize;
				// The count is integer division plus one page: for example, 160 items with a page
				// size of 75 give 160 / 75 + 1 = 3 pages.
				int pageCount = itemCount / pageSize + 1;

				// m_ListViewPagingList is replaced, so entries from a previous search are dropped;
				// DoSearch already stopped the old thread through AbortThreadAll.
				m_ListViewPagingList = new ListViewPagingList();
				iView.Paging.PageSize = pageSize;

				for (int i = 0; i < pageCount; i++)
				{
					ListViewPaging oListViewPaging = new ListViewPaging();
					oListViewPaging.IView = iView;
					oListViewPaging.Status = ListViewPagingStatus.Initialize;
					m_ListViewPagingList.Add(oListViewPaging);
				}

				// The list is complete before the thread starts, so RunDoSearchWithThreading sees
				// every entry.
				m_Thread = new Thread(new ThreadStart(RunDoSearchWithThreading));
				m_Thread.Start();
			}
		}

		/// <summary>
		/// Fetches page i + 1 into the shared view and shows it. The lock on the control serializes
		/// page fetches, so two threads never fill the view at once. Any exception is swallowed, so
		/// a failing page shows no message and the caller still marks it Updated.
		/// </summary>
		private void RunDoSearchWithThreadingShare(IView iView, int i)
		{
			lock (this)
			{
				try
				{
					IView view = iView;
					// The rows are cleared before each page, so only that page's rows are handed
					// to RefreshTabStripPanel.
					view.ViewItems.Clear();
					view.Paging.GetData = true;
					// The record count is already known from DoSearch, so later pages skip it.
					view.Paging.GetRecordCount = false;		
					// PageNo is 1-based while i is the 0-based list index.
					view.Paging.PageNo = i + 1;
					RefreshTabStripPanelProgressBar("Searching data page " + (i + 1) + " ...");

					if (m_eCurrentViewType == ViewTypes.Assembly)
					{
						m_oDataAccess.GetAssemblySequenceViewItemsWithPaging(view, m_oCurrentMasterSchedule.ScheduleID,
							m_eCurrentStatusView, m_bShowAll, m_dtStartDate, m_dtEndDate, m_eDateFilterType);
					}
					else
					{
						m_oDataAccess.GetWorkOrderViewItemsWithPaging(m_oView, m_oCurrentMasterSchedule.ScheduleID,
							m_eCurrentStatusView, m_bShowAll, m_dtStartDate, m_dtEndDate, m_eDateFilterType);
					}
					RefreshTabStripPanel(false, i + 1, view);
				}
				catch
				{
				}
			}
		}

		/// <summary>
		/// Thread entry point started by DoSearchWithThreading; it marks which pages to fetch now,
		/// then fetches them in order.
		/// </summary>
		private void RunDoSearchWithThreading()
		{
			// Share threading marks at most the first three pages, while schedule mode marks every
			// page. With 5 pages, share threading queues pages 1 to 3 and schedule mode queues all
			// 5.
			int valNormalThreadCount = 3;
			if (m_oConfig.SearchStyleWithVirtualListview == eSearchMetodWithVirtualList.SearchWithShareThreading)
			{
				if (m_ListViewPagingList.Count < valNormalThreadCount)
				{
					valNormalThreadCount = m_ListViewPagingList.Count;
				}
			}
			else if (m_oConfig.SearchStyleWithVirtualListview == eSearchMetodWithVirtualList.SearchWithSchedule)
			{
				valNormalThreadCount = m_ListViewPagingList.Count;
			}
            
			// Only entries still in Initialize move to Updating, so pages already fetched or
			// queued keep their status.
			for (int i = 0; i < valNormalThreadCount; i++)
			{
				if (m_ListViewPagingList[i] != null)
				{
					if (m_ListViewPagingList[i].Status == ListViewPagingStatus.Initialize)
					{
						m_ListViewPagingList[i].Status = ListViewPagingStatus.Updating;
					}
				}
			}
			// Fetching happens on this same thread, one page after another.
			RunDoSearchWithThreadingWithSchedule();
		}

		/// <summary>
		/// Fetches every entry marked Updating in index order, marking each Updated after its fetch
		/// and pausing 500 ms between pages. It runs on the thread started by DoSearchWithThreading
		/// and on any thread TimerEventProcessor starts.
		/// </summary>
		private void RunDoSearchWithThreadingWithSchedule()
		{
			for (int i = 0; i < m_ListViewPagingList.Count; i++)
			{
				if (m_ListViewPagingList[i] != null)
				{
					if (m_ListViewPagingList[i].Status == ListViewPagingStatus.Updating)
					{
						RunDoSearchWithThreadingShare(m_ListViewPagingList[i].IView, i);					
						m_ListViewPagingList[i].Status = ListViewPagingStatus.Updated;
						Thread.Sleep(500);
					}
				}
			}
		}

		/// <summary>
		/// Marks pages from the start up to the page at m_positionScroll plus three as Updating,
		/// capped at the list size. For example, m_positionScroll 160 with page size 75 gives 160 /
		/// 75 + 3 = 5, so entries 0 to 4 are queued if still in Initialize.
		/// </summary>
		private void RunDoSearchWithThreading1()
		{
			int valBreakCount = (m_positionScroll / m_oView.Paging.PageSize) + 3;
			if (valBreakCount > m_ListViewPagingList.Count)
			{
				valBreakCount = m_ListViewPagingList.Count;
			}

			if (valBreakCount > 0)
			{
				for (int i = 0; i < valBreakCount; i++)
				{
					if (m_ListViewPagingList[i] != null)
					{
						if (m_ListViewPagingList[i].Status == ListViewPagingStatus.Initialize)
						{
							m_ListViewPagingList[i].Status = ListViewPagingStatus.Updating;
						}
					}
				}
			}
		}

		/// <summary>
		/// Acts only in share-threading mode. While a paging list exists and has not reported
		/// HaveChecked, it starts a worker over RunDoSearchWithThreadingWithSchedule whenever none
		/// is running. Once the list is done or absent, it turns m_Timer off.
		/// </summary>
		private void TimerEventProcessor(object sender, System.EventArgs e)
		{
			if (m_oConfig.SearchStyleWithVirtualListview == eSearchMetodWithVirtualList.SearchWithShareThreading)
			{
				bool bCreateThread = false;
				if (m_ListViewPagingList != null && !m_ListViewPagingList.HaveChecked)
				{
					if (m_Thread == null)
					{
						bCreateThread = true;
					}
					else if (m_Thread != null && !m_Thread.IsAlive)
					{
						bCreateThread = true;
					}

					if (bCreateThread)
					{
						m_Thread = new Thread(new ThreadStart(RunDoSearchWithThreadingWithSchedule));
						m_Thread.Start();
					}
				}
				else
				{
					m_Timer.Enabled = false;
				}
			}
		}

		/// <summary>
		/// Stops the current worker if it is alive and clears m_Thread, so TimerEventProcessor sees
		/// no thread. Any failure is rethrown wrapped in a System.Exception carrying the method
		/// name.
		/// </summary>
		private void AbortThreadAll()
		{
			try
			{
				if (m_Thread != null)
				{
					if (m_Thread.IsAlive)
					{
						m_Thread.Abort();
					}
					m_Thread = null;
				}
			}
			catch (System.Exception ex)
			{
				throw new System.Exception("AbortThreadAll", ex);
			}
		}
		#endregion

		#region Control events handlers
		/// <summary>
		/// Column numbers outside the view's fields are ignored.
		/// </summary>
		private void OnColumnClick(int ColumnNumber, System.Windows.Forms.SortOrder Order)
		{
			if (ColumnNumber < m_oView.Fields.Count)
			{
				// Sorting uses one column only, so existing sort columns are cleared first.
				m_oView.ClearSortColumns();
				m_oView.AddSortColumn(ColumnNumber, Order);
				ViewField f = (ViewField)m_oView.Fields[ColumnNumber];
				// The single sort comparer is saved as a user preference; an order other than
				// Ascending or Descending saves an empty list.
				ArrayList arrListSortColumns = new ArrayList();
				if (Order == SortOrder.Ascending)
				{
					SortByViewColumn OSortAsc = new SortByViewColumn(ColumnNumber, f.ColumnType);
					arrListSortColumns.Add(OSortAsc);
				}
				else if (Order == SortOrder.Descending)
				{
					SortByViewColumnDesc OSortDesc = new SortByViewColumnDesc(ColumnNumber, f.ColumnType);
					arrListSortColumns.Add(OSortDesc);
				}

				SaveUserPreferences(arrListSortColumns);
				// The search restarts at page 1 with a page size of 75.
				m_oView.Paging.PageNo = 1;
				m_oView.Paging.PageSize = 75;

				DoSearch();
			}
		}

		/// <summary>
		/// Searches with a view picked by the caller. m_bOnChangeView stays set during DoSearch, so
		/// its view selection is skipped and the given view is used, or the current one if oView is
		/// not an IView.
		/// </summary>
		private void OnSearchAgain(object oView, ref byte Button)
		{
			if (oView != null && oView is IView)
				m_oView = (IView)oView;

			m_bOnChangeView = true;
			DoSearch();
			m_bOnChangeView = false;
		}
		#endregion

		#region MI Document Printing 
		/// <summary>
		/// Fills view with rows of one schedule, limited to the given assembly sequence IDs. The
		/// data access call depends on schedule type: assembly sequences, preventive-maintenance
		/// work orders or ordinary work orders. AssemblyInstruction is passed on only for
		/// assemblies.
		/// </summary>
		private void DoRefreshViewRelatedSchedule(IView view, ArrayList AssemblySequenceIDList, string ScheduleID, string AssemblyInstruction, ScheduleTypes oScheduleTypes, string sessionID)
		{
			ArrayList arrListScheduleID = new ArrayList();
			arrListScheduleID.Add(ScheduleID);
			
			if (oScheduleTypes == ScheduleTypes.Assembly)
				m_oDataAccess.GetAssemblySequenceViewItemsWithPaging(view, arrListScheduleID, AssemblySequenceIDList, AssemblyInstruction, sessionID);
			else if (oScheduleTypes == ScheduleTypes.PreventiveMaintenance)
				m_oDataAccess.GetWorkOrderForSchedulePMSWithPaging(view, arrListScheduleID, AssemblySequenceIDList, sessionID);
			else
				m_oDataAccess.GetWorkOrderViewItemsWithPaging(view, arrListScheduleID, AssemblySequenceIDList, sessionID);
		}

		/// <summary>
		/// Cut-list counterpart of DoRefreshViewRelatedSchedule; it always reads assembly sequence
		/// cut-list rows.
		/// </summary>
		private void DoRefreshViewRelatedScheduleCutList(IView view, ArrayList AssemblySequenceIDList, string ScheduleID, string AssemblyInstruction, string sessionID)
		{
			ArrayList arrListScheduleID = new ArrayList();
			arrListScheduleID.Add(ScheduleID);
			
			m_oDataAccess.GetAssemblySequenceCutListViewItemsWithPaging(view, arrListScheduleID, AssemblySequenceIDList, AssemblyInstruction, sessionID);
		}

		/// <summary>
		/// Prints the selected paperwork, cut-list and label reports for one schedule, in that
		/// order. Each report uses its own stored view, else the given view, else a generated
		/// default. The view is refilled for the schedule and printed only if it has rows. With
		/// ApplyWOSort, filter columns are cleared before the fetch and rows are reordered by work
		/// order afterwards using oWOSortList.
		/// </summary>
		private void PrintReleaseReportsRelatedSchedule(IView view, AssemblyStatus assemblyStatus, System.Collections.ArrayList alSelectedPaperwork,
			System.Collections.ArrayList alSelectedLabels, System.Collections.ArrayList alSelectedCutList, ViewBatch oBatch, ArrayList AssemblySequenceIDList,
			string ScheduleID, WOSortList oWOSortList, bool ApplyWOSort, string AssemblyInstruction, ScheduleTypes oScheduleTypes, string scheduleName, string sessionID)
		{
			bool bSomeReportPrinted = false;

			for (int i = 0; i < alSelectedPaperwork.Count; i++)
			{
				SchedulerActiveReport oActiveReport = (SchedulerActiveReport)alSelectedPaperwork[i];
				// A report whose ViewID equals the empty Guid text or "0" has no stored view.
				IView oView = null;
				if (oActiveReport.ViewID.ToString() != System.Guid.Empty.ToString()
					&& oActiveReport.ViewID.ToString() != "0")
				{
					oView = m_oDataAccess.GetView(oActiveReport.ViewID.ToString());
				}

				if (oView == null)
					oView = view;
				if (oView == null)
				{
					if (oScheduleTypes == ScheduleTypes.Assembly)
					{
						oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
					else
					{
						oView = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
				}
				oView.ViewItems.Clear();
				if (ApplyWOSort)
				{
					// Filters are dropped so the fetch is not narrowed by the view's filter
					// columns before the work-order sort.
					oView.ClearFilterColumns();
				}
				DoRefreshViewRelatedSchedule(oView, AssemblySequenceIDList, ScheduleID, AssemblyInstruction, oScheduleTypes, sessionID);
				if (ApplyWOSort)
				{
					// SortAssemblySequenceByWorkOrderID returns the view to print, which replaces
					// oView.
					oView = m_oDataAccess.SortAssemblySequenceByWorkOrderID(oView, oWOSortList);
				}
				// Empty views are skipped, and only printed reports count toward
				// bSomeReportPrinted.
				if (oView.ViewItems.Count > 0)
				{
					ViewReporting v = new ViewReporting(m_oDataAccess, oView, oBatch, m_oConfig.ViewTagUseColumnName, m_oConfig);
					v.PrintReport(oActiveReport);
					v = null;
					bSomeReportPrinted = true;
				}
			}

			for (int i = 0; i < alSelectedCutList.Count; i++)
			{
				SchedulerActiveReport oActiveReport = (SchedulerActiveReport)alSelectedCutList[i];
				IView oView = null;
				if (oActiveReport.ViewID.ToString() != System.Guid.Empty.ToString()
					&& oActiveReport.ViewID.ToString() != "0")
				{
					oView = m_oDataAccess.GetView(oActiveReport.ViewID.ToString());
				}

				if (oView == null)
					oView = view;
				if (oView == null)
				{
					// Cut lists fall back to the assembly default view regardless of schedule
					// type.
					oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
				}
				oView.ViewItems.Clear();
				if (ApplyWOSort)
				{
					oView.ClearFilterColumns();
				}
				DoRefreshViewRelatedScheduleCutList(oView, AssemblySequenceIDList, ScheduleID, AssemblyInstruction, sessionID);
				if (ApplyWOSort)
				{
					oView = m_oDataAccess.SortAssemblySequenceByWorkOrderID(oView, oWOSortList);
				}
				if (oView.ViewItems.Count > 0)
				{
					ViewReporting v = new ViewReporting(m_oDataAccess, oView, oBatch, m_oConfig.ViewTagUseColumnName, m_oConfig);
					v.PrintReport(oActiveReport);
					v = null;
					bSomeReportPrinted = true;
				}
			}

			for (int i = 0; i < alSelectedLabels.Count; i++)
			{
				SchedulerActiveReport oActiveReport = (SchedulerActiveReport)alSelectedLabels[i];
				IView oView = null;
				if (oActiveReport.ViewID.ToString() != System.Guid.Empty.ToString()
					&& oActiveReport.ViewID.ToString() != "0")
				{
					oView = m_oDataAccess.GetView(oActiveReport.ViewID.ToString());
				}

				if (oView == null)
					oView = view;
				if (oView == null)
				{
					if (oScheduleTypes == ScheduleTypes.Assembly)
					{
						oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
					else
					{
						oView = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
				}
				oView.ViewItems.Clear();
				if (ApplyWOSort)
				{
					oView.ClearFilterColumns();
				}
				DoRefreshViewRelatedSchedule(oView, AssemblySequenceIDList, ScheduleID, AssemblyInstruction, oScheduleTypes, sessionID);
				if (ApplyWOSort)
				{
					oView = m_oDataAccess.SortAssemblySequenceByWorkOrderID(oView, oWOSortList);
				}
				if (oView.ViewItems.Count > 0)
				{
					ViewReporting v = new ViewReporting(m_oDataAccess, oView, oBatch, m_oConfig.ViewTagUseColumnName, m_oConfig);
					v.PrintReport(oActiveReport);
					v = null;
					bSomeReportPrinted = true;
				}
			}
			// The message appears only when at least one report was selected and none had rows to
			// print.
			if (!bSomeReportPrinted)
			{
				if (alSelectedCutList.Count > 0 || alSelectedLabels.Count > 0 || alSelectedPaperwork.Count > 0)
				{
					System.Windows.Forms.MessageBox.Show("No reports were printed for the \"" + scheduleName + "\" schedule. It is possible that the report's view has filtered out all of the records.",
						"Schedule: " + scheduleName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
				}
			}
		}

		/// <summary>
		/// Uses the same three-pass printing as PrintReleaseReportsRelatedSchedule, without the
		/// work-order sort or filter clearing and with an empty assembly instruction.
		/// </summary>
		private void PrintReleaseReports(IView view, AssemblyStatus assemblyStatus, System.Collections.ArrayList alSelectedPaperwork, System.Collections.ArrayList alSelectedLabels,
			System.Collections.ArrayList alSelectedCutList, ArrayList AssemblySequenceIDList, ViewBatch oBatch, string ScheduleID, ScheduleTypes oScheduleTypes, string scheduleName, string sessionID)
		{
			bool bSomeReportPrinted = false;

			for (int i = 0; i < alSelectedPaperwork.Count; i++)
			{
				SchedulerActiveReport oActiveReport = (SchedulerActiveReport)alSelectedPaperwork[i];
				IView oView = null;
				if (oActiveReport.ViewID.ToString() != System.Guid.Empty.ToString()
					&& oActiveReport.ViewID.ToString() != "0")
				{
					oView = m_oDataAccess.GetView(oActiveReport.ViewID.ToString());
				}

				if (oView == null)
					oView = view;
				if (oView == null)
				{
					if (oScheduleTypes == ScheduleTypes.Assembly)
					{
						oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
					else
					{
						oView = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
				}
				oView.ViewItems.Clear();
				DoRefreshViewRelatedSchedule(oView, AssemblySequenceIDList, ScheduleID, String.Empty, oScheduleTypes, sessionID);
	
				if (oView.ViewItems.Count > 0)
				{
					ViewReporting v = new ViewReporting(m_oDataAccess, oView, oBatch, m_oConfig.ViewTagUseColumnName, m_oConfig);
					v.PrintReport(oActiveReport);
					v = null;
					bSomeReportPrinted = true;
				}
			}

			for (int i = 0; i < alSelectedCutList.Count; i++)
			{
				SchedulerActiveReport oActiveReport = (SchedulerActiveReport)alSelectedCutList[i];
				IView oView = null;
				if (oActiveReport.ViewID.ToString() != System.Guid.Empty.ToString()
					&& oActiveReport.ViewID.ToString() != "0")
				{
					oView = m_oDataAccess.GetView(oActiveReport.ViewID.ToString());
				}

				if (oView == null)
					oView = view;
				if (oView == null)
				{
					oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
				}
				oView.ViewItems.Clear();
				DoRefreshViewRelatedScheduleCutList(oView, AssemblySequenceIDList, ScheduleID, String.Empty, sessionID);
	
				if (oView.ViewItems.Count > 0)
				{
					ViewReporting v = new ViewReporting(m_oDataAccess, oView, oBatch, m_oConfig.ViewTagUseColumnName, m_oConfig);
					v.PrintReport(oActiveReport);
					v = null;
					bSomeReportPrinted = true;
				}
			}

			for (int i = 0; i < alSelectedLabels.Count; i++)
			{
				SchedulerActiveReport oActiveReport = (SchedulerActiveReport)alSelectedLabels[i];
				IView oView = null;
				if (oActiveReport.ViewID.ToString() != System.Guid.Empty.ToString()
					&& oActiveReport.ViewID.ToString() != "0")
				{
					oView = m_oDataAccess.GetView(oActiveReport.ViewID.ToString());
				}
				if (oView == null)
					oView = view;
				if (oView == null)
				{
					if (oScheduleTypes == ScheduleTypes.Assembly)
					{
						oView = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
					else
					{
						oView = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
					}
				}
				oView.ViewItems.Clear();
				DoRefreshViewRelatedSchedule(oView, AssemblySequenceIDList, ScheduleID, String.Empty, oScheduleTypes, sessionID);

				if (oView.ViewItems.Count > 0)
				{
					ViewReporting v = new ViewReporting(m_oDataAccess, oView, oBatch, m_oConfig.ViewTagUseColumnName, m_oConfig);
					v.PrintReport(oActiveReport);
					v = null;
					bSomeReportPrinted = true;
				}
			}
			if (!bSomeReportPrinted)
			{
				if (alSelectedCutList.Count > 0 || alSelectedLabels.Count > 0 || alSelectedPaperwork.Count > 0)
				{
					System.Windows.Forms.MessageBox.Show("No reports were printed for the \"" + scheduleName + "\" schedule. It is possible that the report's view has filtered out all of the records.",
						"Schedule: " + scheduleName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
				}
			}
		}
		#endregion

		#region ESS
		/// <summary>
		/// Routes by the tab's text, so the page captions must stay exactly Pending, Batched, WIP,
		/// Completed and All. Each list tab makes its control's view current and triggers a search;
		/// Batched instead hands the schedule to ctlBatch.
		/// </summary>
		private void tabSchedules_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			TabPage t = tabSchedules.TabPages[tabSchedules.SelectedIndex];
			if (t.Text.Equals("Pending"))
			{
				m_bShowAll = false;
				m_eCurrentStatusView = AssemblyStatus.Pending;
				m_oView = pendingControl1.View;
				pendingControl1.SetCurrentView(m_oView.Name);
			}
			else if (t.Text.Equals("Batched"))
			{
				m_bShowAll = false;
				m_eCurrentStatusView = AssemblyStatus.Batched;
				ctlBatch.CurrentSchedule = m_oCurrentMasterSchedule;
				ctlBatch.RefreshControl();
			}
			else if (t.Text.Equals("WIP"))
			{
				m_bShowAll = false;
				m_eCurrentStatusView = AssemblyStatus.WIP;
				m_oView = wipControl1.View;
				wipControl1.SetCurrentView(m_oView.Name);
			}
			else if (t.Text.Equals("Completed"))
			{
				m_bShowAll = false;
				m_eCurrentStatusView = AssemblyStatus.Complete;
				m_oView = completeControl1.View;
				completeControl1.SetCurrentView(m_oView.Name);
			}
			else if (t.Text.Equals("All"))
			{
				m_bShowAll = true;
				m_eCurrentStatusView = AssemblyStatus.All;
				m_oView = allControl1.View;
				allControl1.SetCurrentView(m_oView.Name);
			}

			// No search runs for Batched or before any schedule has been chosen.
			if (!t.Text.Equals("Batched") && m_oCurrentMasterSchedule != null)
			{
				DoSearch();
			}
		}

		/// <summary>
		/// Index 0 means no date filter and disables the pickers. Any other index enables them and
		/// copies their current values.
		/// </summary>
		private void comboxBoxTypeDate_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (comboxBoxTypeDate.SelectedIndex > 0)
			{
				dtStartDate.Enabled = true;
				dtEndDate.Enabled = true;
				m_dtStartDate = dtStartDate.Value;
				m_dtEndDate = dtEndDate.Value;
			}
			else
			{
				dtStartDate.Enabled = false;
				dtEndDate.Enabled = false;
			}

			// The index is cast directly to FilterTypeDateSchedule, so the combo's item order must
			// match the enum's values.
			m_eDateFilterType = (FilterTypeDateSchedule)comboxBoxTypeDate.SelectedIndex;
		}

		private void dtStartDate_ValueChanged(object sender, System.EventArgs e)
		{
			m_dtStartDate = dtStartDate.Value;
		}

		private void dtEndDate_ValueChanged(object sender, System.EventArgs e)
		{
			m_dtEndDate = dtEndDate.Value;
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			InitializeScheduleList();
		}
		#endregion

		#region Tree events
		/// <summary>
		/// Double-clicking a schedule node makes it current and searches it. Choosing a different
		/// schedule resets m_oView to null, so DoSearch picks a view afresh, and sets the view type
		/// from the schedule type.
		/// </summary>
		private void tvSchedules_NodeMouseDoubleClick(object sender, System.Windows.Forms.TreeNodeMouseClickEventArgs e)
		{
			TreeNode oSelectedNode = e.Node;
			if (oSelectedNode != null)
			{
				// Every node's Tag must hold a MasterSchedule.
				MasterSchedule oSelectedSchedule = (MasterSchedule)oSelectedNode.Tag;
                if (m_oCurrentMasterSchedule == null  || 
                    ( m_oCurrentMasterSchedule != null && oSelectedSchedule.ScheduleID != m_oCurrentMasterSchedule.ScheduleID))
				{
					m_oCurrentMasterSchedule = oSelectedSchedule;
					m_oView = null;
					m_eCurrentViewType = m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.Assembly ? ViewTypes.Assembly : ViewTypes.WorkOrder;
					SetViewType();
					tvSchedules.BeginUpdate();


					// Only one node is highlighted at a time: the previous one goes back to the
					// tree's colour and a regular font.
					if (m_oSelectedNode != null)
					{
						m_oSelectedNode.BackColor = tvSchedules.BackColor;
						m_oSelectedNode.NodeFont = new Font(tvSchedules.Font, FontStyle.Regular);
					}
					oSelectedNode.BackColor = Color.LightBlue;
					oSelectedNode.NodeFont = new Font(tvSchedules.Font, FontStyle.Bold);
					m_oSelectedNode = oSelectedNode;
					tvSchedules.EndUpdate();
				}

				TabPage t = tabSchedules.SelectedTab;
				if (t.Text.Equals("Batched"))
				{
					// ctlBatch gets the tree's selected node rather than the double-clicked one.
					ctlBatch.CurrentSchedule = (MasterSchedule)tvSchedules.SelectedNode.Tag;
					ctlBatch.RefreshControl();
				}
				else
				{
					DoSearch();
				}

				// UpdateTitle, when subscribed, receives a title ending in the schedule name.
				if (UpdateTitle != null)
				{
					UpdateTitle("CalnoVio - Schedules - " + m_oCurrentMasterSchedule.Name);
				}
			}
		}
		#endregion
		#region Status Bar - Show | Hide
		/// <summary>
		/// Toggles the legend panel and keeps the button's checked state in step. When shown, the
		/// splitter sits 265 pixels above the bottom, so a 700-pixel-high container gives a
		/// distance of 435.
		/// </summary>
		private void btnLegend_Click(object sender, System.EventArgs e)
		{
			splitScheduleLegend.Panel2Collapsed = !splitScheduleLegend.Panel2Collapsed;
			btnLegend.Checked = !splitScheduleLegend.Panel2Collapsed;
			if (!splitScheduleLegend.Panel2Collapsed)
			{
				splitScheduleLegend.SplitterDistance = splitScheduleLegend.Height - 265;
			}
		}
		#endregion
		#endregion
	}
}
