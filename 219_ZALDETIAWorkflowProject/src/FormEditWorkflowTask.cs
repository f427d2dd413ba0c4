/*
 * Edits one workflow task in either of two modes: template mode, where a Workflow supplies steps
 * and linked tasks and days are relative numbers, and quote mode, where the task is a QuoteTask
 * with real calendar dates. All public constructors funnel into the main one, which sets mode
 * flags, fills the step, group, priority and link lists, then calls DisplayTask to hide or lock
 * controls for the mode. While m_bLoading is true, the change handlers skip the side effects that
 * would otherwise cascade between the date pickers and the step list. Accept writes edits back
 * into the same task object; in quote mode, date and length changes become notifications exposed
 * through TaskChanges. Preview computes the same notifications and hands them to PreviewTaskChange
 * subscribers without changing the task.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.WorkflowProject.WorkflowProjectResource;

namespace ZALDETIA.WorkflowProject
{
    public partial class FormEditWorkflowTask : Form
    {
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "BrabeRen.chm";
        private const string HELP_FILE_TOPIC = "BrabeRen/Intro_to_BrabeRen/Introduction_to_BrabeRen.htm";

        #region Events

        /// <summary>
        /// Raised only from btnPreview_Click with the quote, the computed notifications and the
        /// application object; nothing is raised when no handler is attached.
        /// </summary>
        public event NotificationActionHandler PreviewTaskChange;

        #endregion

        #region globals
        WorkflowTask m_oWorkflowTask;
        Workflow m_oWorkflow;
        QuoteWFInfo m_oQuote;
        /// <summary>
        /// Checked with List.Contains against each day of the task's effort range, so an entry
        /// matches only when its DateTime equals the picker value exactly, time part included.
        /// </summary>
        List<DateTime> m_alUnavailableDates;
        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// True whenever a quote is passed; every quote-mode path then casts the task to QuoteTask,
        /// so a quote must come with a QuoteTask or those casts throw.
        /// </summary>
        bool m_bFromQuote;
        /// <summary>
        /// Ad hoc tasks may pick any step of the quote and, when unlinked, get their dates written
        /// straight into the task on Accept.
        /// </summary>
        bool m_bAdHocTask;
        /// <summary>
        /// Also forced on in the constructor for quote tasks that are Accepted, InProgress or
        /// Completed, whatever the caller passed.
        /// </summary>
        bool m_bReadOnly;
        /// <summary>
        /// Guards the constructor's setup and the step reselection in ValueChanged so handlers do
        /// not push values back into the pickers.
        /// </summary>
        bool m_bLoading;
        bool m_bCustomProcess;
        string m_sLineNumber;

        /// <summary>
        /// Starts empty and is replaced only by Accept in quote mode; it is what TaskChanges
        /// returns to the caller.
        /// </summary>
        NotificationList m_alNewNotes;
        WorkflowGroupList m_alGroups;
        #endregion

        #region Constructors

        /// <summary>
        /// Template mode: no quote, not ad hoc, editable, no unavailable dates and an empty line
        /// number.
        /// </summary>
        public FormEditWorkflowTask(WorkflowTask oTask, Workflow oWorkflow, WorkflowGroupList alGroups, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            :this(oTask,oWorkflow,null,alGroups,false,false, new List<DateTime>(), "", appObject)
        { }

        /// <summary>
        /// Quote mode without a line number; the line number box is filled only for custom tasks.
        /// </summary>
        public FormEditWorkflowTask(WorkflowTask oTask, QuoteWFInfo oQuote, WorkflowGroupList alGroups, bool isAdHoc, bool readOnly, List<DateTime> dates, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : this(oTask, null, oQuote, alGroups, isAdHoc, readOnly, dates, "", appObject)
        { }

        public FormEditWorkflowTask(WorkflowTask oTask, QuoteWFInfo oQuote, WorkflowGroupList alGroups, bool isAdHoc, bool readOnly, List<DateTime> dates, string sLineNumber, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : this(oTask, null, oQuote, alGroups, isAdHoc, readOnly, dates, sLineNumber, appObject)
        { }

        //This is the main constructor.  All other constructors call this one.
        public FormEditWorkflowTask(WorkflowTask oTask, Workflow oWorkflow, QuoteWFInfo oQuote, WorkflowGroupList alGroups, bool isAdHoc, bool readOnly, List<DateTime> dates, string sLineNumber, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            // Set before anything else so the ValueChanged and step events raised while the Load
            // and Display calls fill the controls do not reset the deadline or start date.
            m_bLoading = true;

            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_alGroups = alGroups;
            m_oWorkflowTask = oTask;
            m_oWorkflow = oWorkflow;
            m_oQuote = oQuote;
            m_alUnavailableDates = dates;
            m_alNewNotes = new NotificationList();
            m_oAppObject = appObject;
            // Passed on to FormEditTask when More Info is clicked.
            m_bCustomProcess = oTask.Type == TaskTypes.CustomTask;
            m_sLineNumber = sLineNumber;

            if (oQuote is null)
            {
                m_bFromQuote = false;
            }
            else
                m_bFromQuote = true;

            m_bAdHocTask = isAdHoc;
            m_bReadOnly = readOnly;

            // Milestones cannot change their Required flag.
            if (oTask.Type == TaskTypes.Milestone)
            {
                chbxRequired.Enabled = false;
            }

            if (m_bFromQuote)
            {
                QuoteTask st = (QuoteTask)m_oWorkflowTask;

                if (st.Status == QuoteTaskStatuses.Accepted || st.Status == QuoteTaskStatuses.InProgress ||
                    st.Status == QuoteTaskStatuses.Completed)
                {
                    m_bReadOnly = true;
                }

                // In quote mode only ad hoc tasks may change Required.
                if (!m_bAdHocTask)
                {
                    chbxRequired.Enabled = false;
                }
            }

            //don't show canceled and completed...
            foreach (QuoteTaskPriorities pri in Enum.GetValues(typeof(QuoteTaskPriorities)))
            {
                // Canceled and Completed are left out of the list; a task saved with one of them
                // finds no matching item in DisplayTask, leaving the priority box without a
                // selection.
                if (pri != QuoteTaskPriorities.Canceled && pri != QuoteTaskPriorities.Completed)
                {
                    cmbxPriority.Items.Add(pri);
                }
            }

            // Steps and groups must be listed before DisplayTask selects values in them.
            LoadSteps();
            LoadGroups();
            LoadParents();
            LoadChildren();
            DisplayTask();
            // Disabled after DisplayTask because the ValueChanged events raised while showing the
            // task can enable it.
            btnPreview.Enabled = false;

            m_bLoading = false;
        }
        #endregion

        #region TaskLists

        /// <summary>
        /// Looks up the task's step with its Step value; ad hoc tasks list every quote step to
        /// choose from, while others list only their own step and lock the box. If the lookup
        /// yields null, the last listed item is selected.
        /// </summary>
        private void LoadSteps()
        {
            WorkflowStep ws;
            if (m_bFromQuote)
            {
                ws = m_oQuote.Steps[m_oWorkflowTask.Step];
            }
            else
            {
                ws = m_oWorkflow.Steps[m_oWorkflowTask.Step];
            }
            cmbxStep.DisplayMember = "Name";
            cmbxStep.ValueMember = "Order";

            if (m_bAdHocTask)
            {
                foreach (WorkflowStep step in m_oQuote.Steps)
                {
                    cmbxStep.Items.Add(step);
                }
            }
            else
            {
                cmbxStep.Items.Add(ws);
                cmbxStep.Enabled = false;
            }

            if (ws != null)
            {
                cmbxStep.SelectedItem = ws;
            }
            else
            {
                if (cmbxStep.Items.Count > 0)
                {
                    cmbxStep.SelectedIndex = cmbxStep.Items.Count - 1;
                }
            }
        }

        /// <summary>
        /// Index 0 is a blank entry meaning no group, which Accept turns back into GroupID 0. A
        /// negative GroupID selects the blank; an ID with no matching group leaves nothing
        /// selected, and Accept then also writes 0.
        /// </summary>
        private void LoadGroups()
        {
            cmbxGroup.DisplayMember = "Name";
            cmbxGroup.ValueMember = "GroupID";
            cmbxGroup.Items.Add("");
            foreach (WorkflowGroup group in m_alGroups)
            {
                cmbxGroup.Items.Add(group);
                if (group.GroupID == m_oWorkflowTask.GroupID)
                {
                    cmbxGroup.SelectedItem = group;
                }
            }

            if (m_oWorkflowTask.GroupID < 0)
            {
                cmbxGroup.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Quote mode shows the real start and deadline pickers, priority and unavailable days;
        /// template mode shows read-only day numbers and hides the quote controls. Read-only then
        /// disables every editor, hides Accept, moves More Info into Accept's place and relabels
        /// Cancel as Close.
        /// </summary>
        private void DisplayTask()
        {
            txtName.Text = m_oWorkflowTask.Name;
            txtType.Text = m_oWorkflowTask.Type.ToString();

            if (m_bFromQuote)
            {
                QuoteTask st = (QuoteTask)m_oWorkflowTask;
                dtpStartDate.Value = st.StartDate;
                dtpDeadline.Value = st.DeadlineDate;
                cmbxPriority.SelectedItem = st.Priority;
                

                txtStartDay.Visible = false;
                txtDeadline.Visible = false;
                txtUnavailable.Text = st.UnavailableDays.ToString();

                if(st.Type == TaskTypes.CustomTask)
                {
                    txtLineNumber.Text = m_sLineNumber;
                }
                else
                {
                    lblLineNumber.Visible = false;
                    txtLineNumber.Visible = false;
                }

            }
            else
            {
                // Days are stored zero-based and shown one-based, so StartDay 0 appears as 1.
                txtStartDay.Text = (m_oWorkflowTask.StartDay + 1).ToString();
                txtDeadline.Text = (m_oWorkflowTask.DeadlineDay + 1).ToString();

                nudLength.Enabled = false;

                lblPriority.Visible = false;
                cmbxPriority.Visible = false;
                dtpStartDate.Visible = false;
                dtpDeadline.Visible = false;

                lblUnavailable.Visible = false;
                txtUnavailable.Visible = false;
                btnPreview.Visible = false;
                lblLineNumber.Visible = false;
                txtLineNumber.Visible = false;
            }

            if (m_bAdHocTask)
            {
                btnPreview.Visible = false;
            }

            if (m_bReadOnly)
            {
                dtpDeadline.Enabled = false;
                dtpStartDate.Enabled = false;
                cmbxPriority.Enabled = false;

                txtDeadline.Enabled = false;
                txtStartDay.Enabled = false;
                nudLength.Enabled = false;

                cmbxGroup.Enabled = false;
                cmbxStep.Enabled = false;
                btnPreview.Visible = false;
                btnAccept.Visible = false;
                txtNotes.Enabled = false;

                btnCancel.Text = Strings.Close;
                btnMoreInfo.Location = btnAccept.Location;
                
            }
            // The designer sets a minimum of 1 on nudLength, so a task Length below 1 makes this
            // assignment throw ArgumentOutOfRangeException.
            nudLength.Value = m_oWorkflowTask.Length;
            txtNotes.Text = m_oWorkflowTask.Notes;
            chbxRequired.Checked = m_oWorkflowTask.Required;
        }

        /// <summary>
        /// Quote tasks take parent names from their link objects; template tasks hold parent IDs
        /// that are looked up in the workflow's task collection.
        /// </summary>
        private void LoadParents()
        {
            if (m_bFromQuote)
            {
                foreach (QuoteWFLink link in ((QuoteTask)m_oWorkflowTask).ParentLinks)
                {
                    lstbxParents.Items.Add(link.ParentTask.Name);
                }
            }
            else
            {
                foreach (int parent in m_oWorkflowTask.ParentTasks)
                {
                    WorkflowTask st = m_oWorkflow.Tasks[parent];
                    lstbxParents.Items.Add(st.Name);
                }
            }
        }

        /// <summary>
        /// Mirrors LoadParents for the child side.
        /// </summary>
        private void LoadChildren()
        {
            if (m_bFromQuote)
            {
                foreach (QuoteWFLink link in ((QuoteTask)m_oWorkflowTask).ChildLinks)
                {
                    lstbxChildren.Items.Add(link.ChildTask.Name);
                }
            }
            else
            {
                foreach (int child in m_oWorkflowTask.ChildTasks)
                {
                    WorkflowTask st = m_oWorkflow.Tasks[child];
                    lstbxChildren.Items.Add(st.Name);
                }
            }
        }
        #endregion

        #region Buttons
        /// <summary>
        /// Compares the pickers and length with the QuoteTask's saved values in whole days
        /// (TimeSpan.Days drops partial days). Start moved only gives a Slip, length changed only
        /// gives an EffortChange, both give both, and only when neither changed does a moved
        /// deadline give a DeadlineChange. Example: start unchanged, length 3 to 5 gives
        /// EffortChange from EndDate to EndDate plus 2 days.
        /// </summary>
        private NotificationList GenerateNotificationsForChanges()
        {
            // assumes the quote task
            QuoteTask qt = (QuoteTask)m_oWorkflowTask;

            NotificationList alNewNotes = new NotificationList();

            int startDayDiff = dtpStartDate.Value.Subtract(qt.StartDate).Days;
            int deadlineDayDiff = dtpDeadline.Value.Subtract(qt.DeadlineDate).Days;
            int lengthDiff = (int)nudLength.Value - qt.Length;

            if (startDayDiff != 0 && lengthDiff == 0)
            {
                alNewNotes.Add(new Notification(qt.QuoteID, qt.QuoteNumber, qt,
                    qt.Name, NotificationActions.Slip, qt.StartDate, dtpStartDate.Value));
            }
            else if (startDayDiff == 0 && lengthDiff != 0)
            {
                alNewNotes.Add(new Notification(qt.QuoteID, qt.QuoteNumber, qt,
                    qt.Name, NotificationActions.EffortChange, qt.EndDate, qt.EndDate.AddDays(lengthDiff)));
            }
            else if (startDayDiff != 0 && lengthDiff != 0)
            {
                alNewNotes.Add(new Notification(qt.QuoteID, qt.QuoteNumber, qt,
                    qt.Name, NotificationActions.Slip, qt.StartDate, dtpStartDate.Value));
                alNewNotes.Add(new Notification(qt.QuoteID, qt.QuoteNumber, qt,
                    qt.Name, NotificationActions.EffortChange, qt.EndDate, qt.EndDate.AddDays(lengthDiff)));
            }
            else
            {
                if (deadlineDayDiff != 0)
                {
                    alNewNotes.Add(new Notification(qt.QuoteID, qt.QuoteNumber, qt,
                        qt.Name, NotificationActions.DeadlineChange, qt.DeadlineDate, dtpDeadline.Value));
                }
            }

            return alNewNotes;
        }

        /// <summary>
        /// Notes, Required and group are saved for every task; dates are written directly only for
        /// unlinked ad hoc tasks, while other quote tasks save priority and report date changes as
        /// notifications. Template tasks get no date changes here.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.OK;

            m_oWorkflowTask.Notes = txtNotes.Text;
            m_oWorkflowTask.Required = chbxRequired.Checked;
            
            if (cmbxGroup.SelectedIndex > 0)
            {
                m_oWorkflowTask.GroupID = ((WorkflowGroup)cmbxGroup.SelectedItem).GroupID;
            }
            else
            {
                m_oWorkflowTask.GroupID = 0;
            }

            if (m_bAdHocTask && m_oWorkflowTask.ChildTasks.Count == 0 && m_oWorkflowTask.ParentTasks.Count == 0)
            {
                QuoteTask qt = (QuoteTask)m_oWorkflowTask;
                
                int startDayDiff = dtpStartDate.Value.Subtract(qt.StartDate).Days;
                // StartDay shifts by the same number of days as the date, and DeadlineDay keeps
                // the picker gap: StartDay 4 moved 2 days later becomes 6, and a deadline 3 days
                // after the new start gives DeadlineDay 9.
                qt.StartDay += startDayDiff;
                qt.StartDate = dtpStartDate.Value;

                qt.DeadlineDay = qt.StartDay + dtpDeadline.Value.Subtract(dtpStartDate.Value).Days;
                qt.Length = (int)nudLength.Value;
                qt.Priority = (QuoteTaskPriorities)cmbxPriority.SelectedItem;
                // The step is stored by the selected step's Order, matching the combo's
                // ValueMember.
                qt.Step = ((WorkflowStep)cmbxStep.SelectedItem).Order;
            }
            else if (m_bFromQuote)
            {
                ((QuoteTask)m_oWorkflowTask).Priority = (QuoteTaskPriorities)cmbxPriority.SelectedItem;
                // Priority is written before the notifications are built; the notifications
                // themselves leave the task's dates untouched.
                m_alNewNotes = GenerateNotificationsForChanges();

                if (m_alNewNotes.Count > 0)
                {
                    // Yes tells the caller that TaskChanges holds notifications to apply.
                    this.DialogResult = System.Windows.Forms.DialogResult.Yes;
                    DialogResult dlgResult = System.Windows.Forms.DialogResult.No;
                    DateTime dtStart = dtpStartDate.Value;
                    // The effort range is inclusive: a start on the 10th with length 3 ends on the
                    // 12th.
                    DateTime dtEnd = dtStart.AddDays(((int)nudLength.Value) - 1);
                    
                    //check for unavailable dates in the effort range
                    for(DateTime dt = dtStart; dtEnd.Subtract(dt).Days >= 0; dt = dt.AddDays(1))
                    {
                        
                        // The user is asked once, at the first unavailable date found.
                        if (m_alUnavailableDates.Contains(dt))
                        {
                            dlgResult = ZALDETIABox.Show(Strings.TheDatesSelectedForThisTaskFallOnUnavialableDates
                                        + Strings.WouldYouLikeToAdjustThisTaskAroundTheUnavailableDates,
                                        Strings.EditTask, MessageBoxButtons.YesNoCancel);
                            break;
                        }
                    }

                    if (dlgResult == System.Windows.Forms.DialogResult.Cancel)
                    {
                        // None keeps the dialog open so the user can keep editing.
                        this.DialogResult = System.Windows.Forms.DialogResult.None;
                        return;
                    }
                    else if (dlgResult == System.Windows.Forms.DialogResult.Yes)
                    {
                        // On Yes each notification is adjusted by the shared helper using the
                        // unavailable dates; on No they are kept as computed.
                        foreach (Notification notif in m_alNewNotes)
                        {
                            ZALDETIA.HelperClasses.WorkflowHelperShared.AdjustNotification(m_oQuote, notif, m_alUnavailableDates);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs the same unavailable-date check as Accept on a fresh notification list, leaving the
        /// task and m_alNewNotes unchanged; Cancel stops the preview event from being raised.
        /// </summary>
        private void btnPreview_Click(object sender, EventArgs e)
        {
            if (PreviewTaskChange != null)
            {
                NotificationList alNotes = GenerateNotificationsForChanges();
                DialogResult dlgResult = System.Windows.Forms.DialogResult.No;
                DateTime dtStart = dtpStartDate.Value;
                DateTime dtEnd = dtStart.AddDays(((int)nudLength.Value) - 1);
                
                //check for unavailable dates in the effort range
                for (DateTime dt = dtStart; dtEnd.Subtract(dt).Days >= 0; dt = dt.AddDays(1))
                {

                    if (m_alUnavailableDates.Contains(dt))
                    {
                        dlgResult = ZALDETIABox.Show(Strings.TheDatesSelectedForThisTaskFallOnUnavialableDates
                                                + Strings.WouldYouLikeToAdjustThisTaskAroundTheUnavailableDates,
                                                Strings.EditTask, MessageBoxButtons.YesNoCancel);
                        break;
                    }
                }

                if (dlgResult == System.Windows.Forms.DialogResult.Cancel)
                {
                    return;
                }
                else if (dlgResult == System.Windows.Forms.DialogResult.Yes)
                {
                    foreach (Notification notif in alNotes)
                    {
                        ZALDETIA.HelperClasses.WorkflowHelperShared.AdjustNotification(m_oQuote, notif, m_alUnavailableDates);
                    }
                }
                    PreviewTaskChange(m_oQuote, alNotes, m_oAppObject);
            }
        }

        /// <summary>
        /// Shared handler for start date, deadline and length, acting only in quote mode. A start
        /// date before today is put back to the saved start. Otherwise the deadline's minimum
        /// becomes start plus length minus one, and any change not made to the deadline itself
        /// moves the deadline onto that minimum once loading has finished.
        /// </summary>
        private void ValueChanged(object sender, EventArgs e)
        {
            if (m_bFromQuote)
            {
                if (sender == dtpStartDate && dtpStartDate.Value.Date < DateTime.Today.Date)
                {
                    dtpStartDate.Value = ((QuoteTask)m_oWorkflowTask).StartDate;
                }
                else
                {
                    // Example: start on the 10th with length 3 gives a minimum deadline of the
                    // 12th.
                    dtpDeadline.MinDate = dtpStartDate.Value.AddDays(((int)nudLength.Value) - 1);
                    if (sender != dtpDeadline && !m_bLoading)
                    {
                        dtpDeadline.Value = dtpDeadline.MinDate;
                    }
                }

                // Ad hoc tasks follow the start date to the first step whose EndDay is at or after
                // the day offset from the quote start: offset 5 with steps ending on days 3 and 7
                // selects the second.
                if (m_bAdHocTask && sender == dtpStartDate)
                {
                    int days = dtpStartDate.Value.Date.Subtract(m_oQuote.StartDate).Days;
                    foreach (WorkflowStep row in m_oQuote.Steps)
                    {
                        if (days <= row.EndDay)
                        {
                            bool bWasLoading = m_bLoading;
                            // Set while changing the step so cmbxStep_SelectedIndexChanged does
                            // not write a start date back into the picker.
                            m_bLoading = true;
                            cmbxStep.SelectedItem = row;
                            m_bLoading = bWasLoading;
                            break;
                        }
                    }
                }

                // Preview is enabled only while the deadline, start or length differs from the
                // saved task.
                QuoteTask task = (QuoteTask)m_oWorkflowTask;
                if (dtpDeadline.Value.Subtract(task.DeadlineDate).Days != 0
                    || dtpStartDate.Value.Subtract(task.StartDate).Days != 0
                    || nudLength.Value != task.Length)
                {
                    btnPreview.Enabled = true;
                }
                else
                {
                    btnPreview.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Opens the detailed task editor modally on the same task object, passing the custom-task
        /// flag.
        /// </summary>
        private void btnMoreInfo_Click(object sender, EventArgs e)
        {
            FormEditTask frmETask = new FormEditTask(m_oWorkflowTask, false, true, m_bCustomProcess, false);
            frmETask.Icon = this.Icon;
            frmETask.ShowDialog();
        }

        /// <summary>
        /// For ad hoc quote tasks, choosing a step moves the start date to that step's first day,
        /// or to today if that day is today or earlier. Example: quote starting on the 1st, today
        /// the 10th (offset 9): StartDay 12 gives the 13th, StartDay 5 gives today. Setting the
        /// date then raises ValueChanged, which resets the deadline.
        /// </summary>
        private void cmbxStep_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_bLoading && m_bFromQuote && m_bAdHocTask)
            {
                WorkflowStep step = (WorkflowStep)cmbxStep.SelectedItem;

                if (step.StartDay > (DateTime.Today.Subtract(m_oQuote.StartDate).Days))
                {
                    dtpStartDate.Value = m_oQuote.StartDate.AddDays(step.StartDay);
                }
                else
                    dtpStartDate.Value = DateTime.Today;
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// The same object passed to the constructor, with Accept's edits applied in place.
        /// </summary>
        public WorkflowTask WorkflowTask
        {
            get { return m_oWorkflowTask; }
        }

        /// <summary>
        /// Empty unless Accept ran in quote mode for a task other than an unlinked ad hoc one.
        /// </summary>
        public NotificationList TaskChanges
        {
            get { return m_alNewNotes; }
        }
        #endregion

    }
}
