/*
 * Connects the workflow screens to the shared workflow logic in WorkflowHelperShared for one
 * application object and, optionally, one current quote. Most members forward straight to a static
 * WorkflowHelperShared method and add this instance's application object, current quote,
 * engineering-complete flag, OrderQuote event and ViewNotifications callback. The rest show modal
 * WinForms dialogs for editing tasks, viewing or previewing notifications, and adding ad hoc tasks
 * and links, then apply the results to the in-memory QuoteWFInfo. StartWorkflow sets the current
 * quote that later task completions and cancellations use.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.User;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.HelperClasses;

namespace ZALDETIA.WorkflowProject
{
	public class WorkflowHelper
	{
		#region Properties
		ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

		ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oCurrentQuote;

		/// <summary>
		/// Passed by ref into the shared completion and cancellation methods so they can set it.
		/// CompleteCustomTask reads it after a successful completion. It is reset to false only by
		/// the constructors.
		/// </summary>
		bool m_bEngineeringComplete = false;

        /// <summary>
        /// Each forwarding call passes the event's current delegate value, which is null when
        /// nothing is subscribed.
        /// </summary>
        public event WorkflowHelperShared.OnOrderQuote OrderQuote;

        public delegate bool OpenQuoteDelegate(Guid quoteID);

		/// <summary>
		/// Only the first constructor sets this. Instances built with the second constructor leave
		/// it null, so DoOpenQuote returns false for them.
		/// </summary>
		OpenQuoteDelegate OpenQuote;

		private bool UseRDASQL
		{
			get
			{
				// Read from the application object on every access rather than cached.
				return WorkflowHelperShared.UseRDASQL(m_oAppObject);
			}
		}

        public ZALDETIA.CommonLibrary.Quotation.clsQuotation CurrentQuote
        {
            get
            {
                return m_oCurrentQuote;
            }
            set
            {
                m_oCurrentQuote = value;
            }
        }


		#endregion Properties

		#region Constructors
        /// <summary>
        /// The current quote starts as null and is filled in by StartWorkflow or by the
        /// CurrentQuote setter.
        /// </summary>
        public WorkflowHelper(OpenQuoteDelegate openQuote, ZALDETIA.ApplicationObject.clsApplicationObject appObj)
        {
            this.m_oAppObject = appObj;
            this.OpenQuote = openQuote;
            this.m_oCurrentQuote = null;
            this.m_bEngineeringComplete = false;
        }

        /// <summary>
        /// No open-quote callback is given here, so quote opening through DoOpenQuote is
        /// unavailable on instances built this way.
        /// </summary>
        public WorkflowHelper(ZALDETIA.ApplicationObject.clsApplicationObject appObj, ZALDETIA.CommonLibrary.Quotation.clsQuotation currentQuote)
        {
            this.m_oAppObject = appObj;
            this.m_oCurrentQuote = currentQuote;
            this.m_bEngineeringComplete = false;
        }

		#endregion Constructors
                		
        #region Getters

		public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
		{
			get
			{
				return this.m_oAppObject;
			}
            set
            {
                this.m_oAppObject = value;
            }
		}

		public clsUser User
		{
			get
			{
				// Unlike Icon, this does not guard against a null application object and throws in
				// that case.
				return this.m_oAppObject.User;
			}
		}
        
		public System.Drawing.Icon Icon
		{
			get
			{
				// Every dialog this class shows takes this icon, so a missing application object
				// gives forms with no icon set.
				if (this.m_oAppObject != null)
				{
					return m_oAppObject.AppConfig.ApplicationIconActual;
				}
				else
					return null;
			}
		}

		/// <summary>
		/// Paging and sort arguments are passed through unchanged. Any meaning of the start index
		/// and page length is decided by the shared method.
		/// </summary>
		public QuoteWFInfoList GetQuoteWFInfosForUser(int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption)
		{
            return WorkflowHelperShared.GetQuoteWFInfosForUser(iStartIndex, iPageLength, eOption, this.m_oAppObject);
		}

		public QuoteTaskList GetQuoteTasksForUser(int groupID, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption)
		{
            return WorkflowHelperShared.GetQuoteTasksForUser(groupID, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption, this.m_oAppObject);
		}

		public CommonLibrary.NotificationList GetNotificationsForUser()
		{
            return WorkflowHelperShared.GetNotificationsForUser(this.m_oAppObject);
		}

		public int GetNotificationCountForUser()
		{
            return WorkflowHelperShared.GetNotificationCountForUser(this.m_oAppObject);
        }

		public List<DateTime> GetUnavailableDatesForQuote(QuoteWFInfo oQuote)
		{
            return WorkflowHelperShared.GetUnavailableDatesForQuote(this.m_oAppObject, oQuote);
		}

		public QuoteWFInfo GetQuoteWFInfo(Guid quoteID)
		{
            return WorkflowHelperShared.GetQuoteWFInfo(quoteID, this.m_oAppObject);
		}

        public void SaveQuoteWFInfo(QuoteWFInfo oQuote)
        {
            WorkflowHelperShared.SaveQuoteWFInfo(oQuote, this.m_oAppObject);
        }

        public bool RemoveQuoteFromWorkflow(Guid quoteID)
        {
            return WorkflowHelperShared.RemoveQuoteFromWorkflow(quoteID, this.m_oAppObject);
        }

        public clsQuotation LoadQuote(Guid quoteId)
        {
            return WorkflowHelperShared.LoadQuote(quoteId, this.m_oAppObject);
        }

        public WorkflowTaskList GetCustomProcessTasksForUser()
		{
            return WorkflowHelperShared.GetCustomProcessTasksForUser(this.m_oAppObject);
        }

		public QuoteTaskList GetCustomProcessQuoteTasksForUser(List<int> brandIDs, List<int> salesTerritories)
		{
            return WorkflowHelperShared.GetCustomProcessQuoteTasksForUser(brandIDs, salesTerritories, this.m_oAppObject);
        }

        /// <summary>
        /// The three ref values are written by the shared method. Callers such as ViewTaskInfo
        /// initialise them first so they still hold defined values.
        /// </summary>
        public void GetLineItemInfo(ZALDETIA.CommonLibrary.QuoteTask oQuoteTask, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            WorkflowHelperShared.GetLineItemInfo(oQuoteTask, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine, this.m_oAppObject);
        }
        #endregion Getters

        #region Event handlers for Order and Cancel bind in WFManager with metaSpace.Quote
        public string StartWorkflow(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, AProgrammingPoints programmingPoint)
        {
            // Set first so that the engineering-task start and any CompleteTask call below work
            // against this quote.
            this.CurrentQuote = quote;
            QuoteWFInfo info = WorkflowHelperShared.GetOrCreateWFInfo(m_oAppObject, quote);
            // A non-empty workflowError from setup is returned to the caller before the workflow
            // is updated, saved or reported as started.
            string workflowError = WorkflowHelperShared.SetupQuoteWorkflow(info, m_oAppObject, quote, programmingPoint);
            if (!string.IsNullOrEmpty(workflowError))
                return workflowError;

            //no error, start engineering tasks on new workflow
            foreach (QuoteTask task in info.Tasks)
            {
                // Only engineering-start tasks that are still not started but active are
                // considered. If starting one returns false, the task is completed at once. If it
                // returns true with an error text, the method returns that text before the update,
                // history entry and save below run.
                if (task.Status == QuoteTaskStatuses.NotStartedActive && task.Type == TaskTypes.StartEngineering)
                {
                    if (!WorkflowHelperShared.StartEngineeringTask(info, task,out workflowError, m_oCurrentQuote, m_oAppObject))
                    {
                        CompleteTask(info, task, false);
                    }
                    else if (!string.IsNullOrEmpty(workflowError))
                        return workflowError;
                }
            }

            // The history entry is added to info before SaveQuoteWFInfo so that it is part of what
            // gets saved. The quote object is updated last, from the saved info.
            WorkflowHelperShared.UpdateQuoteWorkflow(m_oAppObject, info, true, false);
            info.HistoryEntries.Add(WorkflowHelperShared.CreateQuoteHistoryEntry(info.QuoteID, HistoryAction.Workflow, m_oAppObject.User, "Workflow started"));
            WorkflowHelperShared.SaveQuoteWFInfo(info, m_oAppObject);
            WorkflowHelperShared.UpdateQuoteObjectAfterStartWorkflow(quote, info);

            // Null means success. Any non-null return value is an error message.
            return null;
        }

        /// <summary>
        /// Returns true when the exclusive lock could not be taken, and puts the holder's name in
        /// userName. Returns false when this user now holds the lock, which UnlockQuote releases.
        /// userName is left untouched on the false path.
        /// </summary>
        public bool CheckQuoteLock(Guid quoteID, ref string userName)
        {
            // check the quote lock
            if (m_oAppObject.DataAccess.LockQuoteExclusive(quoteID, m_oAppObject.User.UserID))
            {
                return false;
            }
            else
            {
                userName = m_oAppObject.DataAccess.GetLockUserName(quoteID);
                return true;
            }
        }

        public bool UnlockQuote(Guid quoteID)
        {
            m_oAppObject.DataAccess.UnlockQuote(quoteID, m_oAppObject.User.UserID);
            // Returns true whatever the data layer did.
            return true;
        }

        /// <summary>
        /// Returns false when no open-quote callback was supplied. Otherwise it returns the
        /// callback's result.
        /// </summary>
        public bool DoOpenQuote(Guid quoteID)
        {
            bool success = false;
            if (this.OpenQuote != null)
                success = this.OpenQuote(quoteID);
            return success;
        }
        #endregion Event handlers for Order and Cancel bind in WFManager with metaSpace.Quote

        #region Functions
        public WorkflowGroupList GetAllWorkflowGroups()
        {
            return this.m_oAppObject.DataAccess.GetAllWorkflowGroups();
        }

        public StartTaskResult CompleteTask(QuoteWFInfo oQuoteWFInfo, QuoteTask oTask, bool startingWF)
        {
            // Passes the flag by ref so a completion that finishes engineering is visible to this
            // instance afterwards. ViewNotifications is handed over so triggered notifications can
            // be shown to the user.
            return WorkflowHelperShared.CompleteTask(oQuoteWFInfo, oTask, startingWF, ref this.m_bEngineeringComplete, this.m_oCurrentQuote, this.m_oAppObject, this.ViewNotifications, OrderQuote);
        }

        public StartTaskResult CompleteAllOnOrderTasks(QuoteWFInfo quoteWorkflow)
        {
            return WorkflowHelperShared.CompleteAllOnOrderTasks(quoteWorkflow, ref this.m_bEngineeringComplete, this.m_oCurrentQuote, this.m_oAppObject, this.ViewNotifications, OrderQuote);
        }

        public void FinishCompletingOrDismissingTask(QuoteWFInfo oQuote, QuoteTask oTask, bool startingWF, QuoteTaskStatuses eResult)
        {
            WorkflowHelperShared.FinishCompletingOrDismissingTask(oQuote, oTask, startingWF, eResult, ref this.m_bEngineeringComplete, this.m_oCurrentQuote, this.m_oAppObject, this.ViewNotifications, OrderQuote);
        }

        public bool ViewTaskInfo(QuoteWFInfo oQuote, QuoteTask oTask, bool bReadOnly)
        {
            bool bDone = false;

            // Make sure current user as the proper security to edit
            WorkflowGroupList alGroups = this.m_oAppObject.DataAccess.GetAllWorkflowGroups();
            // The group can be missing from the list, so the security check below runs only when
            // it is found.
            WorkflowGroup oNoteGroup = alGroups[oTask.GroupID];
            // Editing is forced read-only when the user lacks the group's security setting and is
            // not a workflow admin. A separate check below also forces read-only when the user may
            // not modify quotes.
            if (oNoteGroup != null && !this.m_oAppObject.User.ValidateSecurity(oNoteGroup.SecuritySetting) && !this.m_oAppObject.User.ValidateSecurity("WorkflowAdmin"))
            {
                bReadOnly = true;
            }

			if (!this.m_oAppObject.User.ValidateSecurity("WorkflowCanModifyQuote"))
			{
				bReadOnly = true;
			}

            string lineItemNumber = "";
            string lineItemDesc = "";
            bool bIsLineItemChildLine = false;

            this.GetLineItemInfo(oTask, ref lineItemNumber, ref lineItemDesc, ref bIsLineItemChildLine);

            FormEditWorkflowTask oForm = new FormEditWorkflowTask(oTask, oQuote, alGroups, oTask.IsAdHoc, bReadOnly, GetUnavailableDatesForQuote(oQuote), lineItemNumber, this.m_oAppObject);

            // Lets the form ask for a preview of the effects of a task change before it commits.
            // The handler is detached again after the dialog closes. Removing a new delegate with
            // the same target and method works because delegates with equal target and method
            // compare equal.
            oForm.PreviewTaskChange += new NotificationActionHandler(this.PreviewNotifications);

		    oForm.Icon = this.Icon;
            DialogResult res = oForm.ShowDialog();
            // Yes means the form produced task changes, which are applied with the task's own
            // silent setting. OK means the task was edited directly.
            if (res == DialogResult.Yes)
            {
                WorkflowHelperShared.CompleteTaskChanges(oQuote, oForm.TaskChanges, false, this.m_oAppObject, this.ViewNotifications, oTask.IsSilentProcess);
                bDone = true;
            }
            else if (res == DialogResult.OK)
            {
                bDone = true;
                if (oTask.IsAdHoc)
                {
                    // TimeSpan.Days truncates. For example, an end date two days past the
                    // completion date gives 2 and the schedule is recomputed, while an end date 20
                    // hours past gives 0 and nothing is recomputed.
                    if (oTask.EndDate.Subtract(oQuote.CompletionDate).Days > 0)
                    {
                        WorkflowHelperShared.UpdateQuoteWorkflow(oQuote, GetUnavailableDatesForQuote(oQuote));
                    }
                }
            }

            oForm.PreviewTaskChange -= new NotificationActionHandler(this.PreviewNotifications);
			return bDone;
        }

        public void DoCompleteNotification(QuoteWFInfo oQuote, Notification oNote)
        {
            WorkflowHelperShared.DoCompleteNotification(oQuote, oNote, this.m_oAppObject);
        }

        public bool ViewNotifications(QuoteWFInfo oQuote, NotificationList alNotes, bool readOnly, bool isSilent)
        {
            bool bDone = false;
            // An empty list returns false without showing anything. Silent mode lets the shared
            // method handle the list with no dialog.
            if (alNotes.Count > 0)
            {
                if (isSilent)
                    return WorkflowHelperShared.ViewNotifications(oQuote, alNotes, this.m_oAppObject);
                else
                {
                    FormViewNotifications oForm = new FormViewNotifications(oQuote, alNotes, readOnly, this.m_oAppObject);

                    oForm.Icon = this.Icon;

                    oForm.Accept += new NotificationActionHandler(WorkflowHelperShared.CompleteNotifications);
                    if (oForm.ShowDialog() == DialogResult.OK)
                    {
                        // After OK, notifications the user removed are dropped first. The quote's
                        // list is then rebuilt to keep only notifications that still have
                        // triggered entries. Reassigning the local alNotes does not change the
                        // caller's list.
                        foreach (Notification oNote in oForm.RemovedNotifications)
                        {
                            oQuote.Notifications.RemoveNotification(oNote);
                        }

                        alNotes = new NotificationList();
                        foreach (Notification oNote in oQuote.Notifications)
                        {
                            if (oNote.NotificationList.Count > 0)
                                alNotes.Add(oNote);
                        }
                        oQuote.Notifications = alNotes;
                        bDone = true;
                    }
                    oForm.Accept -= new NotificationActionHandler(WorkflowHelperShared.CompleteNotifications);
                }
            }
            return bDone;
        }

        public bool AddAdHocTask(QuoteWFInfo oQuote, DateTime suggestedDate, int suggestedRow)
        {
            bool bDone = false;
            bool bKeepOpen = false;
            // bKeepOpen is set true at the start of each pass and set false only when the edit
            // form is cancelled. So cancelling the edit goes back to task selection, cancelling
            // the selection ends the loop, and one call adds at most one task.
            do
            {
                bKeepOpen = true;
                FormSelectTask oSelect = new FormSelectTask(this.m_oAppObject, oQuote.Tasks);
                oSelect.Icon = this.Icon;
                if (oSelect.ShowDialog() == DialogResult.OK)
                {
                    Task oSelected = oSelect.SelectedTask;
                    QuoteTask oTask = new QuoteTask(oQuote.QuoteID, oQuote.QuoteNumber, new WorkflowTask(oSelected));
                    oTask.StartDate = suggestedDate;
                    // StartDay is a day offset from the quote start. For example, a suggested date
                    // five days after the start gives 5. DeadlineDay is the last day index, so
                    // TotalDays of 20 gives 19.
                    oTask.StartDay = suggestedDate.Subtract(oQuote.StartDate).Days;
                    oTask.DeadlineDay = oQuote.TotalDays - 1;
                    oTask.Length = 1;
                    oTask.Row = suggestedRow;
                    oTask.IsAdHoc = true;
                    oTask.Status = QuoteTaskStatuses.NotStartedActive;

                    WorkflowGroupList alGroups = this.m_oAppObject.DataAccess.GetAllWorkflowGroups();
                    FormEditWorkflowTask oForm = new FormEditWorkflowTask(oTask, oQuote, alGroups, true, false, GetUnavailableDatesForQuote(oQuote), this.m_oAppObject);

                    oForm.Icon = this.Icon;

                    if (oForm.ShowDialog() == DialogResult.OK)
                    {
                        // The task is added before the deadline calculation and the workflow
                        // update so that both include it. The history entry is recorded only after
                        // the update.
                        oQuote.Tasks.Add(oTask);
                        oQuote.Tasks.CalculateDeadline(oTask, oQuote.TotalDays);
                        WorkflowHelperShared.UpdateQuoteWorkflow(oQuote, GetUnavailableDatesForQuote(oQuote));
                        bDone = true;

                        oQuote.HistoryEntries.Add(WorkflowHelperShared.CreateQuoteHistoryEntry(oQuote.QuoteID, HistoryAction.CreateAdHocTask, this.User, "Ad hoc task '" + oTask.Name + "' add to workflow"));
                    }
                    else
                    {
                        bKeepOpen = false;
                    }
                }
            } while (!bKeepOpen);

            return bDone;
        }

        public bool AddAdHocLink(QuoteWFInfo oQuote, QuoteTask oParent, QuoteTask oChild)
        {
            FormEditWorkflowLink oForm = new FormEditWorkflowLink(oParent, oChild);

            oForm.Icon = this.Icon;

            // Only an accepted dialog creates the link. Cancelling leaves the quote unchanged and
            // returns false.
            if (oForm.ShowDialog() == DialogResult.OK)
            {
                QuoteWFLink oLink = new QuoteWFLink();
                oLink.ParentTask = oParent;
                oLink.ChildTask = oChild;
                oLink.Type = oForm.SelectedType;
                oLink.SameDayAllowed = oForm.SameDayAllowed;
                oLink.IsAdHoc = true;
                // The link is recorded both in the quote's link list and in each task's parent and
                // child ID lists. Both tasks' deadlines are then recalculated.
                oQuote.TaskLinks.Add(oLink);

                oParent.ChildTasks.Add(oChild.TaskID);
                oChild.ParentTasks.Add(oParent.TaskID);

                oQuote.Tasks.CalculateDeadline(oParent, oQuote.TotalDays);
                oQuote.Tasks.CalculateDeadline(oChild, oQuote.TotalDays);

                NotificationList alNotes = new NotificationList();
                // An ad hoc parent gets a notification on itself with its own start date in both
                // date slots. Otherwise the child's notification carries the parent's end date, or
                // the day after it when same-day scheduling is not allowed. For example, a parent
                // ending on day 7 gives day 7 or day 8.
                if (oParent.IsAdHoc)
                {
                    alNotes.Add(new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oParent,
                        oParent.Name, NotificationActions.None, oParent.StartDate, oParent.StartDate));
                }
                else if (oLink.SameDayAllowed)
                {
                    alNotes.Add(new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oChild,
                        oChild.Name, NotificationActions.None, oChild.StartDate, oParent.EndDate));
                }
                else
                {
                    alNotes.Add(new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oChild,
                        oChild.Name, NotificationActions.None, oChild.StartDate, oParent.EndDate.AddDays(1)));
                }

                WorkflowHelperShared.CompleteTaskChanges(oQuote, alNotes, false, this.m_oAppObject, this.ViewNotifications, false);

                // Take care of deadlines too close or overdue in case added link triggered more.
                QuoteTaskList newAndTriggeredTasks = new QuoteTaskList();

                newAndTriggeredTasks.Add(oParent);
                newAndTriggeredTasks.Add(oChild);
                // Only the parent and child are passed in here, and each is checked against its
                // deadline.
                WorkflowHelperShared.CheckTaskStatuses(oQuote, newAndTriggeredTasks);

                return true;
            }

            return false;
        }

        public void CompleteTaskChanges(QuoteWFInfo oQuote, NotificationList alNotes, bool startingWF)
        {
            WorkflowHelperShared.CompleteTaskChanges(oQuote, alNotes, startingWF, this.m_oAppObject, this.ViewNotifications, false);
        }


        public void CancelLineItemEngineering(QuoteWFInfo oQuoteInfo, QuoteTask oTask, bool fromQuote)
        {
            WorkflowHelperShared.CancelLineItemEngineering(oQuoteInfo, oTask, this.m_oCurrentQuote, this.m_oAppObject, this.ViewNotifications, OrderQuote);
            // When the request comes from the quote itself, saving is left to that caller.
            if (fromQuote == false)
                WorkflowHelperShared.SaveQuoteWFInfo(oQuoteInfo, this.m_oAppObject);
        }
        private void PreviewNotifications(QuoteWFInfo oQuote, NotificationList alNotes, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            int count = 0;
            foreach (Notification oNote in alNotes)
            {
                // Cleared first so that repeated previews of the same notifications do not pile up
                // triggered entries. The total count decides whether anything is shown.
                oNote.NotificationList.Clear();
                oNote.NotificationList.AddRange(WorkflowHelperShared.GetTriggeredNotifications(oQuote, oNote, GetUnavailableDatesForQuote(oQuote)));
                count += oNote.NotificationList.Count;
            }

            // With no triggered effects, a message box replaces the preview form.
            if (count == 0)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.NoEffectsGenerated, WorkflowProjectResource.Strings.Preview);
                return;
            }
            // Uses the appObject passed in by the form's event rather than this instance's field.
            FormViewNotifications oForm = new FormViewNotifications(oQuote, alNotes, true, appObject);
            oForm.Icon = this.Icon;
            oForm.ShowDialog();
        }

        /// <summary>
        /// Handler-shaped wrapper that takes its quote info, task and origin from the event
        /// arguments.
        /// </summary>
        public void CancelEngineering(object sender, WorkflowEventArgs args)
        {
            this.CancelLineItemEngineering(args.QuoteInfo, args.QuoteTask, args.FromQuote);
            return;
        }

        public void CompleteCustomTask(object sender, WorkflowEventArgs args)
        {
            // Reports success back through args. EngineeringCompleted reflects the flag that this
            // completion may have set. The workflow is saved here only when the request did not
            // come from the quote, and on failure a message is shown only when one was returned.
            StartTaskResult result = this.CompleteTask(args.QuoteInfo, args.QuoteTask, false);
            args.TaskCompleted = result.Success;
            if (args.TaskCompleted)
            {
                args.EngineeringCompleted = this.m_bEngineeringComplete;
                if (args.FromQuote == false)
                    WorkflowHelperShared.SaveQuoteWFInfo(args.QuoteInfo, this.m_oAppObject);

            }
            else if (!String.IsNullOrEmpty(result.Message))
            {
                ZALDETIABox.Show(result.Message, WorkflowProjectResource.Strings.Warning);
            }
        }

        #endregion Functions
    }
}
