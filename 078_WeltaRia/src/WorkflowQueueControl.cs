/*
 * Hosts the workflow queue: tabs for tasks, workflow quotes, notifications, an optional quote
 * diagram and optional custom-process items, all filled through the WorkflowHelper supplied via
 * the WorkflowHelper property. Initialize fixes one of two modes. Given a quote, the control works
 * on that quote's in-memory QuoteWFInfo and reports changes through the static QuoteSetDirty and
 * QuoteSave events. Without one, it pages through the user's queue from the helper, and for each
 * quote it changes it locks, reloads, saves and unlocks. Most actions end in RefreshQueue, which
 * redraws only the selected tab, while m_bLoading keeps the selection and filter handlers quiet
 * during setup and redraws.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Events;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using ZALDETIA.WorkflowProject;
using TenTec.Windows.iGridLib;
using ZALDETIA.WorkflowProject.WorkflowProjectResource;

namespace WeltaRia
{
	public partial class WorkflowQueueControl : UserControl
	{
		public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);

		/// <summary>
		/// Static, so every subscriber receives dirty notices from every instance of this control.
		/// DoQuoteSetDirty raises it and then redraws, but only when at least one handler is
		/// attached.
		/// </summary>
		public static event OnQuoteSetDirtyHandler QuoteSetDirty;

		public delegate bool OnQuoteSaveHandler(clsQuotation oQuote);

		/// <summary>
		/// Static like QuoteSetDirty. It is raised by DoQuoteSave, and directly by
		/// btnCompleteTask_Click when completing a step starts engineering. The handler's bool
		/// result is not used anywhere in this class.
		/// </summary>
		public static event OnQuoteSaveHandler QuoteSave;

		/// <summary>
		/// Raised by CustomProcessDoOrder with the quote ID that the custom items control passes to
		/// its own EngineerOrderDelegate.
		/// </summary>
		public event OnQuoteReadyForOrder EngineerOrderDelegate;

		/// <summary>
		/// Must be set through the WorkflowHelper property before Initialize. While it is null,
		/// Initialize returns at once and the control stays uninitialized.
		/// </summary>
		private WorkflowHelper m_oWFHelper;

		/// <summary>
		/// True once Initialize has been given a quote. In most handlers it selects the in-memory
		/// branch instead of the lock, reload, save and unlock branch.
		/// </summary>
		private bool m_bFromQuote;

		private clsQuotation m_oQuote;

		/// <summary>
		/// Set only in quote mode. This is the live workflow info that task and notification
		/// actions edit before the host is told the quote is dirty.
		/// </summary>
		private QuoteWFInfo m_oQuoteWFInfo;

		/// <summary>
		/// Workflow groups looked up by group ID, both for task filtering and for deciding whether
		/// the user may act on a task. Initialize fills it per user, and every RefreshQueue
		/// replaces it.
		/// </summary>
		private WorkflowGroupList m_alGroups;

		/// <summary>
		/// Top-level notifications from the last DisplayNotifcationTab call. btnViewNoteInfo looks
		/// parents up here by ID, so it sees the list as of the last time the notifications tab was
		/// shown.
		/// </summary>
		private NotificationList m_alNotifications;

		private WorkflowProject.QuoteDiagramControl quoteDiagramControl1;

		private CustomItemsControl m_oCustomItemsControl;

		/// <summary>
		/// Set near the end of Initialize. Tab changes are ignored until then.
		/// </summary>
		private bool m_bInitialized;

		/// <summary>
		/// Task page size. nudPageSizeTasks_ValueChanged keeps it a multiple of 10.
		/// </summary>
		private int m_iPageSizeTasks;

		/// <summary>
		/// Zero-based offset of the first task requested from the helper. The page buttons move it
		/// in steps of m_iPageSizeTasks, and Refresh resets it to 0.
		/// </summary>
		private int m_iIndexTasks;

		private int m_iPageSizeQuotes;

		/// <summary>
		/// Paging offset for the quotes tab, paired with m_iPageSizeQuotes and driven by
		/// nudPageSizeQuotes and the quote page buttons.
		/// </summary>
		private int m_iIndexQuotes;

		/// <summary>
		/// True while Initialize or RefreshQueue runs. The selection, filter and tab-change
		/// handlers check it, so programmatic changes to combos, check boxes and grids do not start
		/// another refresh.
		/// </summary>
		private bool m_bLoading;

		/// <summary>
		/// Taken from Initialize. It disables the editing buttons and menu items, and it is passed
		/// to the task, notification and diagram views so they open read-only.
		/// </summary>
		private bool m_bReadOnly;

		/// <summary>
		/// Region loaded from the custom UI framework in queue mode. Its event aggregator carries
		/// this control's tab-change and refresh events out, and carries quote selection and
		/// diagram requests from custom tabs in.
		/// </summary>
		private IRegionWrapper m_oCustomRegion;

		/// <summary>
		/// Created in the constructor and handed to LoadCustomRegion as the host control of the
		/// region.
		/// </summary>
		private TabControl m_oCustomTabControl;

		/// <summary>
		/// Last quote ID published by the custom region. SelectedQuote falls back to it when the
		/// selected tab is none of this control's own tabs.
		/// </summary>
		private Guid m_gCustomQuoteID;

		public WorkflowQueueControl()
		{
			InitializeComponent();
			m_bInitialized = false;
			m_oCustomTabControl = new TabControl();
		}

		/// <summary>
		/// Queue mode: no quote attached and editing allowed, so the control works on the current
		/// user's whole workflow queue.
		/// </summary>
		public void Initialize(clsApplicationObject oAppObject, AProgrammingPoints oProgrammingPoints)
		{
			Initialize(null, readOnly: false, oAppObject, oProgrammingPoints);
		}

		/// <summary>
		/// Builds tabs, filters and button visibility for the chosen mode. In queue mode no data is
		/// loaded here. In quote mode the first RefreshQueue runs before returning.
		/// </summary>
		public void Initialize(clsQuotation quote, bool readOnly, clsApplicationObject oAppObject, AProgrammingPoints oProgrammingPoints)
		{
			// Without a helper nothing can be loaded, so the control stays uninitialized and tab
			// changes keep being ignored.
			if (m_oWFHelper == null)
			{
				return;
			}
			// Set first so that the SelectedIndexChanged and CheckedChanged events fired by the
			// combo and check box changes below skip their refreshes. It is cleared at the very
			// end.
			m_bLoading = true;
			m_bReadOnly = readOnly;
			if (quote != null)
			{
				m_bFromQuote = true;
				m_oQuoteWFInfo = quote.QuoteWFInfo;
				m_oQuote = quote;
			}
			cmboTaskViews.Items.Clear();
			// In quote mode the Deadline, QuoteNumber, StartDay and OverdueTasks options are
			// skipped. In queue mode every QuoteTaskSortOptions value is offered, in enum order.
			QuoteTaskSortOptions[] enumValues = (QuoteTaskSortOptions[])Enum.GetValues(typeof(QuoteTaskSortOptions));
			foreach (QuoteTaskSortOptions quoteTaskSortOptions in enumValues)
			{
				if (!m_bFromQuote)
				{
					cmboTaskViews.Items.Add(quoteTaskSortOptions);
				}
				else
				{
					switch (quoteTaskSortOptions)
					{
					default:
						cmboTaskViews.Items.Add(quoteTaskSortOptions);
						break;
					case QuoteTaskSortOptions.Deadline:
					case QuoteTaskSortOptions.QuoteNumber:
					case QuoteTaskSortOptions.StartDay:
					case QuoteTaskSortOptions.OverdueTasks:
						break;
					}
				}
			}
			// The first option becomes the default grouping. DisplayTaskTab uses its name as the
			// group column key.
			cmboTaskViews.SelectedIndex = 0;
			// DisplayQuotesTab uses the name of the selected QuoteWFInfoSortOptions value as the
			// quotes grid's group column key.
			cmboQuoteGroupBy.DataSource = Enum.GetValues(typeof(QuoteWFInfoSortOptions));
			cmboQuoteGroupBy.SelectedIndex = 0;
			cmboGroups.Items.Clear();
			m_alGroups = WorkflowHelperShared.GetAllWorkflowGroupsForUser(m_oWFHelper.AppObject);
			foreach (WorkflowGroup item in m_alGroups)
			{
				cmboGroups.Items.Add(item);
			}
			// "All" is inserted only when there is more than one group. DisplayTaskTab treats
			// index 0 as no group filter, so with a single group that group sits at index 0 and
			// the combo is disabled.
			if (cmboGroups.Items.Count > 1)
			{
				cmboGroups.Items.Insert(0, "All");
				cmboGroups.Enabled = true;
			}
			else
			{
				cmboGroups.Enabled = false;
			}
			// The remove-quote button is shown only to users with the WorkflowRemoveQuotes
			// security setting.
			if (!m_oWFHelper.User.ValidateSecurity("WorkflowRemoveQuotes"))
			{
				pnlRemoveQuoteButton.Visible = false;
			}
			else
			{
				pnlRemoveQuoteButton.Visible = true;
			}
			if (m_bFromQuote)
			{
				pnlButtons.Visible = false;
				viewQuoteDiagramToolStripMenuItem.Visible = false;
				viewQuoteDiagramToolStripMenuItem1.Visible = false;
				viewQuoteToolStripMenuItem.Visible = false;
				tabControl1.TabPages.Remove(tabQuotes);
				if (!m_oWFHelper.User.ValidateSecurity("WorkflowHideQuoteDiagram"))
				{
					// The diagram control edits the same QuoteWFInfo and quote. Its dirty and save
					// notices are forwarded through DoQuoteSetDirty and DoQuoteSave, so the host
					// hears them and the queue redraws.
					quoteDiagramControl1 = new WorkflowProject.QuoteDiagramControl();
					quoteDiagramControl1.Dock = DockStyle.Fill;
					tbDiagram.Controls.Add(quoteDiagramControl1);
					quoteDiagramControl1.Initialize(m_oQuoteWFInfo, m_oWFHelper, quote, m_bReadOnly);
					quoteDiagramControl1.QuoteSetDirty += DoQuoteSetDirty;
					quoteDiagramControl1.QuoteSave += DoQuoteSave;
					// In quote mode the diagram tab is the one selected first when it exists.
					tabControl1.SelectedTab = tbDiagram;
				}
				else
				{
					tabControl1.TabPages.Remove(tbDiagram);
				}
				lblPageSizeTasks.Visible = false;
				lblPageTasks.Visible = false;
				nudPageSizeTasks.Visible = false;
				btnPrevTasks.Visible = false;
				btnNextTasks.Visible = false;
				cmboTaskViews.Items.Remove(QuoteTaskSortOptions.QuoteNumber);
				// Every task here comes from the one quote's task list, so the quote number,
				// client, quote and project columns are hidden.
				iGridTasks.Cols["QuoteNumber"].Visible = false;
				iGridTasks.Cols["ClientName"].Visible = false;
				iGridTasks.Cols["QuoteName"].Visible = false;
				iGridTasks.Cols["ProjectName"].Visible = false;
				// The Show All check box is offered only in quote mode. In queue mode it is forced
				// unchecked, so the client-side task filters always apply there.
				chbxShowAllTasks.Visible = true;
			}
			else
			{
				tabControl1.TabPages.Remove(tbDiagram);
				chbxShowAllTasks.Checked = false;
				chbxShowAllTasks.Visible = false;
				// Users with WorkflowHideQuoteDiagram lose every entry point to
				// FormViewQuoteDiagram in queue mode: the button panel and the three menu items.
				if (oAppObject.User.ValidateSecurity("WorkflowHideQuoteDiagram"))
				{
					pnlViewDiagramButton.Visible = false;
					viewQuoteToolStripMenuItem.Visible = false;
					viewQuoteDiagramToolStripMenuItem.Visible = false;
					viewQuoteDiagramToolStripMenuItem1.Visible = false;
				}
			}
			if (cmboGroups.Items.Count > 0)
			{
				cmboGroups.SelectedIndex = 0;
			}
			cmboTaskViews.SelectedIndex = 0;
			WorkflowTaskList customProcessTasksForUser = m_oWFHelper.GetCustomProcessTasksForUser();
			// The custom items tab needs all five conditions: the custom process workflow enabled
			// in configuration, at least one custom process task for the user, special orders
			// enabled, a manufacturer user, and the Engineer security setting. Otherwise the tab
			// page is removed.
			if (oAppObject.AppConfig.EnableCustomProcessWF && customProcessTasksForUser.Count > 0 && oAppObject.AppConfig.SpecialOrder && oAppObject.User.Manufacturer && oAppObject.User.ValidateSecurity("Engineer"))
			{
				if (m_oCustomItemsControl == null)
				{
					// Created once and kept in the field. SelectedQuote and RefreshQueue read it
					// whenever the custom items tab is selected.
					m_oCustomItemsControl = new CustomItemsControl();
				}
				m_oCustomItemsControl.Dock = DockStyle.Fill;
				tabCustomItems.Controls.Add(m_oCustomItemsControl);
				m_oCustomItemsControl.Initialize(quote, m_oWFHelper, m_alGroups, m_bReadOnly, oAppObject, oProgrammingPoints);
				m_oCustomItemsControl.EngineerOrderDelegate += CustomProcessDoOrder;
			}
			else
			{
				tabControl1.Controls.Remove(tabCustomItems);
			}
			// Paging restarts at the first page, using the sizes currently shown in the spin
			// boxes.
			m_iIndexTasks = 0;
			m_iPageSizeTasks = (int)nudPageSizeTasks.Value;
			m_iIndexQuotes = 0;
			m_iPageSizeQuotes = (int)nudPageSizeQuotes.Value;
			btnViewQuoteHistory.Visible = false;
			btnViewTaskHistory.Visible = false;
			viewTaskHistoryToolStripMenuItem.Visible = false;
			toolStripMenuItem3.Visible = false;
			toolstripQuotes.Visible = false;
			btnClaimTask.Visible = false;
			btnUnclaimTask.Visible = false;
			btnBuildTest.Visible = false;
			btnClearAll.Visible = false;
			// Notifications are grouped first by quote number and then by parent notification.
			// DisplayNotifcationTab relies on this two-level grouping when it labels the group
			// rows.
			iGridNotifications.GroupObject.Add("QuoteNumber");
			iGridNotifications.GroupObject.Add("ParentID");
			if (m_bReadOnly)
			{
				btnAccept.Enabled = false;
				btnClaimTask.Enabled = false;
				btnCompleteTask.Enabled = false;
				btnDismissTask.Enabled = false;
				btnIgnore.Enabled = false;
				btnUnclaimTask.Enabled = false;
				autocompleteToolStripMenuItem.Visible = false;
				ignoreToolStripMenuItem.Visible = false;
				completeTaskToolStripMenuItem.Visible = false;
				completeTaskToolStripMenuItem.Visible = false;
				claimTaskToolStripMenuItem.Visible = false;
				unclaimTaskToolStripMenuItem.Visible = false;
			}
			// Set before the first refresh. In queue mode the grids stay empty until the host
			// calls RefreshQueue, or the user presses Refresh or changes tab.
			m_bInitialized = true;
			if (m_bFromQuote)
			{
				RefreshQueue();
			}
			// The custom region is loaded only in queue mode, and only when the programming points
			// supply a framework instance.
			if (oProgrammingPoints != null && quote == null)
			{
				ABootstrapper customUIFrameworkInstance = oProgrammingPoints.GetCustomUIFrameworkInstance();
				if (customUIFrameworkInstance != null)
				{
					ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTaskParameters navigationParameters = new ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTaskParameters
					{
						AppObject = oAppObject,
						ReadOnly = readOnly,
						WorkflowHelper = m_oWFHelper,
						WorkflowTabControl = tabControl1
					};
					m_oCustomRegion = customUIFrameworkInstance.LoadCustomRegion(m_oCustomTabControl, "WorkflowTaskTabPage", navigationParameters);
					// Custom tabs report their selected quote here. SelectedQuote returns this ID
					// when a tab other than the built-in ones is selected.
					m_oCustomRegion.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTaskTabQuoteSelectionChangeEvent>().Subscribe(delegate(ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTaskTabQuoteSelectionChangeEventParameters args)
					{
						m_gCustomQuoteID = args.QuoteID;
					});
					// A diagram request from a custom tab runs the View Diagram path, which reads
					// SelectedQuote and so uses the ID stored above.
					m_oCustomRegion.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTaskTabViewDiagramClickEvent>().Subscribe(delegate(ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabViewDiagramClickParameters args)
					{
						btnView_Click(args.Sender, args.Event);
					});
				}
			}
			m_bLoading = false;
		}

		/// <summary>
		/// Disables every action button and redraws only the selected tab. The notifications grid
		/// is filled only by tabControl1_SelectedIndexChanged, but the notifications tab caption
		/// count is updated on each call.
		/// </summary>
		public void RefreshQueue()
		{
			// Rebuilding a grid raises SelectionChanged. With m_bLoading set, those handlers
			// return early, so the buttons stay disabled until the user selects a row again.
			m_bLoading = true;
			btnAccept.Enabled = false;
			btnIgnore.Enabled = false;
			btnViewNoteInfo.Enabled = false;
			btnCompleteTask.Enabled = false;
			btnDismissTask.Enabled = false;
			btnViewTaskInfo.Enabled = false;
			btnViewTaskHistory.Enabled = false;
			btnClaimTask.Enabled = false;
			btnUnclaimTask.Enabled = false;
			btnViewQuoteHistory.Enabled = false;
			// Reloaded on each refresh from GetAllWorkflowGroups, a different call from the
			// per-user one Initialize used to fill cmboGroups.
			m_alGroups = m_oWFHelper.GetAllWorkflowGroups();
			TabPage selectedTab = tabControl1.SelectedTab;
			if (selectedTab == tabTasks)
			{
				DisplayTaskTab();
			}
			else if (selectedTab == tabQuotes)
			{
				DisplayQuotesTab();
			}
			else if (selectedTab == tbDiagram && quoteDiagramControl1 != null)
			{
				// The diagram tab exists only in quote mode, and its control only when the user
				// may see diagrams, hence the null check.
				quoteDiagramControl1.DisplayQuote();
			}
			else if (selectedTab == tabCustomItems)
			{
				m_oCustomItemsControl.DisplayCustomTasks();
			}
			// Quote mode counts the quote's top-level notifications; queue mode asks the helper
			// for the user's count. The page is looked up by its Name, tabNotifications.
			if (m_bFromQuote)
			{
				tabControl1.TabPages["tabNotifications"].Text = "Notifications(" + m_oQuoteWFInfo.Notifications.Count + ")";
			}
			else
			{
				tabControl1.TabPages["tabNotifications"].Text = "Notifications(" + m_oWFHelper.GetNotificationCountForUser() + ")";
			}
			m_bLoading = false;
		}

		/// <summary>
		/// Returns the quote behind the first selected row of the visible tab. It returns
		/// Guid.Empty when nothing is selected or the row has no Tag. The diagram tab always yields
		/// the control's own quote.
		/// </summary>
		public Guid SelectedQuote
		{
			get
			{
				Guid empty = Guid.Empty;
				TabPage selectedTab = tabControl1.SelectedTab;
				if (selectedTab == tabTasks)
				{
					if (iGridTasks.SelectedRows.Count > 0 && iGridTasks.SelectedRows[0].Tag != null)
					{
						empty = ((QuoteTask)iGridTasks.SelectedRows[0].Tag).QuoteID;
					}
				}
				else if (selectedTab == tabQuotes)
				{
					if (iGridQuotes.SelectedRows.Count > 0 && iGridQuotes.SelectedRows[0].Tag != null)
					{
						empty = ((QuoteWFInfo)iGridQuotes.SelectedRows[0].Tag).QuoteID;
					}
				}
				else if (selectedTab == tabNotifications)
				{
					if (iGridNotifications.SelectedRows.Count > 0 && iGridNotifications.SelectedRows[0].Tag != null)
					{
						// Notification group rows carry their parent Notification in Tag, so
						// selecting a group row yields the parent's quote.
						empty = ((Notification)iGridNotifications.SelectedRows[0].Tag).QuoteID;
					}
				}
				else if (selectedTab == tabCustomItems)
				{
					empty = m_oCustomItemsControl.SelectedQuote;
				}
				else if (selectedTab == tbDiagram)
				{
					empty = m_oQuoteWFInfo.QuoteID;
				}
				else
				{
					// Any tab not listed above belongs to the custom region, so the ID it last
					// published is used.
					empty = m_gCustomQuoteID;
				}
				return empty;
			}
		}

		/// <summary>
		/// Write-only. It must be assigned before Initialize, which returns immediately while the
		/// helper is null.
		/// </summary>
		public WorkflowHelper WorkflowHelper
		{
			set
			{
				m_oWFHelper = value;
			}
		}

		public bool IsInitialized => m_bInitialized;

		/// <summary>
		/// Forwards to the static QuoteSetDirty event and then redraws. Both steps are skipped when
		/// nothing is subscribed.
		/// </summary>
		private void DoQuoteSetDirty(bool fHeavy, clsQuotation oQuote)
		{
			if (QuoteSetDirty != null)
			{
				QuoteSetDirty(fHeavy, oQuote);
				RefreshQueue();
			}
		}

		/// <summary>
		/// Forwards to the static QuoteSave event and redraws. The handler's bool result is
		/// dropped.
		/// </summary>
		private void DoQuoteSave(clsQuotation oQuote)
		{
			if (QuoteSave != null)
			{
				QuoteSave(oQuote);
				RefreshQueue();
			}
		}

		/// <summary>
		/// Opens the diagram dialog for SelectedQuote and does nothing for Guid.Empty. When
		/// CheckQuoteLock returns true it has filled sWhoLocked, and the dialog opens read-only
		/// after a warning with nothing unlocked. Otherwise the dialog is editable, and UnlockQuote
		/// is called after it closes, whatever its result.
		/// </summary>
		private void btnView_Click(object sender, EventArgs e)
		{
			Guid selectedQuote = SelectedQuote;
			string sWhoLocked = "";
			if (!selectedQuote.Equals(Guid.Empty))
			{
				if (m_oWFHelper.CheckQuoteLock(selectedQuote, ref sWhoLocked))
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheQuoteIsCurrentlyLockedBy + sWhoLocked + CenterpointQuoteControlsResources.Strings.AndIsReadOnly, CenterpointQuoteControlsResources.Strings.ViewQuoteDiagram);
					FormViewQuoteDiagram formViewQuoteDiagram = new FormViewQuoteDiagram(m_oWFHelper, selectedQuote, bReadOnly: true);
					formViewQuoteDiagram.Icon = m_oWFHelper.Icon;
					formViewQuoteDiagram.ShowDialog();
				}
				else
				{
					FormViewQuoteDiagram formViewQuoteDiagram2 = new FormViewQuoteDiagram(m_oWFHelper, selectedQuote, bReadOnly: false);
					formViewQuoteDiagram2.Icon = m_oWFHelper.Icon;
					DialogResult dialogResult = formViewQuoteDiagram2.ShowDialog();
					m_oWFHelper.UnlockQuote(selectedQuote);
					// Only an OK result redraws the queue and tells custom tabs to refresh.
					if (dialogResult == DialogResult.OK)
					{
						RefreshQueue();
						PostCustomWorkflowTabRefreshEvent();
					}
				}
			}
		}

		/// <summary>
		/// Confirms first, then removes the quote only when it is not locked by someone else. The
		/// queue redraws only after a successful removal.
		/// </summary>
		private void btnDelete_Click(object sender, EventArgs e)
		{
			Guid selectedQuote = SelectedQuote;
			string sWhoLocked = "";
			if (!selectedQuote.Equals(Guid.Empty) && ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.AreYouSureYouWantToRemoveTheSelectedQuoteFromItsWorkflow, CenterpointQuoteControlsResources.Strings.RemoveQuote, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				if (!m_oWFHelper.CheckQuoteLock(selectedQuote, ref sWhoLocked))
				{
					if (m_oWFHelper.RemoveQuoteFromWorkflow(selectedQuote))
					{
						RefreshQueue();
						PostCustomWorkflowTabRefreshEvent();
					}
					// Runs whether or not RemoveQuoteFromWorkflow succeeded, so the lock taken by
					// the check is always released.
					m_oWFHelper.UnlockQuote(selectedQuote);
				}
				else
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheQuoteIsCurrentlyLockedBy + sWhoLocked + ".", CenterpointQuoteControlsResources.Strings.RemoveQuote);
				}
			}
		}

		/// <summary>
		/// Ignored during Initialize and refreshes. It redraws the new tab, fills the notifications
		/// grid (which RefreshQueue does not), and tells the custom region the new tab's Name when
		/// that event has subscribers.
		/// </summary>
		private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (m_bLoading || !m_bInitialized)
			{
				return;
			}
			RefreshQueue();
			// Delete works on SelectedQuote, which on the custom items tab comes from that
			// control.
			btnDelete.Enabled = tabControl1.SelectedTab != tabCustomItems;
			if (tabControl1.SelectedTab == tabNotifications)
			{
				DisplayNotifcationTab();
			}
			if (m_oCustomRegion != null && m_oCustomRegion.RegionEventAggregator != null && m_oCustomRegion.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabChangeEvent>().HasSubscribers)
			{
				ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabChangeEventParameters eventArgs = new ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabChangeEventParameters
				{
					TabName = tabControl1.SelectedTab.Name
				};
				m_oCustomRegion.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabChangeEvent>().Publish(eventArgs);
			}
		}

		/// <summary>
		/// A failed DoOpenQuote shows a message; an empty selection does nothing.
		/// </summary>
		private void btnOpenQuote_Click(object sender, EventArgs e)
		{
			Guid selectedQuote = SelectedQuote;
			if (!selectedQuote.Equals(Guid.Empty) && !m_oWFHelper.DoOpenQuote(selectedQuote))
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ThereWasAnIssueOpeningThisQuoteFromTheQueue, CenterpointQuoteControlsResources.Strings.OpenQuote);
			}
		}

		/// <summary>
		/// Both pagers go back to the first page before the redraw, and custom tabs are asked to
		/// refresh too.
		/// </summary>
		private void btnRefresh_Click(object sender, EventArgs e)
		{
			m_iIndexQuotes = 0;
			m_iIndexTasks = 0;
			RefreshQueue();
			PostCustomWorkflowTabRefreshEvent();
		}

		private void btnBuildTest_Click(object sender, EventArgs e)
		{
		}

		private void btnClearAll_Click(object sender, EventArgs e)
		{
		}

		private void CustomProcessDoOrder(Guid gQuoteID)
		{
			EngineerOrderDelegate(gQuoteID);
		}

		/// <summary>
		/// Publishes only when the region, its aggregator and refresh-event subscribers all exist.
		/// The payload is the Name of the selected tab page.
		/// </summary>
		private void PostCustomWorkflowTabRefreshEvent()
		{
			if (m_oCustomRegion != null && m_oCustomRegion.RegionEventAggregator != null && m_oCustomRegion.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabRefreshEvent>().HasSubscribers)
			{
				ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabRefreshEventParameters eventArgs = new ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabRefreshEventParameters
				{
					TabName = tabControl1.SelectedTab.Name
				};
				m_oCustomRegion.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomWorkflowTabRefreshEvent>().Publish(eventArgs);
			}
		}

		/// <summary>
		/// Each top-level notification's children become rows. The grid then groups them, and each
		/// innermost group row is labelled with, and tagged by, its parent notification.
		/// </summary>
		private void DisplayNotifcationTab()
		{
			((Control)iGridNotifications).SuspendLayout();
			if (m_bFromQuote)
			{
				m_alNotifications = m_oQuoteWFInfo.Notifications;
			}
			else
			{
				Cursor = Cursors.WaitCursor;
				m_alNotifications = m_oWFHelper.GetNotificationsForUser();
				Cursor = Cursors.Default;
			}
			iGridNotifications.BeginUpdate();
			iGridNotifications.Rows.Clear();
			// Maps each top-level NotificationID to its notification so group rows can find their
			// parent through the hidden ParentID column. Dictionary.Add throws ArgumentException
			// if two notifications share an ID.
			Dictionary<Guid, Notification> dictionary = new Dictionary<Guid, Notification>();
			foreach (Notification alNotification in m_alNotifications)
			{
				dictionary.Add(alNotification.NotificationID, alNotification);
				foreach (Notification item in alNotification.NotificationList)
				{
					iGRow iGRow = iGridNotifications.Rows.Add();
					iGRow.TreeButton = iGTreeButtonState.Hidden;
					iGRow.Cells["TaskName"].Value = item.TaskName;
					iGRow.Cells["Action"].Value = item.ActionString;
					// DateTime.MinValue means no date, and the cell is then left empty.
					if (item.OldDate != DateTime.MinValue)
					{
						iGRow.Cells["OldDate"].Value = item.OldDate.ToShortDateString();
					}
					if (item.TargetDate != DateTime.MinValue)
					{
						iGRow.Cells["NewDate"].Value = item.TargetDate.ToShortDateString();
					}
					// Accept notifications whose target date has passed are painted red.
					// TimeSpan.Days truncates toward zero, so a target of yesterday gives -1,
					// while any time later today gives 0 and is not marked.
					if (item.Action == NotificationActions.Accept && item.TargetDate.Subtract(DateTime.Today).Days < 0)
					{
						iGRow.CellStyle.BackColor = Color.Red;
					}
					iGRow.Cells["QuoteNumber"].Value = item.QuoteNumber;
					iGRow.Cells["ParentID"].Value = item.ParentID;
					iGRow.Tag = item;
				}
			}
			// Groups by the QuoteNumber and ParentID columns added to GroupObject in Initialize.
			iGridNotifications.Group();
			iGRow iGRow2 = null;
			// Walks rows in display order and remembers the latest group row. The ParentID group
			// row follows its QuoteNumber group row, so the first data row after it labels the
			// ParentID level. The null Tag check labels each group row only once.
			foreach (iGRow row in iGridNotifications.Rows)
			{
				if (row.Type == iGRowType.AutoGroupRow)
				{
					iGRow2 = row;
				}
				else if (row.Type == iGRowType.Normal && iGRow2 != null && iGRow2.Tag == null)
				{
					// Expects each child's ParentID to be the NotificationID of a top-level
					// notification added above; otherwise the dictionary indexer throws
					// KeyNotFoundException.
					Guid key = (Guid)row.Cells["ParentID"].Value;
					Notification notification = dictionary[key];
					iGridNotifications.RowTextCol.Cells[iGRow2.Index].Value = notification.ToString() + ", causing the following effects: ";
					// Tagging the group row with the parent lets SelectedQuote, the context menu
					// and View Info work when a group row is selected.
					iGRow2.Tag = notification;
				}
			}
			iGridNotifications.EndUpdate();
			((Control)iGridNotifications).ResumeLayout();
		}

		/// <summary>
		/// Expects a selected row whose Tag is a Notification. Quote mode completes it against the
		/// in-memory info and marks the quote dirty. Queue mode reloads the quote's info, points
		/// the notification at the fresh tasks with UpdateTaskReferences, completes, saves and
		/// unlocks.
		/// </summary>
		private void btnAccept_Click(object sender, EventArgs e)
		{
			Notification notification = (Notification)iGridNotifications.SelectedRows[0].Tag;
			string sWhoLocked = "";
			if (m_bFromQuote)
			{
				m_oWFHelper.DoCompleteNotification(m_oQuoteWFInfo, notification);
				DoQuoteSetDirty(fHeavy: false, m_oQuote);
			}
			else if (!m_oWFHelper.CheckQuoteLock(notification.QuoteID, ref sWhoLocked))
			{
				QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(notification.QuoteID);
				notification.UpdateTaskReferences(quoteWFInfo.Tasks);
				m_oWFHelper.DoCompleteNotification(quoteWFInfo, notification);
				m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
				m_oWFHelper.UnlockQuote(notification.QuoteID);
			}
			else
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheQuoteIsCurrentlyLockedBy + sWhoLocked + ".", CenterpointQuoteControlsResources.Strings.AcceptNotification);
			}
			// Redraws in every case, including when the quote was locked and nothing changed.
			RefreshQueue();
		}

		/// <summary>
		/// Opens the notification dialog for the selected row, or for its parent. A reported change
		/// redraws the queue, and in quote mode also marks the quote dirty.
		/// </summary>
		private void btnViewNoteInfo_Click(object sender, EventArgs e)
		{
			if (iGridNotifications.SelectedRows.Count <= 0)
			{
				return;
			}
			Notification notification = (Notification)iGridNotifications.SelectedRows[0].Tag;
			// A child notification is swapped for its parent from m_alNotifications, so the dialog
			// receives the parent.
			if (!notification.ParentID.Equals(Guid.Empty))
			{
				notification = m_alNotifications[notification.ParentID];
			}
			// The list carries the chosen notification's own ParentID and holds just that one
			// notification.
			NotificationList notificationList = new NotificationList(notification.ParentID);
			notificationList.Add(notification);
			bool flag = false;
			string sWhoLocked = "";
			if (m_bFromQuote)
			{
				flag = m_oWFHelper.ViewNotifications(m_oQuoteWFInfo, notificationList, m_bReadOnly, false);
				if (flag)
				{
					DoQuoteSetDirty(fHeavy: false, m_oQuote);
				}
			}
			else if (!m_oWFHelper.CheckQuoteLock(notification.QuoteID, ref sWhoLocked))
			{
				QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(notification.QuoteID);
				notification.UpdateTaskReferences(quoteWFInfo.Tasks);
				flag = m_oWFHelper.ViewNotifications(quoteWFInfo, notificationList, m_bReadOnly, false);
				// In this unlocked path the info is saved even when the dialog reports no change;
				// only the redraw depends on the result.
				m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
				m_oWFHelper.UnlockQuote(notification.QuoteID);
			}
			else
			{
				// Locked by someone else: the info is reloaded and shown read-only, and nothing is
				// saved or unlocked.
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ThisQuoteIsLockedBy + sWhoLocked + CenterpointQuoteControlsResources.Strings.AndIsReadOnly, CenterpointQuoteControlsResources.Strings.ViewNotifications);
				QuoteWFInfo quoteWFInfo2 = m_oWFHelper.GetQuoteWFInfo(notification.QuoteID);
				notification.UpdateTaskReferences(quoteWFInfo2.Tasks);
				flag = m_oWFHelper.ViewNotifications(quoteWFInfo2, notificationList, true, false);
			}
			if (flag)
			{
				RefreshQueue();
			}
		}

		/// <summary>
		/// Removes the selected notification, then rebuilds the list keeping only top-level
		/// notifications that still have children, so a parent whose last effect was ignored
		/// disappears too. Quote mode edits the in-memory info. Queue mode edits a freshly loaded
		/// copy under the lock, then saves.
		/// </summary>
		private void btnIgnore_Click(object sender, EventArgs e)
		{
			Notification notification = (Notification)iGridNotifications.SelectedRows[0].Tag;
			NotificationList notificationList = new NotificationList();
			string sWhoLocked = "";
			if (m_bFromQuote)
			{
				m_oQuoteWFInfo.Notifications.RemoveNotification(notification);
				foreach (Notification notification2 in m_oQuoteWFInfo.Notifications)
				{
					if (notification2.NotificationList.Count > 0)
					{
						notificationList.Add(notification2);
					}
				}
				m_oQuoteWFInfo.Notifications = notificationList;
				DoQuoteSetDirty(fHeavy: false, m_oQuote);
			}
			else if (!m_oWFHelper.CheckQuoteLock(notification.QuoteID, ref sWhoLocked))
			{
				QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(notification.QuoteID);
				notification.UpdateTaskReferences(quoteWFInfo.Tasks);
				quoteWFInfo.Notifications.RemoveNotification(notification);
				foreach (Notification notification3 in quoteWFInfo.Notifications)
				{
					// Each remaining notification is pointed at the reloaded task list before the
					// info is saved.
					notification3.UpdateTaskReferences(quoteWFInfo.Tasks);
					if (notification3.NotificationList.Count > 0)
					{
						notificationList.Add(notification3);
					}
				}
				quoteWFInfo.Notifications = notificationList;
				m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
				m_oWFHelper.UnlockQuote(notification.QuoteID);
			}
			else
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheQuoteIsCurrentlyLockedBy + sWhoLocked + ".", CenterpointQuoteControlsResources.Strings.IgnoreNotification);
			}
			RefreshQueue();
		}

		/// <summary>
		/// Enables the notification actions only for a row tagged with exactly a Notification.
		/// Accept and Ignore also need edit rights.
		/// </summary>
		private void iGridNotifications_SelectionChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				btnAccept.Enabled = false;
				btnIgnore.Enabled = false;
				btnViewNoteInfo.Enabled = false;
				if (iGridNotifications.SelectedRows.Count > 0 && iGridNotifications.SelectedRows[0].Tag != null && iGridNotifications.SelectedRows[0].Tag.GetType() == typeof(Notification))
				{
					Notification notification = (Notification)iGridNotifications.SelectedRows[0].Tag;
					btnAccept.Enabled = !m_bReadOnly;
					btnIgnore.Enabled = !m_bReadOnly;
					btnViewNoteInfo.Enabled = true;
					// Accept stays off for an Accept notification whose target date has passed,
					// the same rows DisplayNotifcationTab paints red.
					if (notification.Action == NotificationActions.Accept && notification.TargetDate.Subtract(DateTime.Today).Days < 0)
					{
						btnAccept.Enabled = false;
					}
				}
			}
		}

		/// <summary>
		/// A double click on a tagged row, group rows included, opens the notification info.
		/// </summary>
		private void iGridNotifications_DoubleClick(object sender, EventArgs e)
		{
			if (iGridNotifications.SelectedRows.Count > 0 && iGridNotifications.SelectedRows[0].Tag != null)
			{
				btnViewNoteInfo_Click(sender, e);
			}
		}

		/// <summary>
		/// The menu opens only for a right click while a tagged row is selected; its items call the
		/// same handlers as the toolbar.
		/// </summary>
		private void iGridNotifications_MouseClick(object sender, MouseEventArgs e)
		{
			if (iGridNotifications.SelectedRows.Count > 0 && iGridNotifications.SelectedRows[0].Tag != null && e.Button == MouseButtons.Right)
			{
				menuNotifications.Show(iGridNotifications.PointToScreen(e.Location));
			}
		}

		/// <summary>
		/// Rebuilds the tasks grid: it chooses the group filter and grouping column, and loads
		/// tasks from the quote or one page from the helper. It drops tasks by the client-side
		/// filters unless Show All is checked, fills the cells and their sort values, then sets the
		/// pager, sorts and groups.
		/// </summary>
		private void DisplayTaskTab()
		{
			((Control)iGridTasks).SuspendLayout();
			iGridTasks.Rows.Clear();
			int num = 0;
			// Index 0 means no group filter (num stays 0); with several groups that entry is
			// "All".
			if (cmboGroups.SelectedIndex > 0)
			{
				num = ((WorkflowGroup)cmboGroups.SelectedItem).GroupID;
			}
			QuoteTaskSortOptions quoteTaskSortOptions = (QuoteTaskSortOptions)cmboTaskViews.SelectedItem;
			iGridTasks.GroupObject.Clear();
			// The option's name is used as a column key, so every option offered in cmboTaskViews
			// must match a column Key of iGridTasks, such as Priority or Deadline.
			iGridTasks.GroupObject.Add(quoteTaskSortOptions.ToString());
			QuoteTaskList quoteTaskList;
			if (m_bFromQuote)
			{
				quoteTaskList = m_oQuoteWFInfo.Tasks;
			}
			else
			{
				Cursor = Cursors.WaitCursor;
				// The group, both check boxes, the page window and the chosen option are passed to
				// the helper; the loop below still filters each returned task.
				quoteTaskList = m_oWFHelper.GetQuoteTasksForUser(num, chbxShowInactive.Checked, chbxShowFinished.Checked, m_iIndexTasks, m_iPageSizeTasks, quoteTaskSortOptions);
				Cursor = Cursors.Default;
			}
			foreach (QuoteTask item in quoteTaskList)
			{
				bool flag = true;
				// A task is dropped at the first rule it fails: decision fork; no longer valid;
				// complete or dismissed while finished tasks are hidden; incomplete while inactive
				// ones are hidden; in a group other than the selected one; or, for non-admin users
				// with no group chosen, in a group whose security setting they lack.
				if (!chbxShowAllTasks.Checked)
				{
					if (item.Type == TaskTypes.DecisionFork)
					{
						flag = false;
					}
					else if (item.Status == QuoteTaskStatuses.NoLongerValid)
					{
						flag = false;
					}
					else if (!chbxShowFinished.Checked && (item.Status == QuoteTaskStatuses.Complete || item.Status == QuoteTaskStatuses.Dismissed))
					{
						flag = false;
					}
					else if (!chbxShowInactive.Checked && item.Status == QuoteTaskStatuses.Incomplete)
					{
						flag = false;
					}
					else if (num > 0 && item.GroupID > 0 && item.GroupID != num)
					{
						flag = false;
					}
					else if (!m_oWFHelper.User.ValidateSecurity("WorkflowAdmin") && num == 0 && item.GroupID > 0 && m_alGroups[item.GroupID] != null && !m_oWFHelper.User.ValidateSecurity(m_alGroups[item.GroupID].SecuritySetting))
					{
						flag = false;
					}
				}
				if (!flag)
				{
					continue;
				}
				iGRow iGRow = iGridTasks.Rows.Add();
				iGRow.Tag = item;
				iGRow.Cells["Name"].Value = item.Name;
				iGRow.Cells["Type"].Value = item.Type.ToString();
				iGRow.Cells["Priority"].Value = item.Priority;
				// Three priorities get whitespace strings of different lengths in place of their
				// value. iGridTasks_AfterAutoGroupRowCreated puts the task's Priority back into
				// the group row text.
				if (item.Priority == QuoteTaskPriorities.High)
				{
					iGRow.Cells["Priority"].Value = "";
				}
				else if (item.Priority == QuoteTaskPriorities.Highest)
				{
					iGRow.Cells["Priority"].Value = " ";
				}
				else if (item.Priority == QuoteTaskPriorities.Urgent)
				{
					iGRow.Cells["Priority"].Value = "  ";
				}
				iGRow.Cells["QuoteNumber"].Value = item.QuoteNumber;
				// Quote numbers sort by AuxValue, with the dash turned into a decimal point:
				// "1045-2" parses to 1045.2 under the invariant culture. A null, empty or
				// unparseable number sorts as 0.
				if (decimal.TryParse(string.IsNullOrEmpty(item.QuoteNumber) ? "" : item.QuoteNumber.Replace('-', '.'), NumberStyles.Number, CultureInfo.InvariantCulture, out var result))
				{
					iGRow.Cells["QuoteNumber"].AuxValue = result;
				}
				else
				{
					iGRow.Cells["QuoteNumber"].AuxValue = 0;
				}
				iGRow.Cells["DeadlineDate"].Value = item.DeadlineDate.ToShortDateString();
				// Date columns display the short date string but sort by the DateTime stored in
				// AuxValue.
				iGRow.Cells["DeadlineDate"].AuxValue = item.DeadlineDate;
				iGRow.Cells["StartDate"].Value = item.StartDate.ToShortDateString();
				iGRow.Cells["StartDate"].AuxValue = item.StartDate;
				iGRow.Cells["Status"].Value = item.Status.ToString();
				// The hidden Deadline and StartDay columns exist for custom grouping;
				// iGridTasks_CustomGroupValue replaces their group values with relative buckets.
				iGRow.Cells["Deadline"].Value = item.DeadlineDay;
				iGRow.Cells["StartDay"].Value = item.StartDay;
				iGRow.Cells["ClientName"].Value = item.ClientName;
				iGRow.Cells["QuoteName"].Value = item.QuoteName;
				iGRow.Cells["ProjectName"].Value = item.ProjectName;
			}
			// Pager text example: index 100, size 100 and 150 tasks in total gives "Tasks 101 -
			// 150 of 150", with Previous enabled and Next disabled because 200 >= 150. With no
			// tasks it reads "Tasks 1 - 0 of 0".
			int num2 = m_iIndexTasks + m_iPageSizeTasks;
			if (num2 > quoteTaskList.TotalTaskCount)
			{
				num2 = quoteTaskList.TotalTaskCount;
			}
			lblPageTasks.Text = "Tasks " + (m_iIndexTasks + 1) + " - " + num2 + " of " + quoteTaskList.TotalTaskCount;
			if (m_iIndexTasks == 0)
			{
				btnPrevTasks.Enabled = false;
			}
			else
			{
				btnPrevTasks.Enabled = true;
			}
			if (m_iIndexTasks + m_iPageSizeTasks >= quoteTaskList.TotalTaskCount)
			{
				btnNextTasks.Enabled = false;
			}
			else
			{
				btnNextTasks.Enabled = true;
			}
			iGridTasks.Sort();
			iGridTasks.Group();
			((Control)iGridTasks).ResumeLayout();
		}

		/// <summary>
		/// Completes the selected task if it is Active or Completing, and warns otherwise. Queue
		/// mode reloads the info under the lock, completes, saves on success and unlocks either
		/// way. A failure shows the helper's message or a generic text.
		/// </summary>
		private void btnCompleteTask_Click(object sender, EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			if (iGridTasks.SelectedRows.Count > 0 && iGridTasks.SelectedRows[0].Tag != null)
			{
				QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
				bool flag = true;
				string sWhoLocked = "";
				if (quoteTask.Status != QuoteTaskStatuses.Active && quoteTask.Status != QuoteTaskStatuses.Completing)
				{
					MessageBox.Show(CenterpointQuoteControlsResources.Strings.ThisTaskIsNotCurrentlyActiveOrIsAlreadyComplete, CenterpointQuoteControlsResources.Strings.Warning);
				}
				else if (m_bFromQuote)
				{
					// When completing this step starts engineering and the quote has engineer
					// quotes, the user is asked first. Answering No returns before anything is
					// completed or redrawn.
					bool flag2 = WorkflowHelperShared.DoesChildLinkStartEngineering(quoteTask);
					if (flag2 && SubmitEngineeringHelper.HaveEngineerQuotes(m_oQuote) && MessageBox.Show(string.Format(WorkflowProjectResource.Strings.CompletingTheCurrentStepWillStartTheCustomProcessWorkflowAndWillRequireTheQuoteToBeSaved, m_oWFHelper.AppObject.AppConfig.SystemNameRetailQuoteSingular), string.Empty, MessageBoxButtons.YesNo) == DialogResult.No)
					{
						return;
					}
					StartTaskResult startTaskResult = m_oWFHelper.CompleteTask(m_oQuoteWFInfo, quoteTask, false);
					if (startTaskResult.Success)
					{
						// A completed sub-process task is saved straight through the helper. Other
						// tasks go through the host's QuoteSave only when engineering starts, and
						// the quote is then marked dirty.
						if (quoteTask.Type == TaskTypes.SubProcess)
						{
							m_oWFHelper.SaveQuoteWFInfo(m_oQuoteWFInfo);
						}
						else
						{
							if (flag2 && QuoteSave != null)
							{
								QuoteSave(m_oQuote);
							}
							DoQuoteSetDirty(fHeavy: false, m_oQuote);
						}
					}
					else if (!string.IsNullOrWhiteSpace(startTaskResult.Message))
					{
						MessageBox.Show(startTaskResult.Message, CenterpointQuoteControlsResources.Strings.Warning);
					}
					else
					{
						MessageBox.Show(CenterpointQuoteControlsResources.Strings.FailedToCompleteTask, CenterpointQuoteControlsResources.Strings.Warning);
					}
				}
				else if (!m_oWFHelper.CheckQuoteLock(quoteTask.QuoteID, ref sWhoLocked))
				{
					QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(quoteTask.QuoteID);
					// The row's task came from the last load. Its counterpart in the freshly
					// loaded info is found by Instance, so the change is saved with that info.
					quoteTask = quoteWFInfo.Tasks.GetTaskByInstance(quoteTask.Instance);
					StartTaskResult startTaskResult2 = m_oWFHelper.CompleteTask(quoteWFInfo, quoteTask, false);
					if (startTaskResult2.Success)
					{
						m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
					}
					else if (!string.IsNullOrEmpty(startTaskResult2.Message))
					{
						ZALDETIABox.Show(startTaskResult2.Message, CenterpointQuoteControlsResources.Strings.CompleteTask);
					}
					else
					{
						ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.FailedToCompleteTask, CenterpointQuoteControlsResources.Strings.CompleteTask);
					}
					// Unlocks after both success and failure.
					m_oWFHelper.UnlockQuote(quoteTask.QuoteID);
				}
				else
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheQuoteIsCurrentlyLockedBy + sWhoLocked + ".", CenterpointQuoteControlsResources.Strings.CompleteTask);
				}
				if (flag)
				{
					RefreshQueue();
				}
			}
			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Follows the same checks and lock, reload, save and unlock pattern as completing, but
		/// sets the task to Dismissed through FinishCompletingOrDismissingTask. In queue mode the
		/// info is saved without checking a result.
		/// </summary>
		private void btnDismissTask_Click(object sender, EventArgs e)
		{
			if (iGridTasks.SelectedRows.Count <= 0 || iGridTasks.SelectedRows[0].Tag == null)
			{
				return;
			}
			QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
			string sWhoLocked = "";
			if (quoteTask.Status != QuoteTaskStatuses.Active && quoteTask.Status != QuoteTaskStatuses.Completing)
			{
				MessageBox.Show(CenterpointQuoteControlsResources.Strings.ThisTaskIsNotCurrentlyActiveOrIsAlreadyComplete, CenterpointQuoteControlsResources.Strings.Warning);
				return;
			}
			if (m_bFromQuote)
			{
				m_oWFHelper.FinishCompletingOrDismissingTask(m_oQuoteWFInfo, quoteTask, false, QuoteTaskStatuses.Dismissed);
				DoQuoteSetDirty(fHeavy: false, m_oQuote);
			}
			else if (!m_oWFHelper.CheckQuoteLock(quoteTask.QuoteID, ref sWhoLocked))
			{
				QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(quoteTask.QuoteID);
				quoteTask = quoteWFInfo.Tasks.GetTaskByInstance(quoteTask.Instance);
				m_oWFHelper.FinishCompletingOrDismissingTask(quoteWFInfo, quoteTask, false, QuoteTaskStatuses.Dismissed);
				m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
				m_oWFHelper.UnlockQuote(quoteTask.QuoteID);
			}
			else
			{
				ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheQuoteIsCurrentlyLockedBy + sWhoLocked + ".", CenterpointQuoteControlsResources.Strings.CompleteTask);
			}
			RefreshQueue();
		}

		/// <summary>
		/// Opens the task dialog. In quote mode a reported change marks the quote dirty; in queue
		/// mode a change is saved under the lock. When the quote is locked elsewhere, the dialog is
		/// read-only and nothing is saved. Any reported change redraws the queue.
		/// </summary>
		private void btnViewTaskInfo_Click(object sender, EventArgs e)
		{
			if (iGridTasks.SelectedRows.Count > 0 && iGridTasks.SelectedRows[0].Tag != null)
			{
				QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
				bool flag = false;
				string sWhoLocked = "";
				if (m_bFromQuote)
				{
					flag = m_oWFHelper.ViewTaskInfo(m_oQuoteWFInfo, quoteTask, m_bReadOnly);
					if (flag)
					{
						DoQuoteSetDirty(fHeavy: false, m_oQuote);
					}
				}
				else if (!m_oWFHelper.CheckQuoteLock(quoteTask.QuoteID, ref sWhoLocked))
				{
					QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(quoteTask.QuoteID);
					quoteTask = quoteWFInfo.Tasks.GetTaskByInstance(quoteTask.Instance);
					flag = m_oWFHelper.ViewTaskInfo(quoteWFInfo, quoteTask, m_bReadOnly);
					if (flag)
					{
						m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
					}
					m_oWFHelper.UnlockQuote(quoteTask.QuoteID);
				}
				else
				{
					ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.ThisQuoteIsLockedBy + sWhoLocked + CenterpointQuoteControlsResources.Strings.AndIsReadOnly, CenterpointQuoteControlsResources.Strings.ViewTaskInfo);
					QuoteWFInfo quoteWFInfo2 = m_oWFHelper.GetQuoteWFInfo(quoteTask.QuoteID);
					quoteTask = quoteWFInfo2.Tasks.GetTaskByInstance(quoteTask.Instance);
					flag = m_oWFHelper.ViewTaskInfo(quoteWFInfo2, quoteTask, bReadOnly: true);
				}
				if (flag)
				{
					RefreshQueue();
				}
			}
		}

		private void btnViewTaskHistory_Click(object sender, EventArgs e)
		{
		}

		private void btnClaimTask_Click(object sender, EventArgs e)
		{
			if (iGridTasks.SelectedRows.Count > 0 && iGridTasks.SelectedRows[0].Tag != null)
			{
				QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
				iGridTasks_SelectionChanged(sender, e);
			}
		}

		private void btnUnclaimTask_Click(object sender, EventArgs e)
		{
			if (iGridTasks.SelectedRows.Count > 0 && iGridTasks.SelectedRows[0].Tag != null)
			{
				QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
			}
		}

		/// <summary>
		/// Complete needs edit rights and a non-Emailer task that is Active or Completing. It also
		/// needs no group found for the task's GroupID, the group's security setting, or
		/// WorkflowAdmin. Dismiss further needs a task that is not Required and is a Normal,
		/// PurchaseOrder or DecisionFork task. View Info is enabled for any tagged row.
		/// </summary>
		private void iGridTasks_SelectionChanged(object sender, EventArgs e)
		{
			if (m_bLoading)
			{
				return;
			}
			btnCompleteTask.Enabled = false;
			btnDismissTask.Enabled = false;
			btnViewTaskInfo.Enabled = false;
			btnViewTaskHistory.Enabled = false;
			btnClaimTask.Enabled = false;
			btnUnclaimTask.Enabled = false;
			if (iGridTasks.SelectedRows.Count <= 0 || iGridTasks.SelectedRows[0].Tag == null)
			{
				return;
			}
			QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
			if (!m_bReadOnly && quoteTask.Type != TaskTypes.Emailer && (quoteTask.Status == QuoteTaskStatuses.Active || quoteTask.Status == QuoteTaskStatuses.Completing))
			{
				WorkflowGroup workflowGroup = m_alGroups[quoteTask.GroupID];
				if (workflowGroup == null || m_oWFHelper.User.ValidateSecurity(workflowGroup.SecuritySetting) || m_oWFHelper.User.ValidateSecurity("WorkflowAdmin"))
				{
					btnCompleteTask.Enabled = true;
					btnDismissTask.Enabled = (!quoteTask.Required && (quoteTask.Type == TaskTypes.Normal || quoteTask.Type == TaskTypes.PurchaseOrder || quoteTask.Type == TaskTypes.DecisionFork));
				}
			}
			btnViewTaskInfo.Enabled = true;
			btnViewTaskHistory.Enabled = true;
		}

		private void iGridTasks_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			btnViewTaskInfo_Click(sender, e);
		}

		/// <summary>
		/// Shows the task menu with the same rules as the toolbar, except that status is not
		/// checked here; btnCompleteTask_Click still rejects tasks that are not Active or
		/// Completing.
		/// </summary>
		private void iGridTasks_MouseClick(object sender, MouseEventArgs e)
		{
			if (iGridTasks.SelectedRows.Count > 0 && iGridTasks.SelectedRows[0].Tag != null && e.Button == MouseButtons.Right)
			{
				QuoteTask quoteTask = (QuoteTask)iGridTasks.SelectedRows[0].Tag;
				WorkflowGroup workflowGroup = m_alGroups[quoteTask.GroupID];
				if (!m_bReadOnly && quoteTask.Type != TaskTypes.Emailer && (workflowGroup == null || m_oWFHelper.User.ValidateSecurity(workflowGroup.SecuritySetting) || m_oWFHelper.User.ValidateSecurity("WorkflowAdmin")))
				{
					completeTaskToolStripMenuItem.Visible = true;
					dismissTaskToolStripMenuItem.Visible = (!quoteTask.Required && (quoteTask.Type == TaskTypes.Normal || quoteTask.Type == TaskTypes.PurchaseOrder || quoteTask.Type == TaskTypes.DecisionFork));
				}
				else
				{
					completeTaskToolStripMenuItem.Visible = false;
					dismissTaskToolStripMenuItem.Visible = false;
				}
				menuTasks.Show(iGridTasks, e.X, e.Y);
			}
		}

		/// <summary>
		/// Buckets the hidden Deadline and StartDay columns by days from today, read from the row's
		/// task. Finished and no-longer-valid tasks get their own groups whatever the date. For
		/// StartDay, below -7 is Past and below 0 is LastWeek; for Deadline, any negative value is
		/// Overdue. Then 0 is Today, 1 to 6 ThisWeek, 7 to 13 NextWeek and the rest Future: a
		/// deadline 10 days ahead lands in NextWeek, and a start 3 days ago in LastWeek.
		/// </summary>
		private void iGridTasks_CustomGroupValue(object sender, iGCustomGroupValueEventArgs e)
		{
			iGCell iGCell = iGridTasks.Cells[e.RowIndex, e.ColIndex];
			QuoteTask quoteTask = (QuoteTask)iGridTasks.Rows[e.RowIndex].Tag;
			int num = 0;
			if (iGCell.ColKey == "Deadline")
			{
				num = quoteTask.DeadlineDate.Subtract(DateTime.Today).Days;
			}
			else if (iGCell.ColKey == "StartDay")
			{
				num = quoteTask.StartDate.Subtract(DateTime.Today).Days;
			}
			if (iGCell.ColKey == "Deadline" || iGCell.ColKey == "StartDay")
			{
				if (quoteTask.Status == QuoteTaskStatuses.Complete || quoteTask.Status == QuoteTaskStatuses.Dismissed)
				{
					e.Value = QuoteTaskGroupNames.Finished;
				}
				else if (quoteTask.Status == QuoteTaskStatuses.NoLongerValid)
				{
					e.Value = QuoteTaskGroupNames.NoLongerValid;
				}
				else if (num < -7 && iGCell.ColKey == "StartDay")
				{
					e.Value = QuoteTaskGroupNames.Past;
				}
				else if (num < 0 && iGCell.ColKey == "StartDay")
				{
					e.Value = QuoteTaskGroupNames.LastWeek;
				}
				else if (num < 0 && iGCell.ColKey == "Deadline")
				{
					e.Value = QuoteTaskGroupNames.Overdue;
				}
				else if (num == 0)
				{
					e.Value = QuoteTaskGroupNames.Today;
				}
				else if (num < 7)
				{
					e.Value = QuoteTaskGroupNames.ThisWeek;
				}
				else if (num < 14)
				{
					e.Value = QuoteTaskGroupNames.NextWeek;
				}
				else
				{
					e.Value = QuoteTaskGroupNames.Future;
				}
			}
		}

		/// <summary>
		/// For Priority, the group row shows the task's Priority, because some cells hold only
		/// whitespace. For the date buckets, it keeps the text after the first colon and puts a
		/// space before "Week", so text ending in "NextWeek" becomes "Next Week". Text without a
		/// colon is kept whole, since IndexOf returns -1 and the substring starts at 0.
		/// </summary>
		private void iGridTasks_AfterAutoGroupRowCreated(object sender, iGAfterAutoGroupRowCreatedEventArgs e)
		{
			iGCell iGCell = iGridTasks.RowTextCol.Cells[e.AutoGroupRowIndex];
			QuoteTask quoteTask = (QuoteTask)iGridTasks.Rows[e.GroupedRowIndex].Tag;
			string key = iGridTasks.Cols[e.GroupedColIndex].Key;
			if (key == "Priority")
			{
				iGCell.Value = quoteTask.Priority;
				return;
			}
			if (key == "Deadline" || key == "StartDay")
			{
				string text = (string)iGCell.Value;
				text = text.Substring(text.IndexOf(':') + 1);
				if (text.IndexOf("Week") > 0)
				{
					text = text.Insert(text.IndexOf("Week"), " ");
				}
				iGCell.Value = text;
			}
		}

		/// <summary>
		/// Shared by the view and group combos and the finished and inactive check boxes;
		/// programmatic changes during loading are ignored.
		/// </summary>
		private void TaskFilterChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				RefreshQueue();
			}
		}

		/// <summary>
		/// Steps back one page and clamps at 0: index 30 with size 20 gives 10, and index 10 gives
		/// 0.
		/// </summary>
		private void btnPrevTasks_Click(object sender, EventArgs e)
		{
			m_iIndexTasks -= m_iPageSizeTasks;
			if (m_iIndexTasks <= 0)
			{
				m_iIndexTasks = 0;
			}
			RefreshQueue();
		}

		/// <summary>
		/// No upper bound is applied here; DisplayTaskTab disables Next once the page reaches the
		/// total.
		/// </summary>
		private void btnNextTasks_Click(object sender, EventArgs e)
		{
			m_iIndexTasks += m_iPageSizeTasks;
			RefreshQueue();
		}

		/// <summary>
		/// Rounds the entered size down to a multiple of 10 (95 becomes 90) and writes it back. The
		/// write raises ValueChanged once more, which leaves 90 unchanged. The index moves down to
		/// a page boundary: index 150 with size 100 becomes 100. The minimum of 10 keeps the
		/// division off zero. The new size applies on the next refresh.
		/// </summary>
		private void nudPageSizeTasks_ValueChanged(object sender, EventArgs e)
		{
			m_iPageSizeTasks = (int)(nudPageSizeTasks.Value / 10m) * 10;
			nudPageSizeTasks.Value = m_iPageSizeTasks;
			m_iIndexTasks = m_iIndexTasks / m_iPageSizeTasks * m_iPageSizeTasks;
		}

		/// <summary>
		/// Checking Show All also checks both filter boxes and locks them and the group combo at
		/// index 0; unchecking re-enables them. Each assignment that changes a value raises its own
		/// event, which through TaskFilterChanged refreshes before the direct DisplayTaskTab call.
		/// </summary>
		private void chbxShowAllTasks_CheckedChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				bool @checked = chbxShowAllTasks.Checked;
				chbxShowInactive.Checked = @checked;
				chbxShowFinished.Checked = @checked;
				if (@checked)
				{
					chbxShowInactive.Enabled = false;
					chbxShowFinished.Enabled = false;
					cmboGroups.SelectedIndex = 0;
					cmboGroups.Enabled = false;
				}
				else
				{
					chbxShowInactive.Enabled = true;
					chbxShowFinished.Enabled = true;
					cmboGroups.Enabled = cmboGroups.Items.Count > 1;
				}
				DisplayTaskTab();
			}
		}

		/// <summary>
		/// Works like DisplayTaskTab for quotes. The group column comes from cmboQuoteGroupBy, and
		/// the rows come from one page of the helper in queue mode or the single quote in quote
		/// mode. Display strings go in the cells and sort values in AuxValue, followed by the
		/// pager, sort and group.
		/// </summary>
		private void DisplayQuotesTab()
		{
			((Control)iGridQuotes).SuspendLayout();
			QuoteWFInfoSortOptions quoteWFInfoSortOptions = (QuoteWFInfoSortOptions)cmboQuoteGroupBy.SelectedItem;
			iGridQuotes.GroupObject.Clear();
			iGridQuotes.GroupObject.Add(quoteWFInfoSortOptions.ToString());
			QuoteWFInfoList quoteWFInfoList;
			if (m_bFromQuote)
			{
				quoteWFInfoList = new QuoteWFInfoList();
				quoteWFInfoList.Add(m_oQuoteWFInfo);
			}
			else
			{
				Cursor = Cursors.WaitCursor;
				quoteWFInfoList = m_oWFHelper.GetQuoteWFInfosForUser(m_iIndexQuotes, m_iPageSizeQuotes, quoteWFInfoSortOptions);
				Cursor = Cursors.Default;
			}
			iGridQuotes.Rows.Clear();
			foreach (QuoteWFInfo item in quoteWFInfoList)
			{
				iGRow iGRow = iGridQuotes.Rows.Add();
				iGRow.Tag = item;
				iGRow.TreeButton = iGTreeButtonState.Hidden;
				iGRow.Cells["QuoteNumber"].Value = item.ToString();
				iGRow.Cells["ClientName"].Value = item.ClientName;
				iGRow.Cells["WorkflowStep"].Value = item.CurrentStep;
				iGRow.Cells["LastUpdated"].Value = item.LastUpdated.ToShortDateString();
				// A missing start date shows a message in the cell, but its AuxValue stays
				// DateTime.MinValue, so it sorts first in ascending order.
				if (item.StartDate != DateTime.MinValue)
				{
					iGRow.Cells["StartDate"].Value = item.StartDate.ToShortDateString();
				}
				else
				{
					iGRow.Cells["StartDate"].Value = "Start Date does not exist. Please contact your system administrator.";
				}
				iGRow.Cells["EndDate"].Value = item.CompletionDate.ToShortDateString();
				if (item.NextDueDate != DateTime.MinValue)
				{
					iGRow.Cells["NextTaskDueDate"].Value = item.NextDueDate.ToShortDateString();
				}
				else
				{
					iGRow.Cells["NextTaskDueDate"].Value = "";
				}
				if (item.OverdueTaskCount > 0)
				{
					iGRow.Cells["OverdueTasks"].Value = item.OverdueTaskCount;
				}
				else
				{
					iGRow.Cells["OverdueTasks"].Value = "";
				}
				// Same dash-to-decimal sort value as in DisplayTaskTab, with 0 when parsing fails.
				if (decimal.TryParse(item.QuoteNumber.Replace('-', '.'), NumberStyles.Number, CultureInfo.InvariantCulture, out var result))
				{
					iGRow.Cells["QuoteNumber"].AuxValue = result;
				}
				else
				{
					iGRow.Cells["QuoteNumber"].AuxValue = 0;
				}
				iGRow.Cells["LastUpdated"].AuxValue = item.LastUpdated;
				iGRow.Cells["StartDate"].AuxValue = item.StartDate;
				iGRow.Cells["EndDate"].AuxValue = item.CompletionDate;
				iGRow.Cells["NextTaskDueDate"].AuxValue = item.NextDueDate;
			}
			// Pager text and button states follow the same arithmetic as the tasks pager, using
			// TotalQuoteCount.
			int num = m_iIndexQuotes + m_iPageSizeQuotes;
			if (num > quoteWFInfoList.TotalQuoteCount)
			{
				num = quoteWFInfoList.TotalQuoteCount;
			}
			lblPageQuotes.Text = "Quotes " + (m_iIndexQuotes + 1) + " - " + num + " of " + quoteWFInfoList.TotalQuoteCount;
			if (m_iIndexQuotes == 0)
			{
				btnPrevQuotes.Enabled = false;
			}
			else
			{
				btnPrevQuotes.Enabled = true;
			}
			if (m_iIndexQuotes + m_iPageSizeQuotes >= quoteWFInfoList.TotalQuoteCount)
			{
				btnNextQuotes.Enabled = false;
			}
			else
			{
				btnNextQuotes.Enabled = true;
			}
			iGridQuotes.Sort();
			iGridQuotes.Group();
			((Control)iGridQuotes).ResumeLayout();
		}

		private void btnViewQuoteHistory_Click(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// History is enabled for any selection, group rows included.
		/// </summary>
		private void iGridQuotes_SelectionChanged(object sender, EventArgs e)
		{
			if (m_bLoading)
			{
				return;
			}
			btnViewQuoteHistory.Enabled = false;
			if (iGridQuotes.SelectedRows.Count > 0)
			{
				btnViewQuoteHistory.Enabled = true;
			}
		}

		private void iGridQuotes_MouseClick(object sender, MouseEventArgs e)
		{
			if (iGridQuotes.SelectedRows.Count > 0 && e.Button == MouseButtons.Right)
			{
				menuQuotes.Show(iGridQuotes, e.X, e.Y);
			}
		}

		/// <summary>
		/// A double click opens the diagram only for users without WorkflowHideQuoteDiagram.
		/// </summary>
		private void iGridQuotes_DoubleClick(object sender, EventArgs e)
		{
			if (iGridQuotes.SelectedRows.Count > 0 && !m_oWFHelper.User.ValidateSecurity("WorkflowHideQuoteDiagram"))
			{
				btnView_Click(sender, e);
			}
		}

		/// <summary>
		/// Same rounding and index realignment as nudPageSizeTasks_ValueChanged, applied to the
		/// quotes pager.
		/// </summary>
		private void nudPageSizeQuotes_ValueChanged(object sender, EventArgs e)
		{
			m_iPageSizeQuotes = (int)(nudPageSizeQuotes.Value / 10m) * 10;
			nudPageSizeQuotes.Value = m_iPageSizeQuotes;
			m_iIndexQuotes = m_iIndexQuotes / m_iPageSizeQuotes * m_iPageSizeQuotes;
		}

		private void btnPrevQuotes_Click(object sender, EventArgs e)
		{
			m_iIndexQuotes -= m_iPageSizeQuotes;
			if (m_iIndexQuotes <= 0)
			{
				m_iIndexQuotes = 0;
			}
			RefreshQueue();
		}

		private void btnNextQuotes_Click(object sender, EventArgs e)
		{
			m_iIndexQuotes += m_iPageSizeQuotes;
			RefreshQueue();
		}

		/// <summary>
		/// For ClientName groups the row shows the quote's client name. For the four date columns,
		/// the bucket text after the colon is kept and "Week" is spaced out, as in the tasks grid.
		/// </summary>
		private void iGridQuotes_AfterAutoGroupRowCreated(object sender, iGAfterAutoGroupRowCreatedEventArgs e)
		{
			iGCell iGCell = iGridQuotes.RowTextCol.Cells[e.AutoGroupRowIndex];
			QuoteWFInfo quoteWFInfo = (QuoteWFInfo)iGridQuotes.Rows[e.GroupedRowIndex].Tag;
			string key = iGridQuotes.Cols[e.GroupedColIndex].Key;
			if (key == "ClientName")
			{
				iGCell.Value = quoteWFInfo.ClientName;
				return;
			}
			if (key == "LastUpdated" || key == "StartDate" || key == "EndDate" || key == "NextTaskDueDate")
			{
				string text = (string)iGCell.Value;
				text = text.Substring(text.IndexOf(':') + 1);
				if (text.IndexOf("Week") > 0)
				{
					text = text.Insert(text.IndexOf("Week"), " ");
				}
				iGCell.Value = text;
			}
		}

		/// <summary>
		/// Buckets the four date columns by days from today. LastUpdated is cut to its date first.
		/// Updated yesterday at 23:00 it gives -1 and LastWeek, while the raw one-hour difference
		/// to midnight would give 0 and Today.
		/// </summary>
		private void iGridQuotes_CustomGroupValue(object sender, iGCustomGroupValueEventArgs e)
		{
			iGCell iGCell = iGridQuotes.Cells[e.RowIndex, e.ColIndex];
			QuoteWFInfo quoteWFInfo = (QuoteWFInfo)iGridQuotes.Rows[e.RowIndex].Tag;
			int num = 0;
			if (iGCell.ColKey == "LastUpdated")
			{
				DateTime dateTime = quoteWFInfo.LastUpdated;
				dateTime = dateTime.Date;
				num = dateTime.Subtract(DateTime.Today).Days;
			}
			else if (iGCell.ColKey == "StartDate")
			{
				DateTime dateTime = quoteWFInfo.StartDate;
				num = dateTime.Subtract(DateTime.Today).Days;
			}
			else if (iGCell.ColKey == "EndDate")
			{
				DateTime dateTime = quoteWFInfo.CompletionDate;
				num = dateTime.Subtract(DateTime.Today).Days;
			}
			else if (iGCell.ColKey == "NextTaskDueDate")
			{
				DateTime dateTime = quoteWFInfo.NextDueDate;
				num = dateTime.Subtract(DateTime.Today.Date).Days;
			}
			if (!(iGCell.ColKey == "LastUpdated") && !(iGCell.ColKey == "StartDate") && !(iGCell.ColKey == "EndDate") && !(iGCell.ColKey == "NextTaskDueDate"))
			{
				return;
			}
			// Except for NextTaskDueDate, below -7 is Past and below 0 is LastWeek. For
			// NextTaskDueDate any negative value is Overdue, including DateTime.MinValue for a
			// quote with no due date. Then 0 is Today, below 7 ThisWeek, below 14 NextWeek, and
			// the rest Future.
			if (num < -7 && iGCell.ColKey != "NextTaskDueDate")
			{
				e.Value = QuoteTaskGroupNames.Past;
			}
			else if (num < 0 && iGCell.ColKey != "NextTaskDueDate")
			{
				e.Value = QuoteTaskGroupNames.LastWeek;
			}
			else if (num < 0 && iGCell.ColKey == "NextTaskDueDate")
			{
				e.Value = QuoteTaskGroupNames.Overdue;
			}
			else if (num == 0)
			{
				e.Value = QuoteTaskGroupNames.Today;
			}
			else if (num < 7)
			{
				e.Value = QuoteTaskGroupNames.ThisWeek;
			}
			else if (num < 14)
			{
				e.Value = QuoteTaskGroupNames.NextWeek;
			}
			else
			{
				e.Value = QuoteTaskGroupNames.Future;
			}
		}

		/// <summary>
		/// Raised by the quote group-by combo; ignored while m_bLoading is set.
		/// </summary>
		private void QuotesFilterChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				RefreshQueue();
			}
		}
	}
}
