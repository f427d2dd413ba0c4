using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.WorkflowProject
{
    public partial class FormEditWorkflow : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #region Events

        public event CheckAssociationsHandler CheckAssociations;

        #endregion

        #region Private Members

        clsApplicationObject m_oAppObj;
        TaskList m_alTasks;
        Dictionary<Guid, string> m_alClients; // Key = ClientID, Value = Companies
        BusinessSegmentList m_alBusinessSegments;
        OrderTypeList m_alOrderTypes;
        Workflow m_oWorkflow;
        WorkflowDiagramControl workflowControl1;
        bool m_bSameClients;
        bool m_bManufacturer;
        bool m_bReadOnly;
        bool m_bLoading;
        DateTime m_dtLastCollapse; // Used to prevent collapsing a group when trying to open a task
        bool m_bDirty;
        bool m_bEnableCustomProcessWF;
        bool m_bCanCreateStartEng; // Used to determine if they are allowed to create a new StartEng task type

        #endregion

        #region Constructor

        public FormEditWorkflow(Workflow workflow, Dictionary<Guid, string> clients,
            BusinessSegmentList segments, OrderTypeList orderTypes,
            bool manufacturer, bool canConfigureWorkflow, clsApplicationObject appObj)
        {
            // Keeps DoWorkflowSetDirty quiet while the controls are filled. Setting txtName.Text,
            // the default boxes and the item checks below all raise change events that would
            // otherwise mark a freshly opened dialog as modified.
            m_bLoading = true;

            InitializeComponent();

            // initialize the help provider
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_bReadOnly = false;
            m_oAppObj = appObj;
            m_oWorkflow = workflow;
            txtName.Text = workflow.Name;
            btnEditTask.Enabled = false;
            btnDeleteTask.Enabled = false;
            m_bManufacturer = manufacturer;
            m_dtLastCollapse = DateTime.MinValue;
            m_bEnableCustomProcessWF = m_oAppObj.AppConfig.EnableCustomProcessWF;
            m_bCanCreateStartEng = true;


            string strBusSegText = m_oAppObj.AppConfig.BusinessSegmentText;
            string strQuoteTypeText = m_oAppObj.AppConfig.OrderTypeText;
            string strClientText = m_oAppObj.AppConfig.SystemNameClientPlural;

            gbxClients.Text = strClientText;
            gbxOrderTypes.Text = strQuoteTypeText;
            gbxBusSeg.Text = strBusSegText;

            chbxClients.Text = string.Format(WorkflowProjectResource.Strings.DefaultForAll0, strClientText);
            chbxBusSeg.Text = string.Format(WorkflowProjectResource.Strings.DefaultForAll0, strBusSegText);
            chbxOrderTypes.Text = string.Format(WorkflowProjectResource.Strings.DefaultForAll0, strQuoteTypeText);

            m_alClients = clients;
            m_alBusinessSegments = segments;
            m_alOrderTypes = orderTypes;
            foreach (OrderType oQt in m_alOrderTypes)
            {
                chlbxOrderTypes.Items.Add(oQt);
            }
            foreach (BusinessSegment oBs in m_alBusinessSegments)
            {
                chlbxBusSeg.Items.Add(oBs);
            }
            foreach (KeyValuePair<Guid, string> kvp in m_alClients)
            {
                chlbxClients.Items.Add(kvp.Value);
            }

            // Grouping by Type and sorting by Name take effect when FillTaskList calls Sort and
            // Group.
            iGridTasks.GroupObject.Add("Type");
            iGridTasks.SortObject.Add("Name");

            m_alTasks = new TaskList();
            if (m_bManufacturer)
            {
                // The manufacturer path gets the list back from RemoteDataAccessSQL; the other
                // path fills m_alTasks by reference.
                m_alTasks = m_oAppObj.RemoteDataAccessSQL.GetAllTasks(false);
            }
            else
            {
                m_oAppObj.RemoteDataAccess.GetAllTasks(ref m_alTasks,false);
            }

            FillTaskList();
            // Runs before the read-only block below because a client mismatch forces m_bReadOnly
            // to true, even for a user allowed to configure workflows.
            CheckSameClients();

            // Must follow CheckSameClients, which sets the m_bSameClients value read here. When
            // that value is false the clients panel is hidden and the workflow's client ticks are
            // never shown.
            SetAssociationsFromWorkflow();

            if (!canConfigureWorkflow)
            {
                btnCreateCopy.Visible = false;
                m_bReadOnly = true;
            }

            if (m_bReadOnly)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.YouDoNotHavePermissionToEditThisWorkflowItIsReadOnly, WorkflowProjectResource.Strings.ReadOnly);
                btnAccept.Visible = false;
                btnSave.Visible = false;
                btnCancel.Text = WorkflowProjectResource.Strings.Close;
                // Create Copy can only still be visible here when read-only came from a client
                // mismatch rather than missing permission; it takes the hidden Accept button's
                // place.
                btnCreateCopy.Location = btnAccept.Location;
                txtName.Enabled = false;
                btnCopyFrom.Enabled = false;
                chbxOrderTypes.Enabled = false;
                chbxBusSeg.Enabled = false;
                chbxClients.Enabled = false;
                chlbxOrderTypes.Enabled = false;
                chlbxBusSeg.Enabled = false;
                chlbxClients.Enabled = false;
                toolStripTasks.Enabled = false;
                btnClientsSelectNone.Enabled = false;
                btnOrdTypeSelectNone.Enabled = false;
                btnBusSegSelectNone.Enabled = false;
            }
            btnViewHistory.Visible = false;
            btnLegend.Text = WorkflowProjectResource.Strings.ShowLegend;
            splPnlDiagrams.Panel2Collapsed = true;
            workflowLegendControl1.Initialize(false);
            btnAssociations.Text = WorkflowProjectResource.Strings.HideAssociations;
            splitPnlMain.Panel2Collapsed = false;
            // Both start disabled and are enabled by the first change through DoWorkflowSetDirty.
            btnAccept.Enabled = false;
            btnSave.Enabled = false;
            // Built last so the diagram control receives the final m_bReadOnly value.
            SetWorkflowControl();
            m_bLoading = false;
        }

        #endregion

        #region Properties

        public Workflow Workflow
        {
            get { return m_oWorkflow; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Fills the task list control (iGridTasks)
        /// </summary>
        private void FillTaskList()
        {
            iGridTasks.SuspendLayout();
            iGridTasks.Rows.Clear();

            m_bCanCreateStartEng = true;

            foreach (Task oTask in m_alTasks)
            {
                // Tasks already placed in the diagram and tasks flagged JustForOneQuote are left
                // out. After a drag into the diagram, this refill is what removes the moved task
                // from the grid.
                if (!oTask.JustForOneQuote && m_oWorkflow.Tasks[oTask.TaskID] == null)
                {
                    iGRow newRow = iGridTasks.Rows.Add();
                    newRow.Cells["Name"].Value = oTask.Name;
                    newRow.Cells["Type"].Value = oTask.Type;
                    newRow.Tag = oTask;
                }

                // Checked for every task, including the ones not shown. A single
                // CustomProcessStart task anywhere blocks creating another through
                // btnAddTask_Click.
                if (oTask.Type == TaskTypes.CustomProcessStart)
                {
                    m_bCanCreateStartEng = false;
                }
            }

            iGridTasks.Sort();
            iGridTasks.Group();
        }

        /// <summary>
        /// Determines if the available clients are the same as the clients in the workflow
        /// </summary>
        private void CheckSameClients()
        {
            // Manufacturers always count as matching.
            m_bSameClients = true;

            if (!m_bManufacturer)
            {
                if (!m_oAppObj.AppConfig.WorkflowUseClients)
                {
                    m_bSameClients = true;
                }
                else if (m_oWorkflow.Clients.Count > m_alClients.Count)
                {
                    // More clients on the workflow than available means some cannot be shown, e.g.
                    // a workflow with 3 clients and a user with 2 becomes read-only.
                    m_bSameClients = false;
                }
                else
                {
                    // Any workflow client missing from the available set also counts as a
                    // mismatch.
                    foreach (Guid clientID in m_oWorkflow.Clients)
                    {
                        if (!m_alClients.ContainsKey(clientID))
                        {
                            m_bSameClients = false;
                            break;
                        }
                    }
                }
            }

            if (!m_bSameClients)
            {
                // A mismatch makes the whole dialog read-only, since the client list cannot
                // display the workflow's full set.
                m_bReadOnly = true;
            }
        }

        /// <summary>
        /// Sets the checked state of our associations from the workflow data
        /// </summary>
        private void SetAssociationsFromWorkflow()
        {
            if (m_oAppObj.AppConfig.WorkflowUseOrderTypes)
            {
                // An empty list is shown as the default. Ticking the default box checks every item
                // through chbxQuoteTypes_CheckedChanged.
                if (m_oWorkflow.OrderTypeDefault || m_oWorkflow.OrderTypes.Count == 0)
                {
                    chbxOrderTypes.Checked = true;
                }
                else
                {
                    foreach (Int32 nID in m_oWorkflow.OrderTypes)
                    {
                        int nIndex = -1;
                        // No break, so if two items share an ID the last one found is the one
                        // ticked.
                        foreach (object oObject in chlbxOrderTypes.Items)
                        {
                            if (((OrderType)oObject).ID == nID)
                            {
                                nIndex = chlbxOrderTypes.Items.IndexOf(oObject);
                            }
                        }
                        if (nIndex > -1)
                        {
                            chlbxOrderTypes.SetItemChecked(nIndex, true);
                        }
                    }
                }
            }
            else
            {
                chbxOrderTypes.Checked = true;
                // With order types unused the default box stays ticked, so SaveData always stores
                // the single 0 entry for this category.
                splitPnlOrderType.Visible = false;;
            }

            if (m_oAppObj.AppConfig.WorkflowUseBusinessSegments)
            {
                if (m_oWorkflow.BusinessSegmentDefault || m_oWorkflow.BusinessSegments.Count == 0)
                {
                    chbxBusSeg.Checked = true;
                }
                else
                {
                    foreach (Int32 nID in m_oWorkflow.BusinessSegments)
                    {
                        int nIndex = -1;
                        foreach (object oObject in chlbxBusSeg.Items)
                        {
                            if (((BusinessSegment)oObject).ID == nID)
                            {
                                nIndex = chlbxBusSeg.Items.IndexOf(oObject);
                            }
                        }
                        if (nIndex > -1)
                        {
                            chlbxBusSeg.SetItemChecked(nIndex, true);
                        }
                    }
                }
            }
            else
            {
                chbxBusSeg.Checked = true;
                splitPnlBusSeg.Visible = false;;
            }

            if (m_oAppObj.AppConfig.WorkflowUseClients)
            {
                if (m_bSameClients)
                {
                    if (m_oWorkflow.ClientDefault || m_oWorkflow.Clients.Count == 0)
                    {
                        chbxClients.Checked = true;
                    }
                    else
                    {
                        foreach (Guid clientID in m_oWorkflow.Clients)
                        {
                            if (m_alClients.ContainsKey(clientID))
                            {
                                string strClient = m_alClients[clientID];
                                // Items are matched by display text because chlbxClients is
                                // sorted, so its positions do not follow the dictionary order.
                                // IndexOf returns the first item with that text.
                                int nIndex = chlbxClients.Items.IndexOf(strClient);
                                if (nIndex > -1)
                                {
                                    chlbxClients.SetItemChecked(nIndex, true);
                                }
                            }
                        }
                    }
                }
                else
                {
                    splitPnlClients.Visible = false;
                }
            }
            else
            {
                chbxClients.Checked = true;
                splitPnlClients.Visible = false;
            }

            if (!m_oAppObj.AppConfig.WorkflowUseOrderTypes &&
                !m_oAppObj.AppConfig.WorkflowUseBusinessSegments &&
                !m_oAppObj.AppConfig.WorkflowUseClients)
            {
                // if all 3 are not being used, hide the all workflow associations
                splitPnlMain.Panel2Collapsed = true;

                // if user has no control over which workflow to use, hide the copy buttons
                btnCreateCopy.Visible = false;
                btnCopyFrom.Visible = false;
            }
        }

        /// <summary>
        /// Sets the workflow viewing control
        /// </summary>
        private void SetWorkflowControl()
        {
            workflowControl1 = new WorkflowDiagramControl(m_oWorkflow, m_oAppObj, m_bReadOnly);
            workflowControl1.WorkflowSetDirty += new EventHandler(DoWorkflowSetDirty);
            workflowControl1.TaskDeleted += new EventHandler<TaskEventArgs>(workflowControl1_TaskDeleted);
            // Drops the previous diagram when CopyWorkflow rebuilds it.
            pnlWorkflow.Controls.Clear();
            pnlWorkflow.Controls.Add(workflowControl1);
            workflowControl1.Dock = DockStyle.Fill;

            // A positive ParentID marks a workflow copied from another, which is shown by name.
            if (m_oWorkflow.ParentID > 0)
            {
                lblParentWorkflow.Visible = true;
                lblParentWorkflow.Text = string.Format(WorkflowProjectResource.Strings.CopiedFrom, m_oWorkflow.ParentName);
            }
            else
            {
                lblParentWorkflow.Visible = false;
            }
        }

        /// <summary>
        /// Saves the form data into the workflow
        /// </summary>
        /// <returns>result of attempt, true = success, false = failure</returns>
        private bool SaveData()
        {
            // Read-only counts as success so callers carry on; the workflow object is left exactly
            // as loaded.
            if (m_bReadOnly == true)
            {
                return true;
            }

            m_oWorkflow.Name = txtName.Text;

            m_oWorkflow.OrderTypeDefault = chbxOrderTypes.Checked;
            m_oWorkflow.OrderTypes.Clear();
            if (!m_oWorkflow.OrderTypeDefault)
            {
                foreach (object oObject in chlbxOrderTypes.CheckedItems)
                {
                    m_oWorkflow.OrderTypes.Add(((OrderType)oObject).ID);
                }
            }
            else
            {
                // With the default box ticked the list holds only the entry 0, not the individual
                // IDs, so the count check below still passes.
                m_oWorkflow.OrderTypes.Add(0);
            }

            m_oWorkflow.BusinessSegmentDefault = chbxBusSeg.Checked;
            m_oWorkflow.BusinessSegments.Clear();
            if (!m_oWorkflow.BusinessSegmentDefault)
            {
                foreach (object oObject in chlbxBusSeg.CheckedItems)
                {
                    m_oWorkflow.BusinessSegments.Add(((BusinessSegment)oObject).ID);
                }
            }
            else
            {
                m_oWorkflow.BusinessSegments.Add(0);
            }

            if (m_bSameClients)
            {
                m_oWorkflow.ClientDefault = chbxClients.Checked;
                m_oWorkflow.Clients.Clear();
                // A non-manufacturer always stores the individual ticked client IDs, even with the
                // default box ticked. Only a manufacturer with the default box ticked stores the
                // single Guid.Empty entry.
                if (!m_oWorkflow.ClientDefault || !m_bManufacturer)
                {
                    foreach (KeyValuePair<Guid, string> kvp in m_alClients)
                    {
                        // Ticked names are mapped back to IDs through m_alClients, so every client
                        // whose company text equals a ticked item is added.
                        if (chlbxClients.CheckedItems.Contains(kvp.Value))
                        {
                            m_oWorkflow.Clients.Add(kvp.Key);
                        }
                    }
                }
                else
                {
                    m_oWorkflow.Clients.Add(Guid.Empty);
                }
            }

            // Validation runs after the form values are copied, so a failed check still leaves
            // m_oWorkflow holding them.
            if (m_oWorkflow.Name.Length == 0)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.PleaseEnterAWorkflowName, WorkflowProjectResource.Strings.Warning);
                return false;
            }

            // Catches a category whose default box is clear and which has no item ticked, e.g.
            // after Select None.
            if (m_oWorkflow.OrderTypes.Count == 0 || m_oWorkflow.BusinessSegments.Count == 0 || m_oWorkflow.Clients.Count == 0)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.PleaseSelectAtLeastOneAssociationFromEachCategory, WorkflowProjectResource.Strings.Warning);
                return false;
            }

            // Check for association conflicts
            if (CheckAssociations != null)
            {
                List<WorkflowAssociation> conficts = new List<WorkflowAssociation>();
                // The handler returns true when it finds conflicts and fills the list; with no
                // subscriber the check is skipped.
                if (CheckAssociations(m_oWorkflow, ref conficts))
                {
                    DisplayAssociationsWarning(conficts);
                    return false;
                }
            }
            return true;
        }

        private void DisplayAssociationsWarning(List<WorkflowAssociation> conflicts)
        {
            System.Text.StringBuilder strErrorMsg = new System.Text.StringBuilder();
            List<string> names = new List<string>();

            foreach (WorkflowAssociation association in conflicts)
            {
                // Several conflicts can name the same workflow. Each name is listed once, in
                // first-seen order.
                if (!names.Contains(association.WorkflowName))
                {
                    names.Add(association.WorkflowName);
                }
            }

            strErrorMsg.AppendLine(WorkflowProjectResource.Strings.TheCurrentAssocitionsConflictWithTheFollowingWorkflowS);

            foreach (string name in names)
            {
                strErrorMsg.AppendLine(name);
            }

            ZALDETIABox.Show(strErrorMsg.ToString(), WorkflowProjectResource.Strings.EditWorkflow);
        }

        private void CopyWorkflow(Workflow oWorkflow)
        {
            if (oWorkflow != null)
            {
                // Cloned so edits here do not change the workflow picked in the management form.
                // m_oWorkflow is replaced by the clone, which takes its name and contents from the
                // copied workflow but keeps the ID of the workflow being edited.
                Workflow oNewWorkflow = (Workflow)oWorkflow.Clone();
                oNewWorkflow.WorkflowID = m_oWorkflow.WorkflowID;
                m_oWorkflow = oNewWorkflow;
                SetAssociationsFromWorkflow();
                SetWorkflowControl();
                // Raised explicitly because m_bLoading is false here and the copied configuration
                // has to be saved like any other change.
                DoWorkflowSetDirty(this, new EventArgs());
            }
        }

        #endregion

        #region Event Handling

        /// <summary>
        /// Handles clicking of the accept button
        /// </summary>
        /// <param name="sender">object sending the event</param>
        /// <param name="e"> EventArgs for this event</param>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Reset to None first. FormEditWorkflow_FormClosing reads None after calling this
            // handler as the sign that saving failed, and a value left from an earlier attempt
            // would let the form close unsaved.
            this.DialogResult = DialogResult.None;

            if (SaveData())
            {
                this.Cursor = Cursors.WaitCursor;
                if (m_bManufacturer)
                {
                    // The workflow is saved before its altered tasks, and each saved task takes
                    // the ID the server returns.
                    m_oWorkflow.WorkflowID = m_oAppObj.RemoteDataAccessSQL.SaveWorkflow(m_oWorkflow);
                    // while we are editing, check to see if any of our workflow tasks have been changed and save them if so
                    foreach (Task task in m_oWorkflow.Tasks.Where(task => task.Altered))
                    {
                        task.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(task);
                    }
                }
                else
                {
                    int nID = 0;
                    m_oAppObj.RemoteDataAccess.SaveWorkflow(m_oWorkflow, ref nID);
                    m_oWorkflow.WorkflowID = nID;
                    // while we are editing, check to see if any of our workflow tasks have been changed and save them if so
                    foreach (Task task in m_oWorkflow.Tasks.Where(task => task.Altered))
                    {
                        int nTaskID = 0;
                        m_oAppObj.RemoteDataAccess.SaveTask(task, ref nTaskID);
                        task.TaskID = nTaskID;
                    }
                }
                // Setting DialogResult closes the modal dialog once the handler returns. Clearing
                // m_bDirty keeps FormClosing from prompting again.
                this.DialogResult = DialogResult.OK;
                m_bDirty = false;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Creates a copy of the existing workflow as a new workflow
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCreateCopy_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.None;

            if (SaveData())
            {
                this.Cursor = Cursors.WaitCursor;

                // In read-only mode SaveData returns true without touching the workflow. Nothing
                // is persisted and the dialog closes with Yes for the caller to act on.
                if (!m_bReadOnly)
                {
                    if (m_bManufacturer)
                    {
                        m_oWorkflow.WorkflowID = m_oAppObj.RemoteDataAccessSQL.SaveWorkflow(m_oWorkflow);
                    }
                    else
                    {
                        int nID = 0;
                        m_oAppObj.RemoteDataAccess.SaveWorkflow(m_oWorkflow, ref nID);
                        m_oWorkflow.WorkflowID = nID;
                    }
                }

                // Yes rather than OK tells the caller a copy was requested.
                this.DialogResult = DialogResult.Yes;
                m_bDirty = false;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Handles clicking of the Save button
        /// </summary>
        /// <param name="sender">object sending the event</param>
        /// <param name="e"> EventArgs for this event</param>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (SaveData())
            {
                this.Cursor = Cursors.WaitCursor;
                if (m_bManufacturer)
                {
                    m_oWorkflow.WorkflowID = m_oAppObj.RemoteDataAccessSQL.SaveWorkflow(m_oWorkflow);
                    // while we are editing, check to see if any of our workflow tasks have been changed and save them if so
                    foreach (Task task in m_oWorkflow.Tasks.Where(task => task.Altered))
                    {
                        task.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(task);
                    }
                }
                else
                {
                    int nID = 0;
                    m_oAppObj.RemoteDataAccess.SaveWorkflow(m_oWorkflow, ref nID);
                    m_oWorkflow.WorkflowID = nID;
                    // while we are editing, check to see if any of our workflow tasks have been changed and save them if so
                    foreach (Task task in m_oWorkflow.Tasks.Where(task => task.Altered))
                    {
                        int nTaskID = 0;
                        m_oAppObj.RemoteDataAccess.SaveTask(task, ref nTaskID);
                        task.TaskID = nTaskID;
                    }
                }
                // The dialog stays open. Save and Accept stay disabled until the next change
                // re-enables them through DoWorkflowSetDirty.
                m_bDirty = false;
                // Disable the save and accept buttons
                btnSave.Enabled = false;
                btnAccept.Enabled = false;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Handles clicking of the view history button
        /// </summary>
        /// <param name="sender">object sending the event</param>
        /// <param name="e"> EventArgs for this event</param>
        private void btnViewHistory_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Handles clicking of the Copy From Button
        /// </summary>
        /// <param name="sender">object sending the event</param>
        /// <param name="e"> EventArgs for this event</param>
        private void btnCopyFrom_Click(object sender, EventArgs e)
        {
            // Only a notice; the management form opens whatever the user does with it.
            ZALDETIABox.Show(WorkflowProjectResource.Strings.CopyingFromAnExistingWorkflowWillOverwriteAnyCurrentWorkflowConfiguration, WorkflowProjectResource.Strings.CopyFromWorkflow);
            FormWorkflowManagement formWorkflow = new FormWorkflowManagement(m_oAppObj, true, m_oWorkflow.WorkflowID);
            formWorkflow.Icon = this.Icon;
            if (formWorkflow.ShowDialog() == DialogResult.OK)
            {
                Workflow oSelectedWorkflow = formWorkflow.SelectedWorkflow;
                CopyWorkflow(oSelectedWorkflow);
            }
        }

        /// <summary>
        /// Handles clicking of the show/hide legend button
        /// </summary>
        /// <param name="sender">the button that was clicked</param>
        /// <param name="e">EventArgs for this event</param>
        private void btnLegend_Click(object sender, EventArgs e)
        {
            if (splPnlDiagrams.Panel2Collapsed)
            {
                btnLegend.Text = WorkflowProjectResource.Strings.HideLegend;
                splPnlDiagrams.Panel2Collapsed = false;
            }
            else
            {
                btnLegend.Text = WorkflowProjectResource.Strings.ShowLegend;
                splPnlDiagrams.Panel2Collapsed = true;
            }            
        }

        /// <summary>
        /// Handles checking, and unchecking the Order of Order Types checkbox
        /// </summary>
        /// <param name="sender">object sending the event</param>
        /// <param name="e">EventArgs for this event</param>
        private void chbxQuoteTypes_CheckedChanged(object sender, EventArgs e)
        {
            if (chbxOrderTypes.Checked)
            {
                btnOrdTypeSelectNone.Enabled = false;
                chlbxOrderTypes.Enabled = false;
                // Ticking the default box checks every item and locks the list; unticking leaves
                // the items checked. Each SetItemChecked raises ItemCheck, which marks the form
                // dirty.
                for (int i = 0; i < chlbxOrderTypes.Items.Count; i++)
                {
                    chlbxOrderTypes.SetItemChecked(i, true);
                }
            }
            else
            {
                btnOrdTypeSelectNone.Enabled = true;
                chlbxOrderTypes.Enabled = true;
            }
            DoWorkflowSetDirty(this, new EventArgs());
        }

        /// <summary>
        /// Handles checking and unchecking of the Default 
        /// #BusinessSegmentText# checkbox
        /// </summary>
        /// <param name="sender">object invoking the event</param>
        /// <param name="e">EventArgs for this event</param>
        private void chbxBusSeg_CheckedChanged(object sender, EventArgs e)
        {
            if (chbxBusSeg.Checked)
            {
                btnBusSegSelectNone.Enabled = false;
                chlbxBusSeg.Enabled = false;
                for (int i = 0; i < chlbxBusSeg.Items.Count; i++)
                {
                    chlbxBusSeg.SetItemChecked(i, true);
                }
            }
            else
            {
                btnBusSegSelectNone.Enabled = true;
                chlbxBusSeg.Enabled = true;
            }
            DoWorkflowSetDirty(this, new EventArgs());
        }

        /// <summary>
        /// Handles checking and unchecking of the Default "client" checkbox
        /// </summary>
        /// <param name="sender">object invoking the event</param>
        /// <param name="e">EventArgs for this event</param>
        private void chbxClients_CheckedChanged(object sender, EventArgs e)
        {
            if (chbxClients.Checked)
            {
                chlbxClients.Enabled = false;
                btnClientsSelectNone.Enabled = false;
                for (int i = 0; i < chlbxClients.Items.Count; i++)
                {
                    chlbxClients.SetItemChecked(i, true);
                }
            }
            else
            {
                chlbxClients.Enabled = true;
                btnClientsSelectNone.Enabled = true;
            }
            DoWorkflowSetDirty(this, new EventArgs());
        }

        /// <summary>
        /// Handles clicking of the Client button to unselect all items in the list.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSelectNone_Click(object sender, EventArgs e)
        { 
            // Each cleared item raises ItemCheck, which marks the form dirty through
            // AssociationChecked.
            for (int i = 0; i < chlbxClients.Items.Count; i++)
            {
                chlbxClients.SetItemChecked(i, false);
            }
        }

        /// <summary>
        /// Handles clicking of the Bus. Segment button to unselect all items in the list.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnBusSegSelectNone_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < chlbxBusSeg.Items.Count; i++)
            {
                chlbxBusSeg.SetItemChecked(i, false);
            }
        }

        /// <summary>
        /// Handles clicking of the Qt Types button to unselect all items in the list.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOrdTypeSelectNone_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < chlbxOrderTypes.Items.Count; i++)
            {
                chlbxOrderTypes.SetItemChecked(i, false);
            }
        }

        /// <summary>
        /// Handles iGrid selection changed event, enabling/disabling the edit controls
        /// </summary>
        /// <param name="sender">object raising this event</param>
        /// <param name="e">EventArgs for this event</param>
        private void iGridTasks_SelectionChanged(object sender, EventArgs e)
        {
            // Disable menu items
            btnEditTask.Enabled = false;
            btnDeleteTask.Enabled = false;

            // Group rows have no Tag. Edit and delete need exactly one real task row.
            if (iGridTasks.SelectedRows.Count == 1 && iGridTasks.SelectedRows[0].Tag != null)
            {
                btnEditTask.Enabled = true;
                btnDeleteTask.Enabled = true;
            }
        }

        
        /// <summary>
        /// Handles double clicking of grid, opening the selected task for editing
        /// </summary>
        /// <param name="sender">object raising this event</param>
        /// <param name="e">EventArgs for this event</param>
        private void iGridTasks_DoubleClick(object sender, EventArgs e)
        {
            // Also serves as the Click handler of btnEditTask.
            if (iGridTasks.SelectedRows.Count == 1 && iGridTasks.SelectedRows[0].Tag != null && m_bReadOnly != true)
            {
                // A double click landing within 100 ms of a group expand or collapse is treated as
                // part of that click, not as a request to open the task.
                if ((DateTime.Now.Subtract(m_dtLastCollapse)).TotalMilliseconds > 100)
                {
                    Task oTask = (Task)iGridTasks.SelectedRows[0].Tag;
                    int nCountTasksWithTaskID = 0;
                    bool bInvalidTask = false;
                    if (m_bManufacturer)
                    {
                        nCountTasksWithTaskID = m_oAppObj.RemoteDataAccessSQL.GetCountTasksWithTaskID(oTask.TaskID);
                    }
                    else
                    {
                        m_oAppObj.RemoteDataAccess.GetCountTasksWithTaskID(oTask.TaskID, ref nCountTasksWithTaskID);
                    }

                    // A task already in this workflow, or counted by the server as in use, still
                    // opens, but with bInvalidTask set.
                    if (m_oWorkflow.Tasks[oTask.TaskID] != null || nCountTasksWithTaskID > 0)
                    {
                        ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskCannotBeEditedBecauseItIsAssociatedWith + "\n" +
                            WorkflowProjectResource.Strings.ActiveWorkflowsOrPendingQuotes + "\n" +
                            WorkflowProjectResource.Strings.HintSaveYourWorkflowAndTryAgain, WorkflowProjectResource.Strings.EditTask);
                        bInvalidTask = true;
                    }
                    FormEditTask formTask = new FormEditTask(oTask, false, bInvalidTask, false, m_bEnableCustomProcessWF);
                    formTask.Icon = this.Icon;

                    if (formTask.ShowDialog() == DialogResult.OK)
                    {
                        oTask = formTask.Task;
                        if (m_bManufacturer)
                        {
                            oTask.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(oTask);
                        }
                        else
                        {
                            int nTaskID = 0;
                            m_oAppObj.RemoteDataAccess.SaveTask(oTask, ref nTaskID);
                            oTask.TaskID = nTaskID;
                        }

                        FillTaskList();
                    }
                }
            }
        }

        
        /// <summary>
        /// Handles start drag cell for grid to start dragging code to other lists
        /// </summary>
        /// <param name="sender">The control raising this event</param>
        /// <param name="e">TenTec.Windows.iGridLib.iGStartDragCellEventArgs for this 
        /// event</param>
        private void iGridTasks_StartDragCell(object sender, iGStartDragCellEventArgs e)
        {
            if (iGridTasks.SelectedRows.Count > 0)
            {
                TaskList oTasks = new TaskList();
                
                foreach (iGRow dgRow in iGridTasks.SelectedRows)
                {
                    Task oTask = (Task)dgRow.Tag;

                    if (oTask != null)
                    {
                        oTasks.Add(oTask);
                    }
                }


                if (oTasks.Count > 0)
                {
                    // DoDragDrop blocks until the drop ends. Only a Move result means the diagram
                    // took the tasks, and the refill then hides them.
                    if (this.DoDragDrop(oTasks, DragDropEffects.All) == DragDropEffects.Move)
                    {
                        FillTaskList();
                    }
                }
            }
        }

        /// <summary>
        /// Handles removing of the line number added to group rows
        /// </summary>
        /// <param name="sender">object raising this event</param>
        /// <param name="e">iGAfterAutoGroupRowCreatedEventArgs for this event</param>
        private void iGridTasks_AfterAutoGroupRowCreated(object sender, iGAfterAutoGroupRowCreatedEventArgs e)
        {
            iGCell cell = iGridTasks.RowTextCol.Cells[e.AutoGroupRowIndex];
            string input = (string)cell.Value;
            // Keeps only the text after the first colon, e.g. "Type: Review" becomes " Review",
            // leading space included. With no colon IndexOf returns -1, so Substring(0) keeps the
            // whole text.
            cell.Value = input.Substring(input.IndexOf(':') + 1);
        }
        
        /// <summary>
        /// Handles setting time of last collapse to prevent grid double
        /// click from counting against an open task
        /// </summary>
        /// <param name="sender">the sender of this event</param>
        /// <param name="e">an iGAfterRowStateChangedEventArgs for this event</param>
        private void iGridTasks_AfterRowStateChanged(object sender, iGAfterRowStateChangedEventArgs e)
        {
            // Any row state change, expand or collapse, restarts the 100 ms window checked in
            // iGridTasks_DoubleClick.
            m_dtLastCollapse = DateTime.Now;
        }

        /// <summary>
        /// Handles clicking of the add item to the grid
        /// </summary>
        /// <param name="sender">object raising this event</param>
        /// <param name="e">EventArgs for this event</param>
        private void btnAddTask_Click(object sender, EventArgs e)
        {
            // The start-task type is offered only when the configuration allows it and no
            // CustomProcessStart task exists.
            FormEditTask formTask = new FormEditTask(false, (m_bEnableCustomProcessWF && m_bCanCreateStartEng));
            formTask.Icon = this.Icon;

            if (formTask.ShowDialog() == DialogResult.OK)
            {
                Task oNewTask = formTask.Task;

                if (m_bManufacturer)
                {
                    oNewTask.TaskID = m_oAppObj.RemoteDataAccessSQL.SaveTask(oNewTask);
                }
                else
                {
                    int nTaskID = 0;
                    m_oAppObj.RemoteDataAccess.SaveTask(oNewTask, ref nTaskID);
                    oNewTask.TaskID = nTaskID;
                }

                // Added after the save so the list entry carries the server-assigned ID.
                m_alTasks.Add(oNewTask);

                FillTaskList();
            }
        }

        /// <summary>
        /// Handles clicking of deleting a task button
        /// </summary>
        /// <param name="sender">object raising this event</param>
        /// <param name="e">EventArgs for this event</param>
        private void btnDeleteTask_Click(object sender, EventArgs e)
        {
            if (iGridTasks.SelectedRows.Count == 1 && iGridTasks.SelectedRows[0].Tag != null && m_bReadOnly != true)
            {
                Task oTask = (Task)iGridTasks.SelectedRows[0].Tag;
                int nCountTasksWithTaskID = 0;

                if(m_bManufacturer)
                {
                    nCountTasksWithTaskID = m_oAppObj.RemoteDataAccessSQL.GetCountTasksWithTaskID(oTask.TaskID);
                }
                else
                {
                    m_oAppObj.RemoteDataAccess.GetCountTasksWithTaskID(oTask.TaskID, ref nCountTasksWithTaskID);
                }

                if (m_oWorkflow.Tasks[oTask.TaskID] != null || nCountTasksWithTaskID > 0)
                {
                    ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskCannotBeDeletedBecauseItIsAssociatedWith + "\n" +
                        WorkflowProjectResource.Strings.ActiveWorkflowsOrPendingQuotes, WorkflowProjectResource.Strings.EditTask);
                    return;
                }
                
                if (ZALDETIABox.Show(WorkflowProjectResource.Strings.AreYouSureYouWantToDeleteThisTask, WorkflowProjectResource.Strings.DeleteTask, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    if(m_bManufacturer)
                    {
                        m_oAppObj.RemoteDataAccessSQL.DeleteTask(oTask.TaskID);
                    }
                    else
                    {
                        m_oAppObj.RemoteDataAccess.DeleteTask(oTask.TaskID);
                    }

                    // The grid row and list entry are removed directly instead of refilling the
                    // grid.
                    iGridTasks.Rows.RemoveAt(iGridTasks.SelectedRows[0].Index);
                    m_alTasks.Remove(oTask);
                }
            }
        }

        

        /// <summary>
        /// Handles clicking of the show/hide assocations button
        /// </summary>
        /// <param name="sender">the button that was clicked</param>
        /// <param name="e">EventArgs for this event</param>
        private void btnAssociations_Click(object sender, EventArgs e)
        {
            if (splitPnlMain.Panel2Collapsed)
            {
                splitPnlMain.Panel2Collapsed = false;
                btnAssociations.Text = WorkflowProjectResource.Strings.HideAssociations;
            }
            else
            {
                splitPnlMain.Panel2Collapsed = true;
                btnAssociations.Text = WorkflowProjectResource.Strings.ShowAssociations;
            }
        }

        /// <summary>
        /// Handles when the workflow has been changed by one of the diagram icons
        /// </summary>
        /// <param name="sender">object raising this event</param>
        /// <param name="e">EventArgs for this event</param>
        private void DoWorkflowSetDirty(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                // mark the form so the user is prompted to save the changes if they escape out
                m_bDirty = true;
                // Enable the save and accept buttons
                btnAccept.Enabled = true;
                btnSave.Enabled = true;
            }
        }

        /// <summary>
        /// Checks if any of the associations have been changed
        /// </summary>
        /// <param name="sender">The object raising this event</param>
        /// <param name="e">ItemCheckEventArgs for this event</param>
        private void AssociationChecked(object sender, ItemCheckEventArgs e)
        {
            // ItemCheck is raised before the item's checked state changes.
            DoWorkflowSetDirty(sender, e);
        }

        /// <summary>
        /// Handles refreshing the task list when a task is deleted in the diagram.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void workflowControl1_TaskDeleted(object sender, TaskEventArgs e)
        {
            // A task removed from the diagram is no longer in the workflow, so the refill brings
            // it back to the grid.
            FillTaskList();
        }

        /// <summary>
        /// Prevents closing when there is data to save
        /// </summary>
        /// <param name="sender">The object raising this event</param>
        /// <param name="e">FormClosingEventArgs for this event</param>
        private void FormEditWorkflow_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (m_bDirty)
            {
                DialogResult dlgResult = ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisWorkflowHasBeenModifiedWouldYouLikeToSaveYourChanges, WorkflowProjectResource.Strings.EditWorkflow, MessageBoxButtons.YesNoCancel);
                // Yes saves and closes, No closes and discards the edits, and Cancel keeps the
                // dialog open.
                if (dlgResult != DialogResult.Cancel)
                {
                    if (dlgResult == DialogResult.Yes)
                    {
                        btnAccept_Click(sender, e);
                        // btnAccept_Click leaves DialogResult at None when SaveData rejects the
                        // input. In that case the close is cancelled so the user can correct the
                        // form; a successful save sets OK and the close goes ahead.
                        if (this.DialogResult == DialogResult.None)
                        {
                            e.Cancel = true;
                        }
                    }
                }
                else
                {
                    e.Cancel = true;
                }
            }
        }

        #endregion
    }
}
