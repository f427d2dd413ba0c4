/*
 * Static helpers that run a quote's task workflow: they schedule tasks, ripple date changes
 * through linked tasks as notifications, complete and dismiss tasks, start and cancel engineering
 * for special-order lines, and load or save workflow data. A date change on one task becomes a
 * Notification. GetTriggeredNotifications derives its follow-ups recursively from parent and child
 * links, AdjustNotification corrects them for unavailable dates, and CompleteNotification applies
 * them to the tasks. After a change, UpdateQuoteWorkflow recomputes the total length, the current
 * step and the step boundaries from the task dates. Each data-access call goes either to
 * RemoteDataAccessSQL or to RemoteDataAccess/DataAccess, as UseRDASQL decides, and UI reactions
 * and ordering reach the caller through the viewNotifications callback and the OnOrderQuote
 * delegate.
 */
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using HistoryEntry = ZALDETIA.CommonLibrary.Quotation.HistoryEntry;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using System.Linq;
using System.Collections.Generic;

namespace ZALDETIA.HelperClasses
{
    #region Workflow Shared Functions
    /// <summary>
    /// Has only static members and no fields, so all state lives in the QuoteWFInfo, task,
    /// notification and quote objects passed in; callers must hand in the same task objects that
    /// the quote's link lists point to, or changes land on copies.
    /// </summary>
    public class WorkflowHelperShared
    {
        /// <summary>
        /// Asks the caller to order the quote with the given ID and report success;
        /// CompleteOrderTask completes an Order task only on true, and DoOrderQuote treats a null
        /// delegate as failure.
        /// </summary>
        public delegate bool OnOrderQuote(Guid quoteID);

        /// <summary>
        /// Drops the child links that can no longer fire once the task reached a final status. Only
        /// Completed, Dismissed and Unreachable remove anything; any other status leaves every link
        /// in place.
        /// </summary>
        public static void RemoveUnusedLinks(QuoteWFInfo oQuote, QuoteTask oTask)
        {
            // Links are gathered first and removed afterwards, so RemoveLink is never called while
            // ChildLinks is being enumerated.
            QuoteWFLinkList alLinksToBeReleased = new QuoteWFLinkList();
            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                bool isLinkToBeReleased = false;
                switch (oTask.Status)
                {
                    // A completed task releases its OnDismissed and Always links, so only links of
                    // other types, such as OnComplete, still lead to children.
                    case QuoteTaskStatuses.Completed:
                        if (oLink.Type == WorkflowLinkTypes.OnDismissed || oLink.Type == WorkflowLinkTypes.Always)
                        {
                            isLinkToBeReleased = true;
                        }
                        break;
                    // The mirror case: a dismissed task releases its OnComplete and Always links
                    // and keeps the rest.
                    case QuoteTaskStatuses.Dismissed:
                        if (oLink.Type == WorkflowLinkTypes.OnComplete || oLink.Type == WorkflowLinkTypes.Always)
                        {
                            isLinkToBeReleased = true;
                        }
                        break;
                    // An unreachable task can lead nowhere, so every child link is released
                    // whatever its type.
                    case QuoteTaskStatuses.Unreachable:
                        isLinkToBeReleased = true;
                        break;
                }
                if (isLinkToBeReleased)
                {
                    alLinksToBeReleased.Add(oLink);
                }
            }
            foreach (QuoteWFLink oLink in alLinksToBeReleased)
            {
                oQuote.RemoveLink(oLink);
            }
        }

        /// <summary>
        /// Applies one notification together with the chain it sets off, and returns a list holding
        /// that notification when it spawned follow-ups, or an empty list otherwise. The follow-ups
        /// are computed from the task dates as they are before the change, then the change itself
        /// is applied, then child statuses are rechecked.
        /// </summary>
        public static NotificationList CompleteTaskChange(QuoteWFInfo oQuote, Notification oNote, List<DateTime> alUnavailableDates)
        {
            NotificationList alNewNotes = new NotificationList();
            // Must run before CompleteNotification: the Task* helpers compare the new target
            // against the tasks' current dates, which CompleteNotification then overwrites.
            NotificationList alTriggeredNotifications = GetTriggeredNotifications(
                oQuote, oNote, alUnavailableDates);
            // Children are captured before CompleteNotification, because a TaskBecomesUnreachable
            // note calls RemoveUnusedLinks and would otherwise hide the children whose status must
            // be rechecked.
            QuoteTaskList tasksToCheck = new QuoteTaskList();
            foreach (QuoteWFLink qwiLink in oNote.AffectedTask.ChildLinks)
            {
                tasksToCheck.Add(qwiLink.ChildTask);
            }

            QuoteTaskList completedTasks = new QuoteTaskList();
            CompleteNotification(oQuote, oNote, ref completedTasks);

            // Check for changed tasks that all parents are dismissed/completed
            CheckTaskStatuses(oQuote, tasksToCheck);

            // The note now carries its whole flattened follow-up chain; only notes that have
            // follow-ups are kept on the quote.
            oNote.NotificationList = alTriggeredNotifications;
            if (oNote.NotificationList.Count > 0)
            {
                // Older notifications for the same task are replaced by this one, so a task has at
                // most one pending chain from this path.
                oQuote.Notifications.RemoveNotificationsForTask(oNote.AffectedTask);
                oQuote.Notifications.Add(oNote);

                // Rebuilds the quote's list with only the notifications that still have
                // follow-ups; childless ones are pruned here.
                alTriggeredNotifications = new NotificationList();
                foreach (Notification oFoundNote in oQuote.Notifications)
                {
                    if (oFoundNote.NotificationList.Count > 0)
                    {
                        alTriggeredNotifications.Add(oFoundNote);
                    }
                }
                oQuote.Notifications = alTriggeredNotifications;

                // Only notes that spawned follow-ups are returned, which is what
                // CompleteTaskChanges passes on to the viewNotifications callback.
                alNewNotes.Add(oNote);
            }

            // A history entry is written for every applied note, whether or not it spawned
            // anything; no user is given, so the entry has no user name.
            oQuote.HistoryEntries.Add(
                CreateQuoteHistoryEntry(oQuote.QuoteID, HistoryAction.WorkflowUpdate, null, oNote.ToString()));
            return alNewNotes;
        }

        /// <summary>
        /// Applies a notification to its affected task and then, depth first, every notification in
        /// its NotificationList. Tasks whose schedule or reachability changed are appended to
        /// alTasks so callers can clear their stale notifications.
        /// </summary>
        public static void CompleteNotification(QuoteWFInfo oQuote, Notification oNote, ref QuoteTaskList alTasks)
        {
            QuoteTask oTask = oNote.AffectedTask;
            int iChange = 0;
            switch (oNote.Action)
            {
                // A move to a date before today is ignored entirely, including the unavailable-day
                // count, so already-past days are never rescheduled.
                case NotificationActions.ChangeDeadline:
                    // we need to check if the target date is before today, if so, we don't change the schedule
                    if (oNote.TargetDate.Subtract(DateTime.Today).Days >= 0)
                    {
                        // Worked example: a note moving a task from its old date to a date three
                        // days later gives iChange 3, so StartDay grows by 3 and StartDate becomes
                        // the target.
                        iChange = oNote.TargetDate.Subtract(oNote.OldDate).Days;
                        oTask.StartDay += iChange; // we use a change to start day rather than calculating it from startdate so that
                        // the StartDay is always in line with StartDate
                        oTask.StartDate = oNote.TargetDate;
                        // Replaces, not adds to, the task's unavailable days with the count
                        // AdjustNotification stored on the note.
                        oTask.UnavailableDays = oNote.UnavailableDays;
                        // Only ChangeDeadline and TaskBecomesUnreachable record the task; length,
                        // buffer and overdue changes leave alTasks as it is.
                        alTasks.Add(oTask);
                    }
                    break;

                // Stretches or shrinks the task by the day difference; a target two days before
                // the old end shortens Length by 2.
                case NotificationActions.MoveEnd:
                    iChange = oNote.TargetDate.Subtract(oNote.OldDate).Days;
                    oTask.Length += iChange;
                    oTask.UnavailableDays = oNote.UnavailableDays;
                    break;

                // The deadline moves by changing the slack after the task's end rather than its
                // length.
                case NotificationActions.BufferDaysChange:
                    iChange = oNote.TargetDate.Subtract(oNote.OldDate).Days;
                    oTask.BufferDays += iChange;
                    break;

                // Only the status changes; dates stay so the overdue task still shows its planned
                // end.
                case NotificationActions.TaskOverdue:
                    oTask.Status = QuoteTaskStatuses.Delayed;
                    break;

                // An unreachable task is made critical, its deadline is pinned to its end day, and
                // its now useless child links are released before the children are processed
                // below.
                case NotificationActions.TaskBecomesUnreachable:
                    oTask.Status = QuoteTaskStatuses.Unreachable;
                    oTask.Priority = QuoteTaskPriorities.Critical;
                    oTask.DeadlineDay = oTask.EndDay;
                    RemoveUnusedLinks(oQuote, oTask);
                    alTasks.Add(oTask);
                    break;
            }

            // Complete Notifications for all NotificationList
            for (int i = 0; i < oNote.NotificationList.Count; i++)
            {
                // Children are applied after their parent, so a child's change always sees the
                // parent's new dates and links.
                CompleteNotification(oQuote, oNote.NotificationList[i], ref alTasks);

            }

            // Runs after the whole subtree is applied, clearing the affected task's other
            // notifications that this move made obsolete.
            if (oNote.Action == NotificationActions.ChangeDeadline)
            {
                oQuote.Notifications.RemoveNotificationsForTask(oNote.AffectedTask, true);
            }
        }

        // This is for changes where the task's start date or length
        // are changed.  If the change goes through non-working days, then we need to adjust
        // the change
        public static void AdjustNotification(QuoteWFInfo oQuote, Notification oNote, List<DateTime> alUnavailableDates)
        {
            // The note is edited in place: its TargetDate may move forward and its UnavailableDays
            // may change; other actions are left untouched.
            QuoteTask oTask = oNote.AffectedTask;

            int iNumDays;
            bool isRightValue;
            switch (oNote.Action)
            {
                case NotificationActions.ChangeDeadline:
                    // With no unavailable dates there is nothing to skip, so the target and count
                    // stay as given.
                    if (alUnavailableDates.Count > 0)
                    {
                        int iCount = 0;
                        iNumDays = 0;
                        DateTime date = oNote.TargetDate;

                        // A target that falls on an unavailable date slides forward to the first
                        // available day.
                        while (alUnavailableDates.Contains(date))
                        {
                            date = date.AddDays(1);
                        }
                        // iCount is how far the start slid; for a target on a blocked Saturday
                        // with Sunday also blocked, the start lands on Monday and iCount is 2.
                        iCount = date.Subtract(oNote.TargetDate).Days;

                        isRightValue = false;
                        // Fixed-point search: counting blocked days inside the task can push its
                        // end onto more blocked days, so the count is repeated over the longer
                        // span until a pass finds exactly the number it started with. Example:
                        // Length 3 starting Friday with Saturday and Sunday blocked; pass one
                        // checks Sat and Sun and finds 2, pass two checks Sat through Tue and
                        // finds 2 again, so the result is 2.
                        do
                        {
                            int iAdditionalUnavailableDays = 0;
                            DateTime date2 = date;
                            // Checks the Length + iNumDays - 1 days after the start day; the start
                            // day itself was already moved off blocked dates above.
                            for (int i = oTask.Length + iNumDays; i > 1; i--)
                            {
                                date2 = date2.AddDays(1);
                                if (alUnavailableDates.Contains(date2))
                                    iAdditionalUnavailableDays++;
                            }

                            if (iAdditionalUnavailableDays == iNumDays)
                                isRightValue = true;
                            else
                            {
                                isRightValue = false;
                                iNumDays = iAdditionalUnavailableDays;
                            }
                        }
                        while (!isRightValue);

                        // A zero count leaves any earlier UnavailableDays on the note as it was.
                        if (iNumDays != 0)
                            oNote.UnavailableDays = iNumDays;
                        // Moves the target by the slide found above so the notification starts on
                        // a working day.
                        if (iCount != 0)
                            oNote.TargetDate = oNote.TargetDate.AddDays(iCount);
                    }
                    break;
                // Same fixed-point count, but measured from the task's current StartDate over its
                // new length, since moving the end never changes the start.
                case NotificationActions.MoveEnd:
                    iNumDays = 0;
                    isRightValue = false;
                    do
                    {
                        int iAdditionalUnavailableDays = 0;
                        DateTime date = oTask.StartDate;
                        // New span in days: with Length 5, an end moved 2 days later and 1 blocked
                        // day found so far, the pass checks the 7 days after the start.
                        int iTotalDays = oTask.Length + oNote.TargetDate.Subtract(oNote.OldDate).Days + iNumDays;
                        for (int i = iTotalDays; i > 1; i--)
                        {
                            date = date.AddDays(1);
                            if (alUnavailableDates.Contains(date))
                                iAdditionalUnavailableDays++;
                        }

                        if (iAdditionalUnavailableDays == iNumDays)
                            isRightValue = true;
                        else
                        {
                            isRightValue = false;
                            iNumDays = iAdditionalUnavailableDays;
                        }
                    }
                    while (!isRightValue);

                    // Whatever the note held before, it ends with the count found minus the task's
                    // existing UnavailableDays, so only the blocked days beyond those already
                    // booked are added.
                    iNumDays = iNumDays - oTask.UnavailableDays - oNote.UnavailableDays;
                    if (iNumDays != 0)
                        oNote.UnavailableDays += iNumDays;
                    break;
                default:
                    break;
            }
        }

        // Take the notification and generate all the follow-up notifications that should be set off by 
        // editing the given task
        public static NotificationList GetTriggeredNotifications(QuoteWFInfo oQuote, Notification oNote, List<DateTime> unavailableDates)
        {
            // Starts from the note's existing follow-ups, so a re-run keeps earlier results and
            // adds new ones.
            NotificationList alNewNotes = new NotificationList(oNote.NotificationID);
            alNewNotes.AddRange(oNote.NotificationList);

            QuoteTask oTask = oNote.AffectedTask;
            // Chooses the ripple direction by comparing the target with the old date: a negative
            // difference means an earlier date and pulls neighbours forward, otherwise they are
            // pushed back.
            switch (oNote.Action)
            {
                case NotificationActions.BufferDaysChange:
                case NotificationActions.TaskOverdue:
                case NotificationActions.Completed:
                    // For deadline-type changes only the children move, because the task's start
                    // is unchanged.
                    if (oNote.TargetDate.Subtract(oNote.OldDate).Days < 0)
                    {
                        //child task due
                        alNewNotes.AddRange(TaskDueEarlier(oQuote, oTask, oNote.TargetDate, unavailableDates));
                    }
                    else
                    {
                        alNewNotes.AddRange(TaskDueLater(oQuote, oTask, oNote.TargetDate, unavailableDates));
                    }
                    break;

                // The end passed on includes the blocked days AdjustNotification found, so
                // children start after the real finish.
                case NotificationActions.MoveEnd:
                    if (oNote.TargetDate.Subtract(oNote.OldDate).Days < 0)
                    {
                        alNewNotes.AddRange(TaskEndsEarlier(oQuote, oTask,
                            oNote.TargetDate.AddDays(oNote.UnavailableDays), unavailableDates));
                    }
                    else
                    {
                        alNewNotes.AddRange(TaskEndsLater(oQuote, oTask,
                            oNote.TargetDate.AddDays(oNote.UnavailableDays), unavailableDates));
                    }
                    break;
                // A moved start shifts both ends: parents may need room before the new start and
                // children after the new end, computed as target + Size - 1 + blocked days.
                // Example: Size 3, one blocked day and a target on day 10 give an end on day 13.
                case NotificationActions.ChangeDeadline:
                    if (oNote.TargetDate.Subtract(oNote.OldDate).Days < 0)
                    {
                        alNewNotes.AddRange(TaskStartsEarlier(oQuote, oTask, oNote.TargetDate, unavailableDates));
                        alNewNotes.AddRange(TaskEndsEarlier(oQuote, oTask,
                            oNote.TargetDate.AddDays(oTask.Size - 1 + oNote.UnavailableDays), unavailableDates));
                    }
                    else
                    {
                        // Pushing a start later only lets parents keep a later deadline; no dates
                        // are skipped here, so no unavailable list is passed.
                        alNewNotes.AddRange(TaskStartsLater(oQuote, oTask, oNote.TargetDate));
                        alNewNotes.AddRange(TaskEndsLater(oQuote, oTask,
                            oNote.TargetDate.AddDays(oTask.Size - 1 + oNote.UnavailableDays), unavailableDates));
                    }
                    break;
                // Unreachability propagates to children regardless of dates.
                case NotificationActions.TaskBecomesUnreachable:
                    alNewNotes.AddRange(TaskBecomesUnreachable(oQuote, oTask, unavailableDates));
                    break;
            }

            // Continue the chain for each notification
            NotificationList alAdditionalNotes = new NotificationList(oNote.NotificationID);
            // Recurses into each follow-up, skipping notes that would touch the task that started
            // this note; that keeps the chain from bouncing back and forth between a parent and a
            // child.
            foreach (Notification oSpawningNote in alNewNotes)
            {
                if (oSpawningNote.AffectedTask != oNote.TriggeringTask)
                {
                    alAdditionalNotes.Add(oSpawningNote);
                    alAdditionalNotes.AddRange(GetTriggeredNotifications(oQuote, oSpawningNote, unavailableDates));
                }
            }
            // Every level stamps all notes it returns, so after the outermost call every note in
            // the flat list carries that outermost note's ID.
            foreach (Notification oSpawningNote in alAdditionalNotes)
            {
                oSpawningNote.ParentID = oNote.NotificationID;
            }

            // The result is ordered by target date.
            alAdditionalNotes.Sort(NotificationList.CompareByNotificationsTargetDate);
            return alAdditionalNotes;
        }

        /// <summary>
        /// Loads the quote's unavailable dates first, then runs the full recalculation below.
        /// </summary>
        public static void UpdateQuoteWorkflow(ApplicationObject.clsApplicationObject appObject,
            QuoteWFInfo quoteWorkflow, bool startingWorkflow, bool startingEngineering)
        {
            List<DateTime> unavailableDates = GetUnavailableDatesForQuote(appObject, quoteWorkflow);

            UpdateQuoteWorkflow(quoteWorkflow, unavailableDates, startingWorkflow, startingEngineering);
        }

        /// <summary>
        /// Plain recalculation for an already running workflow: no start-of-workflow shifting and
        /// no engineering start.
        /// </summary>
        public static void UpdateQuoteWorkflow(QuoteWFInfo oQuote, List<DateTime> alUnavailableDates)
        {
            UpdateQuoteWorkflow(oQuote, alUnavailableDates, false, false);
        }

        // Updating an entire Quote's workflow
        public static void UpdateQuoteWorkflow(QuoteWFInfo oQuote, List<DateTime> alUnavailableDates, bool bStartingWF, bool bStartingEngineering)
        {
            // Tasks are processed in step order, so the current-step and step-stretching passes
            // below see steps from first to last.
            oQuote.Tasks.Sort(QuoteTaskSortOptions.Step);

            // First, there's an adjustment that needs to be made for the tasks underway
            // before they get recalculated
            if (alUnavailableDates.Count > 0 & bStartingWF)
            {
                // Only when the workflow is starting: every pending task is moved off unavailable
                // dates and its blocked-day count refreshed, and the move is rippled through its
                // neighbours before the step layout is computed.
                foreach (QuoteTask oTask in oQuote.Tasks)
                {
                    if (oTask.Status == QuoteTaskStatuses.Delayed || oTask.Status == QuoteTaskStatuses.NotStarted || oTask.Status == QuoteTaskStatuses.NextInLine)
                    {
                        NotificationList alNoteList = new NotificationList();
                        int iCount = 0, iNewUnavailableDays = 0;
                        DateTime date = oTask.StartDate;

                        // Same slide-and-recount as AdjustNotification's ChangeDeadline case, but
                        // measured from the task's current StartDate.
                        while (alUnavailableDates.Contains(date))
                        {
                            date = date.AddDays(1);
                        }
                        // iCount is the number of days the start must slide to reach an available
                        // day.
                        iCount = date.Subtract(oTask.StartDate).Days;

                        bool isRightValue = false;
                        // Repeats the blocked-day count over the growing span until a pass finds
                        // exactly the number it started with, the same fixed point as in
                        // AdjustNotification.
                        do
                        {
                            int iAdditionalUnavailableDays = 0;
                            DateTime date2 = date;
                            for (int i = oTask.Length + iNewUnavailableDays; i > 1; i--)
                            {
                                date2 = date2.AddDays(1);
                                if (alUnavailableDates.Contains(date2))
                                    iAdditionalUnavailableDays++;
                            }

                            if (iAdditionalUnavailableDays == iNewUnavailableDays)
                                isRightValue = true;
                            else
                            {
                                isRightValue = false;
                                iNewUnavailableDays = iAdditionalUnavailableDays;
                            }
                        }
                        while (!isRightValue);

                        // Only the difference from the days already booked on the task is carried
                        // by the note.
                        iNewUnavailableDays -= oTask.UnavailableDays;
                        // A task that needs neither a move nor a new count produces no
                        // notification at all.
                        if (iCount != 0 || iNewUnavailableDays != 0)
                        {
                            Notification oNote = new Notification(oTask.QuoteID, oTask.QuoteNumber, oTask, oTask.Name,
                                NotificationActions.ChangeDeadline, oTask.StartDate, oTask.StartDate.AddDays(iCount));
                            oNote.UnavailableDays = iNewUnavailableDays;
                            alNoteList.Add(oNote);
                        }
                        // Each note gets its follow-ups first and is then applied, so the dates
                        // used for the follow-ups are the ones before this task moves.
                        foreach (Notification oNote in alNoteList)
                        {
                            oNote.NotificationList = GetTriggeredNotifications(oQuote, oNote, alUnavailableDates);
                            QuoteTaskList alCompletedTasks = new QuoteTaskList();
                            CompleteNotification(oQuote, oNote, ref alCompletedTasks);
                        }
                    }
                }
            }

            // Starting from DateTime.MinValue ensures any real end date replaces it on the first
            // comparison.
            DateTime completionDate = DateTime.MinValue;

            // Steps.Count serves as the starting value so any active task's lower step wins.
            int iCurrentStep = oQuote.Steps.Count;
            bool hasEngineeringStarted = false;
            bool hasActiveTask = false;
            foreach (QuoteTask oTask in oQuote.Tasks)
            {
                // completionDate ends as the latest EndDate of any task, whatever its status.
                if (oTask.EndDate.Subtract(completionDate).Days > 0)
                    completionDate = oTask.EndDate;

                // Active tasks decide the current step; GenerateFinalDrawings tasks only flag that
                // engineering is under way and never lower the step.
                if (oTask.Status == QuoteTaskStatuses.NextInLine || oTask.Status == QuoteTaskStatuses.Delayed)
                {
                    hasActiveTask = true;
                    if (oTask.Type == TaskTypes.GenerateFinalDrawings)
                    {
                        hasEngineeringStarted = true;
                    }
                    else
                    {
                        if (oTask.Step < iCurrentStep)
                        {
                            iCurrentStep = oTask.Step;
                        }
                    }
                }
            }

            // Counts both ends: a workflow starting on day 1 whose last task ends on day 10 gets
            // TotalDays 10.
            oQuote.TotalDays = (completionDate.Subtract(oQuote.StartDate).Days + 1);


            // The current step is left alone while engineering is starting or a drawing task is
            // active, and when nothing is active at all.
            if (bStartingEngineering == false && hasEngineeringStarted == false && hasActiveTask)
            {
                oQuote.CurrentStepID = iCurrentStep;
            }

            bool bAllComplete = true; // if this remains true, then we don't need to alter the step sizes

            foreach (QuoteTask oTask in oQuote.Tasks)
            {
                // The Steps indexer is given task step numbers, step orders and Steps.Count below,
                // so this code relies on the orders running from 1 to Steps.Count.
                WorkflowStep oStep = oQuote.Steps[oTask.Step];
                if (oTask.StartDay < oStep.StartDay
                    && oTask.IsAdHoc == false)
                {
                    // for all tasks that start before the beginning of the step, we need to make the
                    // step big enough to include them
                    if (oStep.Order > 1)
                    {
                        // Example: step 2 starts on day 5 and a task in it starts on day 3, so
                        // step 1 loses 2 days and step 2 starts on day 3. The first step has
                        // nothing before it to shrink.
                        oQuote.Steps[oStep.Order - 1].NumDays -=
                            (oStep.StartDay - oTask.StartDay);
                    }
                    oStep.StartDay = oTask.StartDay;
                }

                // A task ending after its step's end pushes the next step's start later by the
                // overrun and widens this step by the same amount; the last step has no next step
                // to push.
                if (oTask.EndDay > oStep.EndDay)
                {
                    // for all tasks that end after the end of the step, we need to make the
                    // step big enough to include them
                    if (oStep.Order != oQuote.Steps.Count)
                    {
                        oQuote.Steps[oStep.Order + 1].StartDay +=
                            oTask.EndDay - oStep.EndDay;

                    }
                    oStep.NumDays += (oTask.EndDay - oStep.EndDay);
                }

                // Any pending or active task means the workflow is not finished.
                if (oTask.Status == QuoteTaskStatuses.NextInLine || oTask.Status == QuoteTaskStatuses.Delayed || oTask.Status == QuoteTaskStatuses.NotStarted)
                {
                    bAllComplete = false;
                }
            }

            // There is enough space for the workflow, so we will remove the extra space between tasks
            oQuote.Tasks.CalculateDeadlines(oQuote.TotalDays);


            // Last, we need to refigure the steps by adding the StartDays
            if (bAllComplete && !oQuote.WorkflowCompleted)
            {
                // The completed flag and its history entry are set only once, on the first
                // recalculation that finds every task finished.
                oQuote.WorkflowCompleted = true;
                oQuote.HistoryEntries.Add(
                    CreateQuoteHistoryEntry(oQuote.QuoteID, HistoryAction.WorkflowCompleted, null, "Workflow completed"));
            }
            int iStepDay = 0;

            // Lays the steps end to end from day 0. Example with NumDays 3, 4, 5 and TotalDays 10:
            // starts are 0, 3 and 7, the running total reaches 12, and the third step is cut to 3
            // days.
            foreach (WorkflowStep oStep in oQuote.Steps)
            {
                oStep.StartDay = iStepDay;
                // Earlier shrinking can leave a negative length; it is clamped to zero before it
                // is added.
                if (oStep.NumDays < 0) oStep.NumDays = 0;
                iStepDay += oStep.NumDays;
                if (iStepDay > oQuote.TotalDays)
                {
                    oStep.NumDays -= (iStepDay - oQuote.TotalDays);
                }
            }

            // Any days left over after the last step are added to the final step; with NumDays 3,
            // 4, 5 and TotalDays 14 the last step grows by 2.
            if (iStepDay < oQuote.TotalDays)
            {
                oQuote.Steps[oQuote.Steps.Count].NumDays += (oQuote.TotalDays - iStepDay);
            }

        }

        /// <summary>
        /// Reconciles each listed task's status with its parents' statuses and returns
        /// TaskBecomesUnreachable notifications for pending tasks that have no parents left. Status
        /// changes are applied directly, but the returned notifications are only applied when the
        /// caller processes them.
        /// </summary>
        public static NotificationList CheckTaskStatuses(QuoteWFInfo oQuote, QuoteTaskList alTasks)
        {
            NotificationList alNoteList = new NotificationList();
            foreach (QuoteTask oTask in alTasks)
            {
                // A non ad hoc task waiting with no parent links at all can never be released, so
                // a notification is queued rather than the status being changed here.
                if (oTask.ParentLinks.Count == 0
                    && !oTask.IsAdHoc && oTask.Status == QuoteTaskStatuses.NotStarted)
                {
                    Notification oNewNote = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                        oTask.Name, NotificationActions.TaskBecomesUnreachable, oTask.DeadlineDate, oQuote.StartDate);
                    alNoteList.Add(oNewNote);
                }
                else if (oTask.Status == QuoteTaskStatuses.NotStarted)
                {
                    // A waiting task becomes NextInLine once none of its parents is still
                    // NotStarted, NextInLine or Delayed.
                    bool unreachable = true;
                    foreach (QuoteWFLink oLink in oTask.ParentLinks)
                    {
                        QuoteTask oParentTask = oLink.ParentTask;
                        if (oParentTask.Status == QuoteTaskStatuses.NotStarted || oParentTask.Status == QuoteTaskStatuses.NextInLine || oParentTask.Status == QuoteTaskStatuses.Delayed)
                        {
                            unreachable = false;
                            break;
                        }
                    }
                    if (unreachable)
                    {
                        oTask.Status = QuoteTaskStatuses.NextInLine;
                    }
                }
                else if (oTask.Status == QuoteTaskStatuses.NextInLine || oTask.Status == QuoteTaskStatuses.Delayed)
                {
                    // The reverse case: an active task goes back to NotStarted when any parent is
                    // pending or active again.
                    bool active = false;
                    foreach (QuoteWFLink oLink in oTask.ParentLinks)
                    {
                        QuoteTask otherTask = oLink.ParentTask;
                        if (otherTask.Status == QuoteTaskStatuses.NotStarted || otherTask.Status == QuoteTaskStatuses.NextInLine || otherTask.Status == QuoteTaskStatuses.Delayed)
                        {
                            active = true;
                            break;
                        }
                    }
                    if (active)
                    {
                        oTask.Status = QuoteTaskStatuses.NotStarted;
                    }
                }
            }
            // Only the parentless case adds to this list; the other two cases only change
            // statuses.
            return alNoteList;
        }

        /// <summary>
        /// Returns the workflow template for the quote: from the programming point when both it and
        /// the quote are given and it succeeds, otherwise from the data source chosen by UseRDASQL.
        /// A fresh Workflow is returned when nothing is filled in.
        /// </summary>
        public static Workflow FindWorkflow(QuoteWFInfo quoteWorkflow, clsApplicationObject appObject,
            clsQuotation quote = null, AProgrammingPoints programmingPoints = null)
        {
            Workflow oWorkflow = new Workflow();

            FindWorkflowResults result = new FindWorkflowResults();
            // The programming point is consulted only with both a quote and a programming point;
            // otherwise result stays a fresh default.
            if (programmingPoints != null && quote != null)
            {
                FindWorkflowParams prms = new FindWorkflowParams(appObject, quote, quoteWorkflow);
                result = programmingPoints.FindWorkflow(prms);
            }

            // Any outcome other than success, including the unconsulted default, falls through to
            // the database lookup.
            if (result.Success)
            {
                oWorkflow = result.WorkflowTemplate;
            }
            else
            {
                // The SQL path returns the workflow, while the other path fills the local one by
                // reference.
                if (UseRDASQL(appObject))
                {
                    oWorkflow = appObject.RemoteDataAccessSQL.FindWorkflow(quoteWorkflow);
                }
                else
                {
                    appObject.RemoteDataAccess.FindWorkflow(quoteWorkflow, ref oWorkflow);
                }
            }

            return oWorkflow;
        }

        /// <summary>
        /// Copies the matching template into the quote's workflow info. Returns a message when no
        /// match is found and null on success.
        /// </summary>
        public static string SetupQuoteWorkflow(QuoteWFInfo quoteWorkflow, clsApplicationObject appObject,
            clsQuotation quote = null, AProgrammingPoints programmingPoint = null)
        {
            Workflow oWorkflow = FindWorkflow(quoteWorkflow, appObject, quote, programmingPoint);
            // A WorkflowID of 0 is how this code recognises that FindWorkflow found nothing.
            if (oWorkflow.WorkflowID == 0)
            {
                return Resources.Strings.MatchingWorkflowCouldNotBeFound;
            }

            quoteWorkflow.CopyDataFromWorkflow(oWorkflow);

            return null;
        }

        /// <summary>
        /// Loads the blocked calendar dates used for scheduling. For a client-context workflow the
        /// dates come from the client's production license, and the remote source is used when that
        /// license differs from the signed-in user's.
        /// </summary>
        public static List<DateTime> GetUnavailableDatesForQuote(ApplicationObject.clsApplicationObject appObject, QuoteWFInfo quoteWorkflow)
        {
            int licenseID = 0;
            List<DateTime> unavailableDates = new List<DateTime>();
            bool useRemote = false;
            // licenseID is looked up only for client-context workflows; in every other context it
            // stays 0 when the dates are fetched.
            if (quoteWorkflow.UserContext == UserContexts.Client)
            {
                licenseID = appObject.DataAccess.GetLicenseIDForClient(quoteWorkflow.Client, LicensedModules.Production.ToString());
                if (!appObject.User.Manufacturer)
                {
                    if (appObject.User.LicenseIDs[LicensedModules.Production.ToString()] != null)
                    {
                        // The license IDs are compared as strings; a missing production license
                        // for the user leaves useRemote false.
                        if (licenseID.ToString() != appObject.User.LicenseIDs[LicensedModules.Production.ToString()].Value)
                        {
                            useRemote = true;
                        }
                    }
                }
            }
            else if (appObject.User.Manufacturer || appObject.User.UserContext == quoteWorkflow.UserContext)
            {
                // they match, so we don't need to use the remote
            }
            else
            {
                // A non-manufacturer in a context different from the workflow's must read the
                // other context's data remotely.
                useRemote = true;
            }

            // Under RDASQL the local DataAccess call is used even when useRemote is set, so
            // RemoteDataAccess is used only outside RDASQL.
            if (useRemote && !UseRDASQL(appObject))
            {
                appObject.RemoteDataAccess.GetWorkflowUnavailableDates(licenseID, ref unavailableDates);
            }
            else
            {
                unavailableDates = appObject.DataAccess.GetWorkflowUnavailableDates(licenseID);
            }

            return unavailableDates;
        }

        /// <summary>
        /// Builds a history entry for a quote. The user name is filled only for a non-null user
        /// with a non-empty UserID, and a null UserName becomes an empty string.
        /// </summary>
        public static HistoryEntry CreateQuoteHistoryEntry(Guid quoteID, HistoryAction workflowAction, clsUser user, string note)
        {
            HistoryEntry oEntry = new HistoryEntry(quoteID);
            oEntry.HistoryAction = workflowAction;
            oEntry.Note = note;
            if (user != null)
            {
                if (user.UserID != Guid.Empty)
                {
                    oEntry.UserName = user.UserName == null ? string.Empty : user.UserName;
                }
            }

            // Every entry made here is stamped with the Engineering status, whatever the action.
            oEntry.Status = QuoteStatus.Engineering;

            return oEntry;
        }

        /// <summary>
        /// Starts a quote's workflow on the server side. Order matters: get or create the info,
        /// copy the template, recalculate as a starting workflow, log, save, and only then update
        /// the quote object. Returns the setup message on failure and null on success.
        /// </summary>
        public static string StartWorkflowFromServer(clsApplicationObject appObject,
            clsQuotation quote,
            AProgrammingPoints programmingPoints)
        {
            QuoteWFInfo oQuote = GetOrCreateWFInfo(appObject, quote);

            string message = SetupQuoteWorkflow(oQuote, appObject, quote, programmingPoints);
            if (message != null)
            {
                return message;
            }

            // startingWorkflow true moves pending tasks off unavailable dates before the layout is
            // computed.
            UpdateQuoteWorkflow(appObject, oQuote, true, false);
            oQuote.HistoryEntries.Add(CreateQuoteHistoryEntry(oQuote.QuoteID, HistoryAction.WorkflowStarted,
                appObject.User, "Workflow started"));

            // Saved before the quote object is updated, so the quote's copy points at the info
            // that was persisted.
            SaveQuoteWFInfo(oQuote, appObject);
            UpdateQuoteObjectAfterStartWorkflow(quote, oQuote);
            return null;
        }

        /// <summary>
        /// Points the quote at the workflow and resets its queue status to the workflow's current
        /// step, marking it unverified and stamping the local time.
        /// </summary>
        public static void UpdateQuoteObjectAfterStartWorkflow(clsQuotation quote, QuoteWFInfo workflow)
        {
            quote.WorkflowQueueQuoteStatus = workflow.CurrentStepID;
            quote.QuoteVerificationStatus = QuoteVerificationStatuses.Unverified;
            quote.WorkflowQueueLastChangedDate = DateTime.Now;
            quote.QuoteWFInfo = workflow;
        }

        /// <summary>
        /// Every data-access wrapper below calls this each time, so the choice follows the current
        /// user and DataAccess at the moment of the call.
        /// </summary>
        public static bool UseRDASQL(clsApplicationObject appObject)
        {
            // Due the RDA being deprecated, we are using RDASQL going forward.
            // Super Users (manufacturers) need to use RDASQL as they bypass permission checks
            // that are based on the context we are connected to and can perform 'cross context'
            // workflow edits (such as creating workflow tasks for a client who's context is production though we are in the EDIT context)
            //
            // When supporting versions of the tablet where RDASQL will not be available, we are using the standard code path.
            return appObject.User.Manufacturer ||
                   (appObject.RemoteDataAccessSQL != null && appObject.DataAccess == appObject.RemoteDataAccessSQL);
        }

        /// <summary>
        /// Persists the whole workflow info through whichever data source UseRDASQL selects.
        /// </summary>
        public static void SaveQuoteWFInfo(QuoteWFInfo oQuote, clsApplicationObject appObject)
        {
            if (UseRDASQL(appObject))
            {
                appObject.RemoteDataAccessSQL.SaveQuoteWFInfo(oQuote);
            }
            else
            {
                appObject.RemoteDataAccess.SaveQuoteWFInfo(oQuote);
            }
        }

        /// <summary>
        /// Removes workflow tasks whose line item no longer exists on the quote, together with
        /// every link touching them, and marks the workflow for saving. Does nothing when the quote
        /// or its workflow info is null.
        /// </summary>
        public static void CleanUpOrphanedTasks(clsQuotation quote, List<clsLineItem> silentlyProcessedLIs, clsLineItemMaster modifiedLim)
        {
            if (quote != null && quote.QuoteWFInfo != null)
            {
                List<QuoteTask> alOrphanedTasks = new List<QuoteTask>();
                List<WorkflowLink> alLinksToRemove = new List<WorkflowLink>();

                if (silentlyProcessedLIs == null)
                {
                    silentlyProcessedLIs = new List<clsLineItem>();
                }

                if (quote.QuoteWFInfo.Tasks != null)
                {
                    foreach (QuoteTask oNextTask in quote.QuoteWFInfo.Tasks)
                    {
                        // The flag marks tasks to keep: it turns true for an empty LineItemID, for
                        // a line that was processed silently, or for a line found in any line item
                        // master, and only tasks whose flag stays false are removed.
                        bool taskOrphaned = false;

                        // A task not tied to any line item is always kept.
                        if (oNextTask.LineItemID == Guid.Empty)
                        {
                            taskOrphaned = true;
                        }

                        // Lines in silentlyProcessedLIs count as present even when the masters no
                        // longer list them.
                        if (silentlyProcessedLIs.Find(x => x.LineItemID == oNextTask.LineItemID) != null)
                        {                            
                            taskOrphaned = true; // special order tasks are silently updated on line item master autodesigns
                        }
                        else
                        {
                            foreach (clsLineItemMaster lim in quote.LineItemMasters)
                            {
                                // if passed in modifiedLim, it overrides the modifiedLim object in cache
                                clsLineItemMaster orderingLim = lim;
                                // When a modified master is passed in, it replaces the quote's
                                // master with the same ID, so lines just added or removed there
                                // decide the outcome.
                                if (modifiedLim != null && lim.LineItemMasterID == modifiedLim.LineItemMasterID)
                                {
                                    orderingLim = modifiedLim;
                                }
                                if (orderingLim.LineItems.Cast<clsLineItem>().FirstOrDefault(x => x.LineItemID == oNextTask.LineItemID) != null)
                                {
                                    taskOrphaned = true;
                                    break;
                                }
                            }
                        }

                        if (!taskOrphaned)
                        {
                            alOrphanedTasks.Add(oNextTask); // queue up the orphaned task for removal later.  We don't want to remove tasks in a foreach loop (throws error)
                        }
                    }
                }

                // Links are matched on the task's Instance as either parent or child, so both
                // directions of every connection to a removed task are dropped.
                foreach (QuoteTask oNextTaskToRemove in alOrphanedTasks)
                {
                    quote.QuoteWFInfo.Tasks.Remove(oNextTaskToRemove);

                    // note - when a line item master is deleted via removeentirelineitemmaster
                    // we are not updating the QuoteWorkflow...this happens when HandleSpecialOrderSimilarToHouseProgram is called
                    // in AutoSaveSupport

                    // queue up any orphaned links where the PARENT task ID matches our just-orphaned task ID
                    // add these links to our list of those to remove
                    alLinksToRemove.AddRange(quote.QuoteWFInfo.TaskLinks.FindAll(x => (x.ParentID == oNextTaskToRemove.Instance) || (x.ChildID == oNextTaskToRemove.Instance)));
                }

                // add orphaned tasks to tasks to delete
                quote.QuoteWFInfo.TasksToDelete.AddRange(alOrphanedTasks);

                // The Contains check skips links already removed, since a link between two removed
                // tasks is queued twice.
                foreach (WorkflowLink linkToRemove in alLinksToRemove)
                {
                    // remove that parent task from the task links
                    if (quote.QuoteWFInfo.TaskLinks.Contains(linkToRemove))
                    {
                        quote.QuoteWFInfo.TaskLinks.Remove(linkToRemove);
                    }
                }

                // Flags the info so a later save writes the removals, including TasksToDelete.
                quote.QuoteWFInfo.SaveRequired = true;
            }
        }

        /// <summary>
        /// Given a quote object loads QuoteWfInfo if it exists
        /// otherwise returns a new instance of QuoteWFInfo
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="quote"></param>
        /// <returns></returns>
        public static QuoteWFInfo GetOrCreateWFInfo(clsApplicationObject appObject, clsQuotation quote)
        {
            QuoteWFInfo quoteWorkflow;

            // An empty QuoteID on the quote's existing info means nothing was stored yet;
            // quote.QuoteWFInfo itself must not be null for this check.
            if (quote.QuoteWFInfo.QuoteID == Guid.Empty)
            {
                // There is no entry in the database, so we need to create one
                quoteWorkflow = new QuoteWFInfo(quote, appObject.User.UserContext);
            }
            else
            {
                quoteWorkflow = quote.QuoteWFInfo;
            }

            return quoteWorkflow;
        }

        /// <summary>
        /// Reads the database server's clock so stamps do not depend on the local machine's time.
        /// </summary>
        public static DateTime GetServerTime(ApplicationObject.clsApplicationObject appObject)
        {
            // If the remote call leaves the value untouched, the default DateTime is returned.
            DateTime serverTime = new DateTime();

            if (UseRDASQL(appObject))
            {
                serverTime = appObject.RemoteDataAccessSQL.GetServerTime();
            }
            else
            {
                appObject.RemoteDataAccess.GetServerTimeStamp(ref serverTime);
            }

            return serverTime;
        }

        /// <summary>
        /// Starts engineering for the quote's special-order lines that need it, adding the
        /// custom-process tasks and recalculating. Returns false when no custom-process workflow
        /// exists or no line qualifies.
        /// </summary>
        public static bool StartEngineering(clsApplicationObject appObject,
            clsQuotation quote)
        {
            bool engineeringStarted = false;
            QuoteWFInfo quoteWorkflow = quote.QuoteWFInfo;
            Workflow customProcessWorkflow = new Workflow();
            // Runs before the workflow check and has side effects: it stamps LastEngineeringTime
            // on masters and clears email and approval fields on the lines it finds.
            List<clsLineItem> specialOrderLines = FindSpecialOrderLinesThatNeedEngineering(appObject, quote);

            customProcessWorkflow = GetCustomProcessWF(appObject);

            // Both a custom-process workflow and at least one qualifying line are needed before
            // anything changes.
            if (customProcessWorkflow.WorkflowID > 0 && specialOrderLines.Count > 0)
            {
                // A quote with no workflow yet gets a new one built from the custom-process
                // template, starting today with the template's length and cloned steps.
                if (quoteWorkflow.WorkflowID == 0)
                {
                    quoteWorkflow = new QuoteWFInfo(quote, appObject.User.UserContext);
                    quoteWorkflow.WorkflowID = customProcessWorkflow.WorkflowID;
                    quoteWorkflow.StartDate = DateTime.Today;
                    quoteWorkflow.TotalDays = customProcessWorkflow.NumberOfDays;
                    foreach (WorkflowStep oStep in customProcessWorkflow.Steps)
                    {
                        // all task over ride steps in original Custom Process WF + THESE NEVER GO AWAY
                        quoteWorkflow.Steps.Add(oStep.Clone());
                    }

                    quote.QuoteWFInfo = quoteWorkflow;
                }

                // Only lines not yet approved or completed get tasks.
                AddCustomProcessTasks(appObject, specialOrderLines, ref quoteWorkflow, customProcessWorkflow);
                // Both starting flags are true, so pending tasks are moved off unavailable dates
                // and the current step is left unchanged.
                UpdateQuoteWorkflow(appObject, quoteWorkflow, true, true);
                quoteWorkflow.OriginalUser = appObject.User.UserID;
                engineeringStarted = true;
            }
            return engineeringStarted;
        }

        /// <summary>
        /// Loads one page of workflow infos visible to the user through the selected data source.
        /// </summary>
        public static QuoteWFInfoList GetQuoteWFInfosForUser(int iStartIndex,
            int iPageLength,
            QuoteWFInfoSortOptions eOption,
            clsApplicationObject appObject)
        {
            QuoteWFInfoList alQuotes = new QuoteWFInfoList();

            if (UseRDASQL(appObject))
            {
                alQuotes = appObject.RemoteDataAccessSQL.GetQuoteWFInfosForUser(appObject.User.UserID, appObject.User.Manufacturer, iStartIndex, iPageLength, eOption);
            }
            else
            {
                appObject.RemoteDataAccess.GetQuoteWFInfosForUser(appObject.User.UserID,
                  appObject.User.Manufacturer,
                  iStartIndex,
                  iPageLength,
                  eOption,
                  ref alQuotes);
            }
            return alQuotes;
        }


        /// <summary>
        /// Loads one page of the user's quote tasks, filtered by group, inactive and finished
        /// flags.
        /// </summary>
        public static QuoteTaskList GetQuoteTasksForUser(int groupID,
            bool bShowInactive,
            bool bShowFinished,
            int iStartIndex,
            int iPageLength,
            QuoteTaskSortOptions eOption,
            clsApplicationObject appObject)
        {
            QuoteTaskList alQuotes = new QuoteTaskList();
            List<int> alGroupIDs = new List<int>();

            // A groupID of 0 means every workflow group the user may see.
            if (groupID == 0)
            {
                alGroupIDs = GetAllWorkflowGroupsIdsForUser(appObject);
            }
            else
            {
                alGroupIDs.Add(groupID);
            }

            if (UseRDASQL(appObject))
            {
                alQuotes = appObject.RemoteDataAccessSQL.GetQuoteTasksForUser(appObject.User.UserID, appObject.User.Manufacturer, alGroupIDs, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption);
            }
            else
            {
                appObject.RemoteDataAccess.GetQuoteTasksForUser(appObject.User.UserID,
                    appObject.User.Manufacturer,
                    alGroupIDs,
                    bShowInactive,
                    bShowFinished,
                    iStartIndex,
                    iPageLength,
                    eOption,
                    ref alQuotes);
            }
            return alQuotes;
        }

        /// <summary>
        /// Loads the notifications for the current user through the selected data source.
        /// </summary>
        public static NotificationList GetNotificationsForUser(clsApplicationObject appObject)
        {
            NotificationList groupNotes = new NotificationList();

            if (UseRDASQL(appObject))
            {
                groupNotes = appObject.RemoteDataAccessSQL.GetNotificationsForUser(appObject.User.UserID, appObject.User.Manufacturer);
            }
            else
            {
                appObject.RemoteDataAccess.GetNotificationsForUser(appObject.User.UserID,
                    appObject.User.Manufacturer,
                    ref groupNotes);
            }
            return groupNotes;
        }

        /// <summary>
        /// Counts the user's notifications; the RemoteDataAccess path takes no user arguments.
        /// </summary>
        public static int GetNotificationCountForUser(clsApplicationObject appObject)
        {
            if (UseRDASQL(appObject))
            {
                return appObject.RemoteDataAccessSQL.GetNotificationsCountForUser(appObject.User.UserID, appObject.User.Manufacturer);
            }
            else
            {
                int count;
                appObject.RemoteDataAccess.GetNotificationsCountForUser(out count);
                return count;
            }
        }

        /// <summary>
        /// Loads a quote's workflow info; a fresh empty instance is returned if the remote call
        /// leaves it unset.
        /// </summary>
        public static QuoteWFInfo GetQuoteWFInfo(Guid quoteID, clsApplicationObject appObject)
        {
            QuoteWFInfo res = new QuoteWFInfo();
            if (UseRDASQL(appObject))
            {
                res = appObject.RemoteDataAccessSQL.GetQuoteWFInfo(quoteID);
            }
            else
            {
                appObject.RemoteDataAccess.GetQuoteWFInfo(quoteID, ref res);
            }
            return res;
        }

        /// <summary>
        /// Deletes a quote's workflow info and returns true in every case.
        /// </summary>
        public static bool RemoveQuoteFromWorkflow(Guid quoteID, clsApplicationObject appObject)
        {
            if (UseRDASQL(appObject))
            {
                appObject.RemoteDataAccessSQL.DeleteQuoteWFInfo(quoteID);
            }
            else
            {
                appObject.RemoteDataAccess.DeleteQuoteWFInfo(quoteID);
            }
            return true;
        }

        /// <summary>
        /// Loads a quote by ID, or returns null for an empty ID.
        /// </summary>
        public static clsQuotation LoadQuote(Guid quoteId, clsApplicationObject appObject)
        {
            if(quoteId == Guid.Empty)
            {
                return null;
            }
            clsQuotation res;
            if (UseRDASQL(appObject))
            {
                res = appObject.RemoteDataAccessSQL.LoadQuote(quoteId);
            }
            else
            {
                res = appObject.DataAccess.LoadQuote(quoteId);
            }
            // On the RDASQL path the line item masters are loaded separately and attached to the
            // quote.
            if (res != null && UseRDASQL(appObject))
            {
                res.LineItemMasters = appObject.RemoteDataAccessSQL.GetAllLineItemMasters(res.QuotationID);
            }
            return res;
        }

        /// <summary>
        /// Loads the custom-process workflow tasks for all groups the user may see.
        /// </summary>
        public static WorkflowTaskList GetCustomProcessTasksForUser(clsApplicationObject appObject)
        {
            List<int> alGroupIDs = GetAllWorkflowGroupsIdsForUser(appObject);

            WorkflowTaskList alTasks = new WorkflowTaskList();

            if (UseRDASQL(appObject))
            {
                alTasks = appObject.RemoteDataAccessSQL.GetCustomProcessTasksForUser(appObject.User.UserID, appObject.User.Manufacturer, alGroupIDs);
            }
            else
            {
                appObject.RemoteDataAccess.GetCustomProcessTasksForUser(appObject.User.UserID,
                    appObject.User.Manufacturer,
                    alGroupIDs,
                    ref alTasks);
            }
            return alTasks;
        }

        /// <summary>
        /// Loads custom-process quote tasks for the user's groups, filtered by brand and sales
        /// territory lists.
        /// </summary>
        public static QuoteTaskList GetCustomProcessQuoteTasksForUser(List<int> brandIDs,
            List<int> salesTerritories,
            clsApplicationObject appObject)
        {
            QuoteTaskList alQuoteTasks = new QuoteTaskList();
            List<int> alGroupIDs = GetAllWorkflowGroupsIdsForUser(appObject);

            if (UseRDASQL(appObject))
            {
                alQuoteTasks = appObject.RemoteDataAccessSQL.GetCustomProcessQuoteTasksForUser(appObject.User.UserID, appObject.User.Manufacturer, alGroupIDs, brandIDs, salesTerritories);
            }
            else
            {
                appObject.RemoteDataAccess.GetCustomProcessQuoteTasksForUser(appObject.User.UserID,
                    appObject.User.Manufacturer,
                    alGroupIDs,
                    brandIDs,
                    salesTerritories,
                    ref alQuoteTasks);
            }
            return alQuoteTasks;
        }

        /// <summary>
        /// Fills the line number, description and child-line flag for the task's line item through
        /// the ref arguments.
        /// </summary>
        public static void GetLineItemInfo(QuoteTask oQuoteTask,
            ref string sLineItemNumber,
            ref string sLineItemDesc,
            ref bool isLineItemChildLine,
            clsApplicationObject appObject)
        {
            if (UseRDASQL(appObject))
            {
                appObject.RemoteDataAccessSQL.GetLineItemInfo(oQuoteTask.LineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);
            }
            else
            {
                appObject.RemoteDataAccess.GetLineItemInfo(oQuoteTask.LineItemID,
                    ref sLineItemNumber,
                    ref sLineItemDesc, ref isLineItemChildLine);
            }
        }



        /// <summary>
        /// Tries to finish a task according to its type and, when that yields Completed, runs the
        /// full completion path on the workflow. Returns success with any message the type handler
        /// produced.
        /// </summary>
        public static StartTaskResult CompleteTask(QuoteWFInfo oQuote, QuoteTask oTask, bool startingWF, ref bool engineeringComplete,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> viewNotifications,
                OnOrderQuote orderQuote)
        {
            QuoteTaskStatuses res;
            string message = string.Empty;

            // Custom, drawing and fabrication tasks complete at once; the other handled types
            // complete only when their precondition holds.
            switch (oTask.Type)
            {
                case TaskTypes.Custom:
                case TaskTypes.GenerateFinalDrawings:
                case TaskTypes.StartFabrication:
                    res = QuoteTaskStatuses.Completed;
                    break;

                case TaskTypes.StartEngineering:
                    res = CompleteStartEngineeringTask(oQuote, oTask, currentQuote, appObject);
                    break;

                case TaskTypes.ScheduleAppointment:
                    QuoteTaskStatusResult statusResult = CompleteScheduleAppointment(oTask, appObject);
                    res = statusResult.Status;
                    if (!string.IsNullOrEmpty(statusResult.Message))
                        message = statusResult.Message;
                    break;
                case TaskTypes.Order:
                    res = CompleteOrderTask(oTask, orderQuote);
                    break;

                // Any other task type stays active and returns an explanatory message.
                default:
                    res = QuoteTaskStatuses.NextInLine;
                    message = Resources.Strings.OnlyCustomMessageTasksAreCurrentlyEnabled;
                    break;
            }

            if (res == QuoteTaskStatuses.Completed)
            {
                // find the instance of the task in the workflow before finishing it
                foreach (QuoteTask otask in oQuote.Tasks)
                {
                    if (otask.Instance == oTask.Instance)
                    {
                        // Swaps in the workflow's own object with the same Instance, so status and
                        // date changes land on the task that the links reference; if none matches,
                        // the passed object is used.
                        oTask = otask;
                        break;
                    }
                }
                FinishCompletingOrDismissingTask(oQuote, oTask, startingWF, res,
                    ref engineeringComplete, currentQuote, appObject, viewNotifications, orderQuote);
                return new StartTaskResult(true, message);
            }
            return new StartTaskResult(false, message);
        }

        /// <summary>
        /// Completes every active StartFabrication task, lowest step first, and returns the
        /// combined success with the messages joined by new lines. An empty or null workflow gives
        /// success with no message.
        /// </summary>
        public static StartTaskResult CompleteAllOnOrderTasks(QuoteWFInfo quoteWorkflow, ref bool engineeringComplete, clsQuotation currentQuote,
            clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> viewNotifications, OnOrderQuote orderQuote)
        {
            bool success = true;
            string message = string.Empty;
            if (quoteWorkflow != null && quoteWorkflow.Tasks.Count > 0)
            {
                // get a dictionary of ints where
                // step is the key - sorted so we do the lowest steps first
                // value - so we can then loop through just the steps that are applicable (save some processor time) 
                SortedDictionary<int, List<int>> sortedSteps = new SortedDictionary<int, List<int>>();
                // Groups task instances by step; SortedDictionary keeps the step keys in ascending
                // order.
                foreach (QuoteTask oTask in quoteWorkflow.Tasks)
                {
                    if (!sortedSteps.ContainsKey(oTask.Step))
                    {
                        sortedSteps.Add(oTask.Step, new List<int> { });
                    }

                    sortedSteps[oTask.Step].Add(oTask.Instance);
                }

                // there were tasks - now lets cycle through steps and tasks
                if (sortedSteps.Count > 0)
                {
                    foreach (KeyValuePair<int, List<int>> availableStep in sortedSteps)
                    {
                        // this loops through steps - from lowest to highest - perfect!
                        foreach (int taskInstance in availableStep.Value)
                        {
                            // The task is fetched by instance on each pass, so status changes made
                            // by earlier completions are seen before the status check.
                            QuoteTask task = quoteWorkflow.Tasks.GetTaskByInstance(taskInstance);
                            if (task.Type == TaskTypes.StartFabrication)
                            {
                                if (task.Status == QuoteTaskStatuses.NextInLine || task.Status == QuoteTaskStatuses.Delayed)
                                {
                                    StartTaskResult result = CompleteTask(quoteWorkflow, task, false, ref engineeringComplete,
                                         currentQuote, appObject, viewNotifications, orderQuote);

                                    // Any single failure makes the overall result false while the
                                    // remaining tasks are still tried.
                                    success &= result.Success;
                                    if (!string.IsNullOrEmpty(result.Message))
                                    {
                                        message = message + result.Message + System.Environment.NewLine;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return new StartTaskResult(success, message);
        }

        /// <summary>
        /// Sets a task to its final status and ripples the consequences: neighbour dates, child
        /// statuses, special-order flags, engineering completion, history and a recalculation. The
        /// order matters because each step reads links and dates the earlier steps changed.
        /// </summary>
        public static void FinishCompletingOrDismissingTask(QuoteWFInfo oQuote, QuoteTask oTask, bool startingWF,
            QuoteTaskStatuses eResult, ref bool engineeringComplete,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> viewNotifications,
                OnOrderQuote orderQuote)
        {
            // Pending notifications for the task are cleared first, since they refer to a schedule
            // that no longer applies.
            oQuote.Notifications.RemoveNotificationsForTask(oTask);

            oTask.Status = eResult;

            QuoteTaskList alTasks = new QuoteTaskList();
            // Children are captured before RemoveUnusedLinks, so children whose links were
            // released still get their status rechecked.
            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                alTasks.Add(oLink.ChildTask);
            }
            RemoveUnusedLinks(oQuote, oTask);

            NotificationList alNotes = new NotificationList();
            // Create notifications for due date change
            if (oTask.EndDate.Subtract(System.DateTime.Today).Days > 0)
            {
                // Finishing before the planned end creates a Completed note from the deadline to
                // today, which lets children start earlier.
                Notification oNote = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oTask.Name,
                    NotificationActions.Completed, oTask.DeadlineDate, System.DateTime.Today);
                alNotes.Add(oNote);
            }
            else if (oTask.EndDate.Subtract(System.DateTime.Today).Days < 0)
            {
                // Finishing after the planned end creates a MoveEnd note from the old end to
                // today, which pushes children later. Finishing on the planned end creates no
                // note.
                Notification oNote = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oTask.Name,
                    NotificationActions.MoveEnd, oTask.EndDate, System.DateTime.Today);
                alNotes.Add(oNote);
            }

            if (alNotes.Count > 0)
            {
                // Silent-process tasks pass their flag to the viewNotifications callback.
                CompleteTaskChanges(oQuote, alNotes, startingWF, appObject, viewNotifications, isSilent: oTask.IsSilentProcess);
            }

            oTask.CompletedDate = System.DateTime.Today;

            // The task's length becomes the days actually spent, counting both ends, and its slack
            // and blocked days are cleared.
            oTask.Length = System.DateTime.Today.Subtract(oTask.StartDate).Days + 1;
            oTask.UnavailableDays = 0;
            oTask.Priority = QuoteTaskPriorities.Finished;
            // A task finished before its planned start gets its start moved to today. Example: a
            // start two days ahead gives Length -1, so StartDay drops by 2, StartDate becomes
            // today and Length becomes 1.
            if (oTask.Length < 1)
            {
                oTask.StartDay += System.DateTime.Today.Subtract(oTask.StartDate).Days;
                oTask.StartDate = System.DateTime.Today;
                oTask.Length = 1;
            }
            oTask.BufferDays = 0;
            // Create notifications for nextinline and reachable

            NotificationList alTaskChangeNotes = CheckTaskStatuses(oQuote, alTasks);
            // Only the notifications for parentless children are processed here; the status
            // changes themselves already happened in CheckTaskStatuses.
            if (alTaskChangeNotes.Count > 0)
            {
                CompleteTaskChanges(oQuote, alTaskChangeNotes, startingWF, appObject, viewNotifications, isSilent: oTask.IsSilentProcess);
                // parent completed task change notifications
            }

            // at this point we need to re-check if we're complete so that we can ensure 
            // that quotes get set to CAD complete when they have no parents

            if (appObject.AppConfig.EnableCustomProcessWF && oTask.Type != TaskTypes.Order)
            {
                // First, if it is ready to be finished and we completed all the tasks,
                // mark the line for order
                if (oTask.Type == TaskTypes.GenerateFinalDrawings && oTask.ChildLinks.Count == 0)
                {
                    // ChildLinks is read after RemoveUnusedLinks, so a drawing task whose
                    // remaining links were all released counts as the last one and marks its line
                    // complete.
                    SetSpecialOrderStatus(oQuote, oTask.LineItemID, true, currentQuote, appObject, false);
                }

                // Order tasks are excluded so an order never restarts or completes the engineering
                // phase.
                CheckEngineeringComplete(oQuote, oTask, ref engineeringComplete,
                    currentQuote, appObject, viewNotifications, orderQuote);
            }
            // Create a QuoteHistory event for this change
            oQuote.HistoryEntries.Add(
                CreateQuoteHistoryEntry(oQuote.QuoteID, HistoryAction.WorkflowTaskSet, appObject.User,
                "Task '" + oTask.Name + "' set to " + oTask.Status.ToString()));

            // During a workflow start the caller recalculates afterwards, so the recalculation is
            // skipped here.
            if (startingWF == false)
            {
                UpdateQuoteWorkflow(oQuote, GetUnavailableDatesForQuote(appObject, oQuote));
            }
        }

        /// <summary>
        /// Applies a notification the user accepted, clears stale notifications for the tasks it
        /// changed, prunes empty ones and recalculates. A note with an empty ParentID is a chain
        /// head, so its children are applied rather than the note itself.
        /// </summary>
        public static void DoCompleteNotification(QuoteWFInfo quote, Notification note, clsApplicationObject appObject)
        {
            QuoteTaskList alTasks = new QuoteTaskList();

            Guid oID = note.ParentID;
            if (oID.Equals(Guid.Empty))
            {
                // complete the children
                foreach (Notification oChildNote in note.NotificationList)
                {
                    CompleteNotification(quote, oChildNote, ref alTasks);
                    // Removal sits inside the loop, so it runs once per child.
                    quote.Notifications.RemoveNotification(note);
                }
            }
            else
            {
                // A follow-up note is applied directly along with its own subtree.
                CompleteNotification(quote, note, ref alTasks);
                quote.Notifications.RemoveNotification(note);
            }

            // Every task that moved or became unreachable loses its other pending notifications.
            foreach (QuoteTask oTask in alTasks)
            {
                quote.Notifications.RemoveNotificationsForTask(oTask);
            }

            // Keeps only notifications that still have follow-ups.
            NotificationList alNew = new NotificationList();
            foreach (Notification oNote in quote.Notifications)
            {
                if (oNote.NotificationList.Count > 0)
                {
                    alNew.Add(oNote);
                }
            }
            quote.Notifications = alNew;
            // Recalculates with freshly loaded unavailable dates.
            UpdateQuoteWorkflow(quote, GetUnavailableDatesForQuote(appObject, quote));
        }

        // takes an array list of notification and processes them based on whats set in application object 
        public static void CompleteTaskChanges(QuoteWFInfo oQuote, NotificationList alNotes, 
            bool startingWF, clsApplicationObject appObject, 
            Func<QuoteWFInfo, NotificationList, bool, bool, bool> viewNotifications,
            bool isSilent = false)
        {
            NotificationList addAdditionalNotes = new NotificationList();//in case a notification passed in gets completed by another triggered notification we create a
            //new list of notifications to leave the original notifications list alone

            foreach (Notification oNote in alNotes)
            {
                // Unavailable dates are reloaded for every note, so each application sees the
                // current calendar.
                addAdditionalNotes.AddRange(CompleteTaskChange(oQuote, oNote, GetUnavailableDatesForQuote(appObject, oQuote)));
            }

            // The callback is skipped while the workflow is starting, and when no note spawned
            // follow-ups; its return value is ignored.
            if (!startingWF && addAdditionalNotes.Count > 0)
            {
                if (viewNotifications != null)
                {
                    viewNotifications(oQuote, addAdditionalNotes, false, isSilent);
                }
                
            }

            // Recalculation is left to the caller while the workflow is starting.
            if (startingWF == false)
            {
                UpdateQuoteWorkflow(oQuote, GetUnavailableDatesForQuote(appObject, oQuote));
            }
        }

        /// <summary>
        /// Adds custom-process tasks for the quote's special-order lines and marks the quote as in
        /// Engineering. Returns true only when tasks were added, and false when the quote cannot be
        /// loaded, no line qualifies or no custom-process workflow exists.
        /// </summary>
        public static bool StartEngineeringTask(QuoteWFInfo quoteInfo,
           QuoteTask startEngTask,
           out string message,
           clsQuotation currentQuote, clsApplicationObject appObject)
        {
            bool success = false;
            message = string.Empty;
            WorkflowList customProcessWFs = new WorkflowList();
            clsQuotation quote;
            Workflow customProcessWorkflow = new Workflow();

            // With no in-memory quote it is loaded, and the status change below is then saved
            // through the data source.
            if (currentQuote == null)
            {
                quote = LoadQuote(quoteInfo.QuoteID, appObject);
            }
            else
            {
                quote = currentQuote;
            }

            if (quote != null)
            {
                List<clsLineItem> specialOrderLines = FindSpecialOrderLinesThatNeedEngineering(appObject, quote);

                // Nothing happens, not even the status change, when no line needs engineering.
                if (specialOrderLines.Count > 0)
                {
                    // we just rip through all the customprocess wfs and grab the last one - even if we have more than a single custom process wf available.
                    // the only way to know which customprocess wf was the last added would be to project out that info by querying the WorkflowGroups and WorkflowGroup joins with WorkflowGroupPairs.
                    customProcessWorkflow = GetCustomProcessWF(appObject);

                    // A missing template only sets the message; the quote still moves to
                    // Engineering below.
                    if (customProcessWorkflow.WorkflowID == 0)
                    {
                        message = Resources.Strings.ErrorCouldNotFindCustomProcessWorkflow;
                    }
                    else
                    {
                        AddCustomProcessTasks(appObject, specialOrderLines, ref quoteInfo, customProcessWorkflow);
                        UpdateQuoteWorkflow(appObject, quoteInfo, true, false);
                        success = true;
                    }

                    // Runs whenever lines qualify, whether or not tasks could be added.
                    SetQuoteEngineeringStatus(quote, currentQuote, appObject);
                }
            }

            return success;
        }

        /// <summary>
        /// Walks down from the task through every child link: active tasks become Dismissed and
        /// every other status becomes Unreachable. A child reached by several paths is visited once
        /// per path, and the walk relies on the links forming no cycle.
        /// </summary>
        public static void SetChildTasksToUnreachable(QuoteTask oTask)
        {
            if (oTask.Status == QuoteTaskStatuses.NextInLine || oTask.Status == QuoteTaskStatuses.Delayed)
            {
                oTask.Status = QuoteTaskStatuses.Dismissed;
            }
            else
            {
                oTask.Status = QuoteTaskStatuses.Unreachable;
            }
            // Recursion depth equals the longest chain of child links.
            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                SetChildTasksToUnreachable(oLink.ChildTask);
            }
        }

        // If the given is the StartEngineering Task, we check to see if there are any
        // tasks other than the start engineering task that are active.  If not, the quote
        // will need to have its status set to Completed.  If yes, we'll start the
        // engineering task.  if the given task is not start engineering, then we just
        // check to see if the engineering task can be completed.  If given is null,
        // we just call this from inside UpdateQuoteWorkflow
        public static StartTaskResult CheckEngineeringComplete(QuoteWFInfo quote,
             QuoteTask task,
            ref bool engineeringComplete,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> viewNotifications,
                OnOrderQuote orderQuote)
        {
            // oTask ends as the last StartEngineering task in the list, or null if there is none.
            QuoteTask oTask = null;
            string message = string.Empty;
            bool isEngineeringComplete = true;
            bool hasFinalDrawingTask = false;
            // Engineering counts as complete only when at least one drawing task exists and none
            // is NotStarted, NextInLine or Delayed.
            foreach (QuoteTask task1 in quote.Tasks)
            {
                if (task1.Type == TaskTypes.StartEngineering)
                {
                    oTask = task1;
                }
                else if (task1.Type == TaskTypes.GenerateFinalDrawings)
                {
                    hasFinalDrawingTask = true;
                    if (task1.Status == QuoteTaskStatuses.NotStarted || task1.Status == QuoteTaskStatuses.NextInLine || task1.Status == QuoteTaskStatuses.Delayed)
                    {
                        isEngineeringComplete = false;
                    }
                }
            }

            // Written back through the ref parameter for the caller; a quote without drawing tasks
            // always reports false.
            engineeringComplete = hasFinalDrawingTask & isEngineeringComplete;

            // True when a task other than the StartEngineering task was passed in.
            bool isStartingEngineering = task != null && task != oTask;
            // The StartEngineering task being active means every task before it has finished.
            bool allOtherTasksComplete = oTask != null && (oTask.Status == QuoteTaskStatuses.NextInLine || oTask.Status == QuoteTaskStatuses.Delayed);

            // Completes the StartEngineering task when it is active and either a different task
            // was passed in and engineering is done (or, for a task that is not a drawing task,
            // StartEngineeringTask finds nothing to add), or no task was passed and engineering is
            // done. StartEngineeringTask runs only when the earlier terms leave it to decide, and
            // it adds tasks and changes the quote as a side effect.
            if (allOtherTasksComplete && isStartingEngineering && (engineeringComplete || (task.Type != TaskTypes.GenerateFinalDrawings
                && !StartEngineeringTask(quote, oTask, out message, currentQuote, appObject))) || task == null && allOtherTasksComplete && engineeringComplete)
            {
                CompleteTask(quote, oTask, false, ref engineeringComplete, currentQuote, appObject, viewNotifications, orderQuote);
            }
            else if (engineeringComplete)
            {
                // Done engineering without an active StartEngineering task only moves the quote to
                // PENDING; no task changes status.
                CompleteStartEngineeringTask(quote, null, currentQuote, appObject);
            }
            return new StartTaskResult(true, message);
        }

        /// <summary>
        /// Sets the special-order flags of one line. With an in-memory quote only that object
        /// changes. Without one, and only on the RDASQL path, the line item master is loaded,
        /// changed and saved back. When the line is not found, including when neither path applies,
        /// nothing changes.
        /// </summary>
        public static void SetSpecialOrderStatus(QuoteWFInfo quoteInfo, Guid lineItemID, bool lineComplete, clsQuotation currentQuote, clsApplicationObject appObject, bool cancelEngineering)
        {

            clsLineItemMaster targetLim = null;
            clsLineItem foundLineItem = null;

            if (currentQuote != null)
            {
                foreach (clsLineItemMaster lim in currentQuote.LineItemMasters)
                {
                    foundLineItem = lim.GetLineItem(lineItemID);
                    if (foundLineItem != null)
                    {
                        targetLim = lim;
                        break;
                    }
                }
            }
            else
            {
                if (UseRDASQL(appObject))
                {
                    Guid limID = appObject.RemoteDataAccessSQL.GetLineItemMasterID(lineItemID);
                    targetLim = appObject.RemoteDataAccessSQL.LoadLineItemMaster(limID);
                    foundLineItem = targetLim.GetLineItem(lineItemID);
                }
            }

            if (foundLineItem == null)
            {
                return;
            }

            foundLineItem.SpecialOrderApproval = lineComplete;
            foundLineItem.SpecialOrderProcessComplete = lineComplete;

            // Forcing ProcessComplete keeps the cancelled line out of
            // FindSpecialOrderLinesThatNeedEngineering, which skips completed lines, unless
            // re-engineering cancelled lines is allowed.
            if (cancelEngineering && !appObject.AppConfig.AllowReEngineerCanceledLines)
            {
                foundLineItem.SpecialOrderProcessComplete = true;
            }
            // Completed lines get the server time as their approval date; reopened lines get
            // DateTime.MinValue.
            if (lineComplete)
            {
                foundLineItem.SpecialOrderApprovalDate = GetServerTime(appObject);
            }
            else
            {
                foundLineItem.SpecialOrderApprovalDate = DateTime.MinValue;
            }

            if (currentQuote == null && UseRDASQL(appObject))
            {
                appObject.RemoteDataAccessSQL.AddSmartLineItemMaster(quoteInfo.QuoteID, targetLim);
            }
        }

        /// <summary>
        /// Moves the quote into Engineering and stamps its engineering dates. It is saved only when
        /// it is not the caller's in-memory quote.
        /// </summary>
        public static void SetQuoteEngineeringStatus(clsQuotation quote, clsQuotation currentQuote, clsApplicationObject appObject)
        {
            quote.Status = QuoteStatus.Engineering;

            UpdateEngineeringDateBeforeSendingToEngineering(appObject, quote);

            // With an in-memory quote the caller owns saving, so nothing is written here.
            if (currentQuote == null)
            {
                string message = string.Empty;
                if (UseRDASQL(appObject))
                {
                    appObject.RemoteDataAccessSQL.EditQuote(quote);
                }
                else
                {
                    appObject.RemoteDataAccess.SaveQuote(quote, ref message, new LineItemMasterHashCodeList(), false);
                }
            }
        }

        /// <summary>
        /// Stamps the quote's engineering date with server time and pulls any future
        /// LastEngineeringTime on its masters back to that time.
        /// </summary>
        public static void UpdateEngineeringDateBeforeSendingToEngineering(clsApplicationObject appObject, clsQuotation quote)
        {
            DateTime currentServerTime = GetServerTime(appObject);

            quote.EngineeringDate = currentServerTime;

            // the tasks that get created depend on LineItemMaster.LastEngineeringTime, so we reset
            // any later time so that the lims are within the window that gets engineering tasks created.
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                if (lim.LastEngineeringTime > currentServerTime)
                {
                    lim.LastEngineeringTime = currentServerTime;
                }
            }

            // Equality with the minimum smalldatetime value means the first-sent date was never
            // set, so it is set only on the first send.
            if (quote.FirstSentToEngineeringDate == SQLHelper.GetMinSmallDateTime())
            {
                quote.FirstSentToEngineeringDate = currentServerTime;
            }
        }

        /// <summary>
        /// Cancels engineering for every line of the master, each through the line overload.
        /// </summary>
        public static void CancelLineItemMasterEngineering(QuoteWFInfo quoteInfo,
            clsLineItemMaster lineItemMaster,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> showNotifications = null,
                OnOrderQuote orderQuote = null)
        {
            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
            {
                CancelLineItemEngineering(quoteInfo, lineItem, currentQuote, appObject, showNotifications, orderQuote);
            }
        }

        /// <summary>
        /// Cancels engineering for the line and, when child lines get their own workflow tasks, for
        /// each child line recursively.
        /// </summary>
        public static void CancelLineItemEngineering(QuoteWFInfo quoteInfo,
            clsLineItem lineItem,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> showNotifications = null,
                OnOrderQuote orderQuote = null)
        {
            CancelLineItemEngineering(quoteInfo, lineItem.LineItemID, currentQuote, appObject, showNotifications, orderQuote);

            // This config switch matches the one that decides whether child lines got tasks in the
            // first place.
            if (appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
            {
                foreach (clsLineItem childLineItem in lineItem.LineItems)
                {
                    CancelLineItemEngineering(quoteInfo, childLineItem, currentQuote, appObject, showNotifications, orderQuote);
                }
            }
        }

        /// <summary>
        /// Cancels every active drawing task for the line item, one at a time.
        /// </summary>
        public static void CancelLineItemEngineering(QuoteWFInfo quoteInfo,
            Guid lineItemID,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> showNotifications = null,
                OnOrderQuote orderQuote = null)
        {
            Func<QuoteTask, bool> lineItemRelatedEngineeringTasks = task => task.LineItemID == lineItemID
                        && task.Type == TaskTypes.GenerateFinalDrawings
                        && (task.Status == QuoteTaskStatuses.NextInLine || task.Status == QuoteTaskStatuses.Delayed);

            // The count bounds the loop, because each cancellation changes a task's status and can
            // change which tasks still match.
            int engineeringTasks = quoteInfo.Tasks.Cast<QuoteTask>().Count(lineItemRelatedEngineeringTasks);

            // The first matching task is looked up again on every pass; the loop ends early when
            // none remains.
            for (int i = engineeringTasks; i > 0; --i)
            {
                QuoteTask currentTask = quoteInfo.Tasks.Cast<QuoteTask>().FirstOrDefault(lineItemRelatedEngineeringTasks);
                if (currentTask == null)
                {
                    break;
                }
                CancelLineItemEngineering(quoteInfo, currentTask, currentQuote, appObject, showNotifications, orderQuote);
            }
        }

        /// <summary>
        /// Cancels one drawing task: its subtree is dismissed or made unreachable, its line is
        /// reopened for engineering, and the quote's engineering state is rechecked.
        /// </summary>
        public static void CancelLineItemEngineering(QuoteWFInfo quoteInfo,
            QuoteTask currentTask,
                clsQuotation currentQuote, clsApplicationObject appObject, Func<QuoteWFInfo, NotificationList, bool, bool, bool> showNotifications = null,
                OnOrderQuote orderQuote = null)
        {
            // Get rid of all tasks under the LineItem
            if (currentTask.Status == QuoteTaskStatuses.NextInLine ||
                currentTask.Status == QuoteTaskStatuses.Delayed)
            {
                currentTask.Status = QuoteTaskStatuses.Dismissed;
            }
            else
            {
                currentTask.Status = QuoteTaskStatuses.Unreachable;
            }
            // SetChildTasksToUnreachable then walks from this task down every child link, applying
            // its own status rule.
            SetChildTasksToUnreachable(currentTask);

            // Set the Special Order Unit so it must go back to engineering
            SetSpecialOrderStatus(quoteInfo, currentTask.LineItemID, false, currentQuote, appObject, true);

            // engineeringComplete is only an output here; passing no task lets
            // CheckEngineeringComplete complete the StartEngineering task if every other task is
            // done.
            bool engineeringComplete = false;
            // Try to complete the line so that it's not stuck in "Engineering"
            CheckEngineeringComplete(quoteInfo, null, ref engineeringComplete, currentQuote, appObject, showNotifications, orderQuote);
        }

        /// <summary>
        /// Removes custom-process tasks for every line of the master; a null master or workflow
        /// does nothing.
        /// </summary>
        public static void RemoveAllCustomProcessTasksForLIM(QuoteWFInfo QuoteWFInfo, clsLineItemMaster lim, clsApplicationObject appObject)
        {
            if (lim != null && QuoteWFInfo != null)
            {
                foreach (clsLineItem line in lim.LineItems)
                {
                    RemoveAllCustomProcessTasksForLine(QuoteWFInfo, line, appObject);
                }
            }
        }

        /// <summary>
        /// Removes the line's custom-process tasks and, under the child-line config switch, those
        /// of its child lines recursively.
        /// </summary>
        public static void RemoveAllCustomProcessTasksForLine(QuoteWFInfo QuoteWFInfo, clsLineItem line, clsApplicationObject appObject)
        {
            if (line != null && QuoteWFInfo != null)
            {
                QuoteWFInfo.RemoveAllCustomProcessTasksForLine(QuoteWFInfo, line.LineItemID);
                if (appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
                {
                    foreach (clsLineItem childLine in line.LineItems)
                    {
                        RemoveAllCustomProcessTasksForLine(QuoteWFInfo, childLine, appObject);
                    }
                }
            }
        }

        /// <summary>
        /// Loads all workflow groups, or an empty list on null. Users with WorkflowAdmin see all
        /// groups, others only groups whose security setting they pass.
        /// </summary>
        public static WorkflowGroupList GetAllWorkflowGroupsForUser(clsApplicationObject appObject)
        {
            WorkflowGroupList alGroups = appObject.DataAccess.GetAllWorkflowGroups() ?? new WorkflowGroupList();

            if (!appObject.User.ValidateSecurity("WorkflowAdmin"))
            {
                alGroups.RemoveAll(g => !appObject.User.ValidateSecurity(g.SecuritySetting));
            }

            return alGroups;
        }

        /// <summary>
        /// The same visible groups, reduced to their IDs.
        /// </summary>
        public static List<int> GetAllWorkflowGroupsIdsForUser(clsApplicationObject appObject)
        {
            var alGroups = GetAllWorkflowGroupsForUser(appObject);

            List<int> alGroupIDs = new List<int>();
            alGroupIDs.AddRange(alGroups.Select(g => (g.GroupID)));
            return alGroupIDs;
        }

        /// <summary>
        /// True when any direct child of the task is a StartEngineering task; a null task or
        /// missing links give false.
        /// </summary>
        public static bool DoesChildLinkStartEngineering(QuoteTask currentTask)
        {
            bool startingEngineering = false;
            if (currentTask != null && currentTask.ChildLinks != null && currentTask.ChildLinks.Count > 0)
            {
                foreach (QuoteWFLink link in currentTask.ChildLinks)
                {
                    if (link.ChildTask.Type == TaskTypes.StartEngineering)
                    {
                        startingEngineering = true;
                        break;
                    }
                }
            }
            return startingEngineering;
        }

        /// <summary>
        /// Completing StartEngineering moves the quote to PENDING and always reports Completed.
        /// With an in-memory quote only that object changes.
        /// </summary>
        private static QuoteTaskStatuses CompleteStartEngineeringTask(QuoteWFInfo oQuoteInfo, QuoteTask oTask, clsQuotation currentQuote, clsApplicationObject appObject)
        {
            // Without an in-memory quote the SQL path updates the status, the last update time and
            // posts a download message; outside RDASQL nothing is written.
            if (currentQuote != null)
            {
                currentQuote.Status = QuoteStatus.PENDING;
            }
            else if (UseRDASQL(appObject))
            {
                appObject.RemoteDataAccessSQL.UpdateQuoteStatus(oQuoteInfo.QuoteID, QuoteStatus.PENDING);
                appObject.RemoteDataAccessSQL.SetLastUpdateTime(oQuoteInfo.QuoteID, appObject.RemoteDataAccessSQL.GetServerTime(), "CompleteStartEngineeringTask");
                appObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(oQuoteInfo.QuoteID);
            }

            return QuoteTaskStatuses.Completed;
        }

        /// <summary>
        /// A ScheduleAppointment task completes only when an appointment exists for its Instance;
        /// otherwise it stays NextInLine with an explanatory message.
        /// </summary>
        private static QuoteTaskStatusResult CompleteScheduleAppointment(QuoteTask oTask, clsApplicationObject appObject)
        {
            bool appointmentExists = false;
            string message = string.Empty;
            QuoteTaskStatuses retVal = QuoteTaskStatuses.NextInLine;

            if (UseRDASQL(appObject))
            {
                appointmentExists = appObject.RemoteDataAccessSQL.QuoteTaskHasAppointments(oTask.Instance);
            }
            else
            {
                appointmentExists = appObject.RemoteDataAccess.QuoteTaskHasAppointments(oTask.Instance);
            }

            if (appointmentExists)
            {
                retVal = QuoteTaskStatuses.Completed;
            }
            else
            {
                message = Resources.Strings.AnAppointmentMustBeCreatedBeforeThisTaskCanBeCompleted;
            }

            return new QuoteTaskStatusResult(retVal, message);
        }

        /// <summary>
        /// An Order task completes only when the ordering callback reports success; otherwise it
        /// stays NextInLine.
        /// </summary>
        private static QuoteTaskStatuses CompleteOrderTask(QuoteTask oTask, OnOrderQuote orderQuote)
        {
            QuoteTaskStatuses retVal = QuoteTaskStatuses.NextInLine;

            bool orderSucceeded = DoOrderQuote(oTask.QuoteID, orderQuote);

            if (orderSucceeded)
            {
                retVal = QuoteTaskStatuses.Completed;
            }

            return retVal;
        }

        /// <summary>
        /// A missing callback counts as a failed order.
        /// </summary>
        private static bool DoOrderQuote(Guid quoteID, OnOrderQuote orderQuote)
        {
            bool retVal = false;
            if (orderQuote != null)
            {
                retVal = orderQuote(quoteID);
            }
            return retVal;
        }

        // These following seven functions are functions that will take the given task
        // and create the notifications that would need to be made on it
        private static NotificationList TaskEndsEarlier(QuoteWFInfo oQuote, QuoteTask oTask, DateTime newEndDate, List<DateTime> alUnavailableDates)
        {
            // For each child, computes the earliest start the moved end allows, keeps any later
            // minimum set by the child's other parents, and proposes a move when that date differs
            // from the child's start.
            NotificationList alNotifications = new NotificationList();

            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                QuoteTask oChildTask = oLink.ChildTask;
                bool bChange = true;
                // Without a same-day link a child starts after the end plus buffer days; with end
                // on day 10 and 2 buffer days the candidate is day 13.
                DateTime newStartDate = newEndDate.AddDays(oTask.BufferDays + 1); // figure date by dates
                // A same-day link with no buffer lets the child start on the parent's new end day.
                if (oTask.BufferDays == 0 && oLink.SameDayAllowed)
                {
                    newStartDate = newEndDate;  // figure date by FS minimums
                }

                // This is where we need to check to see if there are other
                // parent tasks to figure in minimums
                foreach (QuoteWFLink oParentLink in oChildTask.ParentLinks)
                {
                    QuoteTask oParent = oParentLink.ParentTask;
                    if (oParent != oTask)
                    {
                        if (oParentLink.SameDayAllowed) // SS (Same day start allowed), we check if both parent and child have same dates
                        {
                            // The child already starts on the day this other parent ends, so it is
                            // held in place and gets no notification.
                            if (oParent.EndDate.Subtract(oChildTask.StartDate).Days == 0)
                            {
                                bChange = false;
                                break;
                            }
                            // A same-day parent ending after the candidate raises the candidate to
                            // that parent's end day.
                            int iDays = oParent.EndDate.Subtract(newStartDate).Days;

                            if (iDays > 0)
                            {
                                newStartDate = oParent.EndDate;
                            } // end if
                        } // end if
                        else
                        {
                            // A difference of -1, plus 1 giving 0, means this other parent ends
                            // the day before the child starts, so the child is held.
                            int iDays = oParent.EndDate.Subtract(oChildTask.StartDate).Days + 1;
                            if (iDays == 0)
                            {
                                // task needs to start on same day as oTask ends according to old start/end date.
                                bChange = false;
                                break;
                            }
                            // Example: candidate day 11 while another parent ends on day 12, so
                            // the candidate becomes day 13.
                            iDays = oParent.EndDate.Subtract(newStartDate).Days + 1;
                            if (iDays > 0)
                            {
                                newStartDate = oParent.EndDate.AddDays(1);
                            }
                        }
                    }
                }
                if (bChange)
                {
                    // No note is made when the computed start equals the child's current start.
                    if (newStartDate.Subtract(oChildTask.StartDate).Days != 0)
                    {
                        //create a notification for this task.  The new start date would be FS old
                        // end date plus (or like) any buffer days the task has.
                        Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                            oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate,
                            newStartDate);
                        // The proposal is corrected for unavailable days and dropped if the
                        // correction cancels the move.
                        AdjustNotification(oQuote, oNew, alUnavailableDates);
                        if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                        {
                            alNotifications.Add(oNew);
                        }
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// For each child whose start now overlaps the parent's new end, proposes starting it right
        /// after that end, or on it for same-day links. Children already clear of the new end get
        /// nothing.
        /// </summary>
        private static NotificationList TaskEndsLater(QuoteWFInfo oQuote, QuoteTask oTask, DateTime newEndDate, List<DateTime> alUnavailableDates)
        {
            NotificationList alNotifications = new NotificationList();
            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                QuoteTask oChildTask = oLink.ChildTask;
                Notification oNew = null;
                // With a same-day link the child moves only if the new end falls after its start.
                if (oLink.SameDayAllowed)
                {
                    if (newEndDate.Subtract(oChildTask.StartDate).Days > 0)
                    {
                        oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate, newEndDate);
                    }
                }
                else
                {
                    // Without one an end on the child's start day already clashes. Example: child
                    // starts on day 8, new end day 9, so the child moves to day 10.
                    if (newEndDate.Subtract(oChildTask.StartDate).Days >= 0)
                    {
                        oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate, newEndDate.AddDays(1));
                    }
                }
                if (oNew != null)
                {
                    AdjustNotification(oQuote, oNew, alUnavailableDates);
                    if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                    {
                        alNotifications.Add(oNew);
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// When a task starts earlier, each parent must end in time. A pending parent that overlaps
        /// the new start is moved earlier; otherwise a pending parent whose deadline lies past the
        /// new start gets its buffer cut back.
        /// </summary>
        private static NotificationList TaskStartsEarlier(QuoteWFInfo oQuote, QuoteTask oTask, DateTime newStartDate, List<DateTime> alUnavailableDates)
        {
            NotificationList alNotifications = new NotificationList();

            foreach (QuoteWFLink oLink in oTask.ParentLinks)
            {
                QuoteTask oParentTask = oLink.ParentTask;

                // Same-day links let the parent end on the task's new start day; others need it to
                // end the day before.
                if (oLink.SameDayAllowed)
                {
                    if (oParentTask.EndDate.Subtract(newStartDate).Days > 0)
                    {
                        if (oParentTask.Status == QuoteTaskStatuses.NextInLine
                            || oParentTask.Status == QuoteTaskStatuses.NotStarted)
                        {
                            // Negative shift for the parent's start. Example: parent ends on day
                            // 10, new start day 8, so the shift is -2 and the parent ends on day
                            // 8.
                            int iNewDays = newStartDate.Subtract(oParentTask.EndDate).Days;
                            Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                                oParentTask, oParentTask.Name, NotificationActions.ChangeDeadline, oParentTask.StartDate,
                                oParentTask.StartDate.AddDays(iNewDays));
                            AdjustNotification(oQuote, oNew, alUnavailableDates);
                            if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                            {
                                alNotifications.Add(oNew);
                            }
                            // Once a move is proposed the buffer check below is skipped, even if
                            // AdjustNotification cancelled the move.
                            continue;
                        }
                    }

                    // Only the slack after the parent's end is shortened, to the new start day
                    // itself.
                    if (oParentTask.DeadlineDate.Subtract(newStartDate).Days > 0
                        && (oParentTask.Status == QuoteTaskStatuses.NextInLine
                        || oParentTask.Status == QuoteTaskStatuses.NotStarted))
                    {
                        Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                            oParentTask, oParentTask.Name, NotificationActions.BufferDaysChange,
                            oParentTask.DeadlineDate, newStartDate);

                        alNotifications.Add(oNew);
                    }
                }
                else
                {
                    // Change start day makes sure dismissed tasks that end same day we're moving do not change
                    if (oParentTask.EndDate.Subtract(newStartDate).Days + 1 > 0)
                    {
                        if (oParentTask.Status == QuoteTaskStatuses.NextInLine
                            || oParentTask.Status == QuoteTaskStatuses.NotStarted)
                        {
                            // One day further back than the same-day case. Example: parent ends on
                            // day 10, new start day 8, so the shift is -3 and the parent ends on
                            // day 7.
                            int iNewDays = newStartDate.Subtract(oParentTask.EndDate).Days - 1;

                            Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oParentTask, oParentTask.Name, NotificationActions.ChangeDeadline, oParentTask.StartDate, oParentTask.StartDate.AddDays(iNewDays));
                            AdjustNotification(oQuote, oNew, alUnavailableDates);
                            if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                            {
                                alNotifications.Add(oNew);
                            }
                            continue;
                        }
                    }

                    // The buffer is cut so the deadline falls the day before the new start.
                    if (oParentTask.DeadlineDate.Subtract(newStartDate).Days + 1 > 0)
                    {
                        if (oParentTask.Status == QuoteTaskStatuses.NextInLine
                            || oParentTask.Status == QuoteTaskStatuses.NotStarted)
                        {
                            Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oParentTask, oParentTask.Name, NotificationActions.BufferDaysChange, oParentTask.DeadlineDate, newStartDate.AddDays(-1));
                            alNotifications.Add(oNew);
                        }
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// When a task starts later, its pending parents may keep a later deadline, capped by the
        /// earliest start of their other children.
        /// </summary>
        private static NotificationList TaskStartsLater(QuoteWFInfo oQuote, QuoteTask oTask, DateTime newStartDate)
        {
            NotificationList alNotifications = new NotificationList();

            foreach (QuoteWFLink oLink in oTask.ParentLinks)
            {
                QuoteTask oParentTask = oLink.ParentTask;
                // Completed, delayed or dismissed parents keep their deadlines.
                if (oParentTask.Status == QuoteTaskStatuses.NextInLine
                    || oParentTask.Status == QuoteTaskStatuses.NotStarted)
                {
                    bool bChange = true;
                    // The new deadline is the day before the new start, or the start itself for
                    // same-day links.
                    DateTime newDeadline = newStartDate.AddDays(-1);
                    if (oLink.SameDayAllowed)
                    {
                        newDeadline = newStartDate;
                    }
                    // Each other child of the parent limits how far the parent's deadline can
                    // move.
                    foreach (QuoteWFLink oChildLink in oParentTask.ChildLinks)
                    {
                        QuoteTask oChild = oChildLink.ChildTask;
                        if (oChild != oTask)
                        {
                            if (oChildLink.SameDayAllowed)
                            {
                                // A same-day sibling that starts exactly on the parent's end day
                                // holds the parent, so no change is made.
                                if (oChild.StartDate.Subtract(oParentTask.EndDate).Days == 0)
                                {
                                    bChange = false;
                                    break;
                                }

                                if (oChild.StartDate.Subtract(newDeadline).Days < 0)
                                {
                                    newDeadline = oChild.StartDate;
                                }
                            }
                            else
                            {
                                // A sibling starting the day after the parent's deadline holds the
                                // parent in place.
                                if (oChild.StartDate.Subtract(oParentTask.DeadlineDate).Days - 1 == 0)
                                {
                                    bChange = false;
                                    break;
                                }

                                // Example: new deadline day 14 while another child starts on day
                                // 12, so the deadline is capped at day 11.
                                if (oChild.StartDate.Subtract(newDeadline).Days - 1 < 0)
                                {
                                    newDeadline = oChild.StartDate.AddDays(-1);
                                }
                            }
                        }
                    }
                    if (bChange)
                    {
                        // A buffer change is proposed only when the capped deadline differs from
                        // the current one.
                        if (newDeadline.Subtract(oParentTask.DeadlineDate).Days != 0)
                        {
                            Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oParentTask,
                                oParentTask.Name, NotificationActions.BufferDaysChange, oParentTask.DeadlineDate,
                                newDeadline);
                            alNotifications.Add(oNew);
                        }
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// Like TaskEndsEarlier, but driven by a new deadline, with no buffer days added: children
        /// move to the day after it, or onto it for same-day links.
        /// </summary>
        private static NotificationList TaskDueEarlier(QuoteWFInfo oQuote, QuoteTask oTask, DateTime newDeadlineDate, List<DateTime> alUnavailableDates)
        {
            NotificationList alNotifications = new NotificationList();

            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                QuoteTask oChildTask = oLink.ChildTask;

                bool bChange = true;

                // Example: deadline moved to day 9, so without a same-day link the child's
                // candidate start is day 10.
                DateTime newStartDate = newDeadlineDate.AddDays(1); // figure date by dates

                // The same-day start on the deadline itself applies only while the deadline does
                // not fall after the task's own end.
                if (newDeadlineDate.Subtract(oTask.EndDate).Days <= 0 && oLink.SameDayAllowed)
                {
                    newStartDate = newDeadlineDate; // figure date by FS minimums ... unless due a day after end
                }

                // This is where we need to check to see if there are other
                // parent tasks to figure in minimums
                foreach (QuoteWFLink oParentLink in oChildTask.ParentLinks)
                {
                    QuoteTask oParent = oParentLink.ParentTask;
                    // Other parents can only raise the candidate or hold the child in place, as in
                    // TaskEndsEarlier.
                    if (oParent != oTask)
                    {
                        if (oParentLink.SameDayAllowed) // SS (Same day start allowed)
                        {
                            if (oParent.EndDate.Subtract(oChildTask.StartDate).Days == 0)
                            {
                                bChange = false;
                                break;
                            }

                            int iDays = oParent.EndDate.Subtract(newStartDate).Days;

                            if (iDays > 0)
                            {
                                newStartDate = oParent.EndDate;
                            } // close if
                        } // close if
                        else
                        {
                            int iDays = oParent.EndDate.Subtract(oChildTask.StartDate).Days + 1;

                            if (iDays == 0)
                            {
                                // task needs to start on same day as oTask ends according to old start/end date.
                                bChange = false;
                                break;
                            }

                            iDays = oParent.EndDate.Subtract(newStartDate).Days + 1;

                            if (iDays > 0)
                            {
                                newStartDate = oParent.EndDate.AddDays(1);
                            }
                        } // close else
                    } // close (oParent != oTask)
                } // follows foreach

                // The proposal is made only when the start changes, and kept only if
                // AdjustNotification leaves a real move.
                if (bChange)
                {
                    if (newStartDate.Subtract(oChildTask.StartDate).Days != 0)
                    {
                        //create a notification for this task.  The new start date would be FS old
                        // end date plus (or like) any buffer days the task has.
                        Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                            oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate,
                            newStartDate);
                        AdjustNotification(oQuote, oNew, alUnavailableDates);
                        if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                        {
                            alNotifications.Add(oNew);
                        }
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// Pushes back children that a later deadline now overlaps, using the same rules as
        /// TaskEndsLater but keyed to the deadline.
        /// </summary>
        private static NotificationList TaskDueLater(QuoteWFInfo oQuote, QuoteTask oTask, DateTime newDeadlineDate, List<DateTime> alUnavailableDates)
        {
            NotificationList alNotifications = new NotificationList();

            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                QuoteTask oChildTask = oLink.ChildTask;
                Notification oNew = null;

                if (oLink.SameDayAllowed)
                {
                    if (newDeadlineDate.Subtract(oChildTask.StartDate).Days > 0)
                    {
                        oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                            oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate,
                            newDeadlineDate);
                    }
                }
                else
                {
                    if (newDeadlineDate.Subtract(oChildTask.StartDate).Days >= 0)
                    {
                        oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                            oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate,
                            newDeadlineDate.AddDays(1));
                    }
                }

                if (oNew != null)
                {
                    AdjustNotification(oQuote, oNew, alUnavailableDates);
                    if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                    {
                        alNotifications.Add(oNew);
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// Propagates unreachability: a child whose only parent is this task becomes unreachable
        /// too, while a child with other parents is rescheduled from those parents alone.
        /// </summary>
        private static NotificationList TaskBecomesUnreachable(QuoteWFInfo oQuote, QuoteTask oTask, List<DateTime> alUnavailableDates)
        {
            NotificationList alNotifications = new NotificationList();

            foreach (QuoteWFLink oLink in oTask.ChildLinks)
            {
                QuoteTask oChildTask = oLink.ChildTask;
                // A single parent link here means the child depends only on this task.
                if (oChildTask.ParentLinks.Count == 1)
                {
                    alNotifications.Add(new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask, oChildTask,
                        oChildTask.Name, NotificationActions.TaskBecomesUnreachable, oChildTask.DeadlineDate, oQuote.StartDate));
                }
                else
                {
                    // The recomputation starts from the quote's start date and moves forward to
                    // the latest end among the remaining parents, the next day for links that are
                    // not same-day.
                    bool bChange = true;
                    DateTime newStartDate = oQuote.StartDate;
                    foreach (QuoteWFLink oParentLink in oChildTask.ParentLinks)
                    {
                        QuoteTask oParentTask = oParentLink.ParentTask;
                        if (oParentTask != oTask)
                        {
                            if (oParentLink.SameDayAllowed)
                            {
                                // A remaining parent ending on the child's start day holds the
                                // child in place, as in TaskEndsEarlier.
                                if (oParentTask.EndDate.Subtract(oChildTask.StartDate).Days == 0)
                                {
                                    bChange = false;
                                    break;
                                }

                                if (oParentTask.EndDate.Subtract(newStartDate).Days > 0)
                                {
                                    newStartDate = oParentTask.EndDate;
                                }
                            }
                            else
                            {
                                if (oParentTask.EndDate.Subtract(oChildTask.StartDate).Days + 1 == 0)
                                {
                                    bChange = false;
                                    break;
                                }

                                if (oParentTask.EndDate.Subtract(newStartDate).Days + 1 > 0)
                                {
                                    newStartDate = oParentTask.EndDate.AddDays(1);
                                }
                            }
                        }
                    }
                    if (bChange)
                    {
                        if (newStartDate.Subtract(oChildTask.StartDate).Days != 0)
                        {
                            Notification oNew = new Notification(oQuote.QuoteID, oQuote.QuoteNumber, oTask,
                                oChildTask, oChildTask.Name, NotificationActions.ChangeDeadline, oChildTask.StartDate,
                                newStartDate);
                            AdjustNotification(oQuote, oNew, alUnavailableDates);
                            if (oNew.TargetDate.Subtract(oNew.OldDate).Days != 0)
                            {
                                alNotifications.Add(oNew);
                            }
                        }
                    }
                }
            }
            return alNotifications;
        }

        /// <summary>
        /// Collects the special-order lines of every master that need engineering and prepares
        /// them. Masters that contribute lines get their LastEngineeringTime stamped, and the lines
        /// get their email-sent date, plus their not-approved text when re-engineering is allowed,
        /// cleared.
        /// </summary>
        public static List<clsLineItem> FindSpecialOrderLinesThatNeedEngineering(
            clsApplicationObject appObject,
            clsQuotation quote)
        {
            List<clsLineItem> alSpecialOrderLines = new List<clsLineItem>();
            List<clsLineItem> alSpecialOrderLims = new List<clsLineItem>();
            // Server time is fetched lazily, at most once per call, and only if some master
            // contributes lines.
            DateTime? currentServerTime = default(DateTime?);
            alSpecialOrderLines.Clear();
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                alSpecialOrderLims.Clear();
                // The null override lets each master's own LastEngineeringTime decide whether this
                // is its first send.
                alSpecialOrderLims = FindSpecialOrderLinesThatNeedEngineeringForLIM(appObject, lim, null);
                if (alSpecialOrderLims.Count > 0)
                {
                    if (!currentServerTime.HasValue)
                    {
                        currentServerTime = GetServerTime(appObject);
                    }

                    // The stamp is written after the first-time check, so that check still sees
                    // the value from before this call.
                    lim.LastEngineeringTime = currentServerTime.Value;  // moved LastEngineeringTime call to only when there are lines to be added - and only done once.

                    alSpecialOrderLines.AddRange(alSpecialOrderLims);
                }
            }

            // Prepares the returned lines so they can go through engineering again.
            foreach (clsLineItem item in alSpecialOrderLines)
            {
                if (appObject.AppConfig.AllowReEngineerCanceledLines)
                {
                    item.SpecialOrderChangesNotApproved = string.Empty;
                }

                    item.SpecialOrderEmailSent = DateTime.MinValue;
            }
            return alSpecialOrderLines;
        }

        /// <summary>
        /// Collects the lines of one master that need engineering, recursing into child lines when
        /// configured.
        /// </summary>
        public static List<clsLineItem> FindSpecialOrderLinesThatNeedEngineeringForLIM(
            clsApplicationObject appObject,
            clsLineItemMaster lim,
            bool ? firstTimeEngineeringOverride = default)
        {
            List<clsLineItem> alSpecialOrderLines = new List<clsLineItem>();
            // A master never sent before has LastEngineeringTime equal to DateTime.MinValue.
            bool isFirstTimeSentToEngineering = lim.LastEngineeringTime == DateTime.MinValue;

            // A non-null override replaces the first-time test either way.
            if(firstTimeEngineeringOverride != null)
            {
                isFirstTimeSentToEngineering = firstTimeEngineeringOverride.Value;
            }

            alSpecialOrderLines.Clear();

            foreach (clsLineItem item in lim.LineItems)
            {
                foreach (clsLineItem specialOrderLine in FindSpecialOrderLinesThatNeedEngineering(appObject, item, isFirstTimeSentToEngineering))
                {
                    alSpecialOrderLines.Add(specialOrderLine);
                }
            }
            return alSpecialOrderLines;
        }

        /// <summary>
        /// Lazily yields the line when it is an incomplete special-order unit that is being sent
        /// for the first time or whose status is Approval, and then, if child lines get tasks, the
        /// qualifying lines below it, depth first.
        /// </summary>
        private static IEnumerable<clsLineItem> FindSpecialOrderLinesThatNeedEngineering(
            clsApplicationObject appObject,
            clsLineItem line,
            bool isFirstTimeSentToEngineering)
        {
            // START..................................................................................................................Line Setting....Process...Needs Entered

            if (line.SpecialOrderUnit && !line.SpecialOrderProcessComplete)       // 1  Yes                                            Yes         yes
            {                                                                    
                // Once a line has been sent, only lines in Approval status are sent again.
                if (isFirstTimeSentToEngineering                                 // 1   first time sending this line item to Engineering
                    || line.specialOrderStatus == SpecialOrderStatus.Approval)                      // 2   No                                            Yes         yes
                {
                    yield return line;
                }
            }
            if (appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
            {
                foreach (clsLineItem childLine in line.LineItems)
                {
                    foreach (clsLineItem specialOrderLine in FindSpecialOrderLinesThatNeedEngineering(
                        appObject, 
                        childLine,
                        isFirstTimeSentToEngineering))
                    {
                        yield return specialOrderLine;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first workflow that GetAllWorkflows(true) yields, or a fresh Workflow when
        /// the list is empty; callers treat WorkflowID 0 as not found.
        /// </summary>
        public static Workflow GetCustomProcessWF(clsApplicationObject appObject)
        {
            Workflow workflow = new Workflow();
            WorkflowList customWFs = new WorkflowList();

            if (UseRDASQL(appObject))
            {
                // There's no security in this method, because we are just using it 
                // to find whether a workflow exists
                customWFs = appObject.RemoteDataAccessSQL.GetAllWorkflows(true);
            }
            else
            {
                appObject.RemoteDataAccess.GetAllWorkflows(ref customWFs, true);
            }
            // Loop that stops after its first pass, used to take the first element of the list.
            foreach (Workflow wflow in customWFs)
            {
                workflow = wflow;
                break;
            }
            return workflow;
        }

        /// <summary>
        /// For each line not yet approved or completed, adds one copy of every template task and
        /// the template's links, unless an equal task already exists. Tasks are scheduled from
        /// today, and the quote's length grows to cover them.
        /// </summary>
        public static void AddCustomProcessTasks(clsApplicationObject appObject,
            List<clsLineItem> specialOrderLines, ref QuoteWFInfo quoteInfo, Workflow customWF, bool isSilentProcess)
        {
            int lastTaskRow = 0;
            // Each line's tasks are placed on rows below the existing ones; an empty workflow
            // starts from row 0.
            if (quoteInfo.Tasks.Count > 0)
            {
                lastTaskRow = GetWorkflowLastRow(quoteInfo);
            }

            foreach (clsLineItem oLine in specialOrderLines)
            {
                // Approved or completed lines are skipped and do not use up a row.
                if (oLine.SpecialOrderApproval == false && oLine.SpecialOrderProcessComplete == false)
                {
                    Guid gLineItemID = oLine.LineItemID;
                    QuoteTaskList alTasks = new QuoteTaskList();

                    foreach (WorkflowTask oTask in customWF.Tasks)
                    {
                        QuoteTask oNewQuoteTask = new QuoteTask(quoteInfo.QuoteID, quoteInfo.QuoteNumber, oTask);
                        // Template start days count from today, while StartDay counts from the
                        // quote's own start. Example: a template day of 2 with a quote started 5
                        // days ago gives StartDay 7.
                        oNewQuoteTask.StartDate = System.DateTime.Today.AddDays(oTask.StartDay);
                        oNewQuoteTask.StartDay = oNewQuoteTask.StartDate.Subtract(quoteInfo.StartDate).Days;
                        // Template tasks with no parents are ready to work on at once.
                        if (oTask.ParentTasks.Count == 0)
                        {
                            oNewQuoteTask.Status = QuoteTaskStatuses.NextInLine;
                        }
                        oNewQuoteTask.LineItemID = gLineItemID;
                        oNewQuoteTask.IsSilentProcess = isSilentProcess;
                        // A silently processed line copies the status and priority of a normal
                        // task with the same TaskID on another line, so its work is not redone.
                        if (isSilentProcess)
                        {
                            // check if there are already "real" tasks for this task type
                            QuoteTask otherTask = quoteInfo.Tasks.Cast<QuoteTask>()
                                .FirstOrDefault(x => x.IsSilentProcess == false && x.TaskID == oTask.TaskID && x.LineItemID != gLineItemID);
                            if (otherTask != null)
                            {
                                if (oNewQuoteTask.Status != otherTask.Status)
                                {
                                    // since we've already worked for this line, get status from other task and assign to new task
                                    oNewQuoteTask.Status = otherTask.Status;
                                    oNewQuoteTask.Priority = otherTask.Priority;
                                }                                
                            }
                        }

                        // Example: the existing last row is 4, so the first line's tasks go to row
                        // 4 plus their template row and the next line's to row 5 plus it.
                        oNewQuoteTask.Row +=lastTaskRow;
                        

                        // Skips a task when one with the same TaskID, quote and line exists with
                        // the same status, or with any status for silent processing.
                        if (quoteInfo.Tasks.Cast<QuoteTask>().FirstOrDefault(oQuoteTask => oQuoteTask.TaskID == oNewQuoteTask.TaskID
                            && oQuoteTask.QuoteID == oNewQuoteTask.QuoteID
                            && oQuoteTask.LineItemID == oNewQuoteTask.LineItemID 
                            && (oQuoteTask.Status == oNewQuoteTask.Status || isSilentProcess)) == null) // SAME QuoteTask does not exist in CURRENT QuoteWFInfo
                        {
                            quoteInfo.Tasks.Add(oNewQuoteTask);
                            alTasks.Add(oNewQuoteTask);

                            // lines added may have Completed or Delayed status already, and those tasks will be outside the parameters of the existing design.  If so
                            // we will have to increase total days.
                            if (oNewQuoteTask.EndDate > quoteInfo.CompletionDate)
                            {
                                // TotalDays grows by the days the new task ends after the current
                                // completion date.
                                quoteInfo.TotalDays += oNewQuoteTask.EndDate.Subtract(quoteInfo.CompletionDate).Days;
                            }
                        }
                    }
                    // Links are built only from the tasks just added for this line; a line whose
                    // tasks all existed already gets no new links.
                    if (alTasks.Count > 0)
                    {
                        foreach (WorkflowLink oLink in customWF.TaskLinks)
                        {
                            quoteInfo.TaskLinks.Add(new QuoteWFLink(oLink, alTasks));
                        }
                    }
                    // Runs for every processed line, even when no task was added.
                    quoteInfo.UpdateLinks();

                    // Each processed line moves the next line's tasks down one row.
                    lastTaskRow++;
                }
            }
        }

        /// <summary>
        /// Non-silent form: existing tasks block duplicates only when the status also matches.
        /// </summary>
        public static void AddCustomProcessTasks(clsApplicationObject appObject,
            List<clsLineItem> specialOrderLines, ref QuoteWFInfo quoteInfo, Workflow customWF)
        {
            AddCustomProcessTasks(appObject, specialOrderLines, ref quoteInfo, customWF, false);
        }

        /// <summary>
        /// Highest Row of any task, or 0 when all rows are 0 or below.
        /// </summary>
        private static int GetWorkflowLastRow(QuoteWFInfo quoteInfo)
        {
            int lastRow = 0;
            foreach (QuoteTask task in quoteInfo.Tasks)
            {
                lastRow = task.Row > lastRow ? task.Row : lastRow;
            }
            return lastRow;
        }

        /// <summary>
        /// True once any drawing task exists for the line, whatever its status.
        /// </summary>
        public static bool EngineeringHasStarted(QuoteWFInfo quoteWFInfo, Guid lineItemID)
        {
            bool retVal = false;
            if (quoteWFInfo.Tasks != null)
            {
                foreach (QuoteTask task in quoteWFInfo.Tasks)
                {
                    if (task.Type == TaskTypes.GenerateFinalDrawings
                        && task.LineItemID == lineItemID)
                    {
                        retVal = true;
                        break;
                    }
                }
            }

            return retVal;
        }

        // takes an array list of notification and processes them based on what is set in application object
        public static bool ViewNotifications(QuoteWFInfo oQuote, NotificationList alNotes, clsApplicationObject appObject)
        {
            // Applies the notes, removes them from the quote, prunes notifications with no
            // follow-ups, and reports whether there was anything to apply.
            bool anyCompleted = false;

            if (alNotes.Count > 0)
            {
                // The workflow is recalculated inside CompleteNotifications before the notes are
                // removed from the quote.
                CompleteNotifications(oQuote, alNotes, appObject);
                foreach (Notification oNote in alNotes)
                {
                    oQuote.Notifications.RemoveNotification(oNote);
                }
                // Rebuilds the quote's list with only the notifications that still have
                // follow-ups.
                alNotes = new NotificationList();
                foreach (Notification oNote in oQuote.Notifications)
                {
                    if (oNote.NotificationList.Count > 0)
                    {
                        alNotes.Add(oNote);
                    }
                }
                oQuote.Notifications = alNotes;
                anyCompleted = true;
            }

            return anyCompleted;
        }

        /// <summary>
        /// Applies each note with its subtree, sharing one task list, then recalculates once with
        /// fresh unavailable dates.
        /// </summary>
        public static void CompleteNotifications(QuoteWFInfo oQuote, NotificationList alNotes, clsApplicationObject appObject)
        {
            QuoteTaskList alTasks = new QuoteTaskList();

            foreach (Notification note in alNotes)
            {
                CompleteNotification(oQuote, note, ref alTasks);
            }
            // A single recalculation after all notes keeps the step layout consistent with every
            // change made.
            UpdateQuoteWorkflow(oQuote, GetUnavailableDatesForQuote(appObject, oQuote));
        }
    }
    #endregion
}
