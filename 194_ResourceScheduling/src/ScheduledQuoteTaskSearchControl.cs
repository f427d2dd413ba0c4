/*
 * Searches scheduled quote tasks by status, client name or ID, service type and an optional
 * appointment date range, and shows the results in a grid. The grid offers confirmation, a details
 * dialog and drag-out of a task. Initialize must run before any handler, because every
 * data-access, configuration and security field is set there. One DataTable stays bound to the
 * grid and is refilled in place on each search. The workflow group list built in Initialize
 * decides which loaded rows a non-admin user keeps. The Standard and Confirmation view menu items
 * switch between two sets of grid columns.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ResourceSchedulingClassLibrary;


namespace ResourceScheduling
{
    public partial class ScheduledQuoteTaskSearchControl : UserControl
    {
        IResourceSchedulingDataAccess m_oSchedulingDA;
        IDataAccess m_oAppDA;
        ResourceSchedulingConfiguration m_oSchedulingConfig;
        /// <summary>
        /// The single table bound to the grid; searches refill this instance rather than replacing
        /// it, so the grid binding set up in Initialize stays valid.
        /// </summary>
        DataTable m_dtSearchResults;
        List<KeyValuePair<int, string>> m_alTaskStatuses;
        /// <summary>
        /// Workflow group IDs whose security setting the current user passes; stays empty for
        /// workflow admins because the loop that fills it is skipped for them.
        /// </summary>
        List<int> m_alMyGroupIds;
        /// <summary>
        /// Area around the last mouse-down point that the pointer must leave before a drag starts;
        /// Rectangle.Empty means no drag is armed.
        /// </summary>
        Rectangle m_dragBoxFromMouseDown;
        int m_iRowIndexFromMouseDown;
        /// <summary>
        /// Set once in Initialize; when true, search results are not filtered by workflow group.
        /// </summary>
        bool m_bWFAdminUser;
        clsApplicationObject m_oAppObject;
        AProgrammingPoints m_oProgrammingPoints;

        public ScheduledQuoteTaskSearchControl()
        {
            InitializeComponent();
        }

        #region Public Members
        /// <summary>
        /// Stores the collaborators, fills the filter dropdowns, builds the grid columns and works
        /// out the user's workflow rights. ConfigureGridColumns adds columns on every run, so the
        /// column set assumes this method runs once.
        /// </summary>
        public void Initialize(IResourceSchedulingDataAccess schedulingDataAccess, IDataAccess appDA, ResourceSchedulingConfiguration schedulingConfig, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            m_oSchedulingDA = schedulingDataAccess;
            m_oAppDA = appDA;
            m_oSchedulingConfig = schedulingConfig;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            m_dtSearchResults = new DataTable();
            DataTable dtClients = new DataTable();
            dgvSearchResults.AlternatingRowsDefaultCellStyle.BackColor = m_oSchedulingConfig.AlternateRowColor;

            // Both client dropdowns are bound to this same table, so under one BindingContext they
            // share a position: picking a client name also moves the client ID dropdown to that
            // row's ID, and the reverse.
            dtClients = m_oSchedulingDA.GetClientsForScheduledQuoteTasks();

            //Inserting All Lines into the list of Clients
            DataRow allRow = dtClients.NewRow();
            // The "All" row is inserted at index 0 so it is the first entry; the search maps the
            // text "All" to a null filter.
            allRow["ClientName"] = "All";
            allRow["IntegrationID"] = "All";
            dtClients.Rows.InsertAt(allRow, 0);

            //Assigning Clients List to dropdown
            cboClientName.DisplayMember = "ClientName";
            cboClientName.ValueMember = "ClientName";
            cboClientName.Text = "All";
            cboClientName.DataSource = dtClients;

            cboClientID.DisplayMember = "IntegrationID";
            cboClientID.ValueMember = "IntegrationID";
            cboClientID.Text = "All";
            cboClientID.DataSource = dtClients;

            //Default Task Status Values and assigning to dropdown
            m_alTaskStatuses = new List<KeyValuePair<int, string>>();
            // Display order comes from list order, not key order: Overdue (key 5) is listed before
            // Dismissed (3). Key -1 stands for All, and each key is cast to QuoteTaskStatuses when
            // searching.
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(-1, "All"));
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(0, "Inactive"));
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(1, "Incomplete"));
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(2, "Complete"));
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(5, "Overdue"));
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(3, "Dismissed"));
            m_alTaskStatuses.Add(new KeyValuePair<int, string>(4, "Unreachable"));
            cboTaskStatus.DisplayMember = "Value";
            cboTaskStatus.ValueMember = "Key";
            cboTaskStatus.DataSource = m_alTaskStatuses;
            cboTaskStatus.SelectedIndex = 0;

            //Default Service Type Values and assigning to dropdown
            List<KeyValuePair<int, string>> taskType = new List<KeyValuePair<int, string>>();
            // Install, Held Items and Return are listed only when their configuration flags are
            // set; each key is cast to AppointmentType when searching.
            taskType.Add(new KeyValuePair<int, string>(-1, "All"));
            taskType.Add(new KeyValuePair<int, string>(0, "Ad-Hoc"));
            taskType.Add(new KeyValuePair<int, string>(2, "Service"));
            if (m_oSchedulingConfig.ShowInstallLines) taskType.Add(new KeyValuePair<int, string>(1, "Install"));
            if (m_oSchedulingConfig.RetentionEnabled) taskType.Add(new KeyValuePair<int, string>(5, "Held Items"));
            if (m_oSchedulingConfig.ReturnsAvailable) taskType.Add(new KeyValuePair<int, string>(4, "Return"));
            taskType.Add(new KeyValuePair<int, string>(3, "Renovation"));
            taskType.Add(new KeyValuePair<int, string>(6, "Site Measurement"));
            cboServiceType.DisplayMember = "Value";
            cboServiceType.ValueMember = "Key";
            cboServiceType.DataSource = new BindingSource(taskType, null);

            // With auto-generation off, only the columns added by ConfigureGridColumns appear,
            // even though the result table may carry more fields.
            dgvSearchResults.AutoGenerateColumns = false;
            dgvSearchResults.DataSource = m_dtSearchResults;
            ConfigureGridColumns();
            // When the confirmation process is off, both Confirm entries and the view switcher are
            // hidden; the Confirmation view columns then stay in their initial state.
            if (!m_oSchedulingConfig.ConfirmationProcess)
            {
                tsbtnConfirm.Visible = false;
                tsmnuConfirm.Visible = false;
                tsDDView.Visible = false;
            }
            // Stays disabled until the selection handler sees exactly one selected row.
            tsbtnEditServiceDetails.Enabled = false;

            #region Workflow General Security
            // A non-admin user gains each group whose SecuritySetting passes ValidateSecurity; a
            // user who passes none ends up with an empty list, and the search button refuses to
            // run.
            WorkflowGroupList groups = m_oAppDA.GetAllWorkflowGroups();
            m_alMyGroupIds = new List<int>();
            m_bWFAdminUser = m_oAppObject.User.ValidateSecurity("WorkflowAdmin");
            if (!m_bWFAdminUser)
            {
                foreach (WorkflowGroup grp in groups)
                {
                    if (m_oAppObject.User.ValidateSecurity(grp.SecuritySetting))
                    {
                        m_alMyGroupIds.Add(grp.GroupID);
                    }
                }
            }
            #endregion
        }

        /// <summary>
        /// Scans the grid rows in order and selects the first whose TaskID matches, making its
        /// first cell current so the grid moves to it. If no row matches, the selection is left as
        /// it was.
        /// </summary>
        public void SelectServiceLine(int taskID)
        {
            foreach (DataGridViewRow row in dgvSearchResults.Rows)
            {
                if (taskID == ((int)row.Cells["TaskID"].Value))
                {
                    row.Selected = true;
                    dgvSearchResults.CurrentCell = row.Cells[0];
                    break;
                }
            }
        }

        /// <summary>
        /// Shows the red stale-results label only when the grid has rows; the next search hides it
        /// again.
        /// </summary>
        public void FlagResultsAsDirty()
        {
            if (dgvSearchResults.Rows.Count > 0)
            {
                lblResultsDirty.Visible = true;
            }
        }
        #endregion

        #region Private Methods
        private void btnSearch_Click(object sender, EventArgs e)
        {
            // Without the admin flag and with no groups, every loaded row would be removed by the
            // filter below, so the search is skipped and a message is shown instead.
            if ((!m_bWFAdminUser) && (m_alMyGroupIds.Count == 0))
            {
                ZALDETIABox.Show(ResourceSchedulingResource.Strings.YouDoNotHaveAccessToAnyWorkflowTasks, ResourceSchedulingResource.Strings.InvalidSecurity);
                return;
            }
            this.Cursor = Cursors.WaitCursor;
            lblResultsDirty.Visible = false;
            AppointmentSearchFilter asf = new AppointmentSearchFilter();
            asf.QuoteTaskStatus = (QuoteTaskStatuses)cboTaskStatus.SelectedValue;
            // The dropdown text "All" becomes null, which leaves that filter unset.
            asf.ClientName = (cboClientName.Text == "All") ? null : cboClientName.Text;
            asf.ClientIntegration = (cboClientID.Text == "All") ? null : cboClientID.Text;
            asf.AppointmentType = (AppointmentType)cboServiceType.SelectedValue;
            // A date bound applies only when its checkbox is ticked; .Date drops the time part, so
            // 14:30 on a given day becomes midnight of that day.
            if (dtpAppointmentDateFrom.Checked)
            {
                asf.AppointmentFrom = (DateTime?)(dtpAppointmentDateFrom.Value.Date);
            }
            else
            {
                asf.AppointmentFrom = null;
            }

            if (dtpAppointmentDateTo.Checked)
            {
                asf.AppointmentTo = (DateTime?)(dtpAppointmentDateTo.Value.Date);
            }
            else
            {
                asf.AppointmentTo = null;
            }
            
            //Set filters on results
            if(!m_oAppObject.User.Manufacturer) asf.UserID = m_oAppObject.User.UserID;

            asf.UserContext = (int)m_oAppObject.User.UserContext;
            //get incase was previously in list set to find
            int selectTaskID = -1;
            if (dgvSearchResults.SelectedRows.Count > 0)
            {
                selectTaskID = (int)dgvSearchResults.SelectedRows[0].Cells["TaskID"].Value;

            }
            // BeginLoadData suspends notifications and constraints while the table is cleared and
            // refilled from a reader over the returned table; EndLoadData turns them back on.
            m_dtSearchResults.BeginLoadData();
            m_dtSearchResults.Clear();
            m_dtSearchResults.Load(m_oSchedulingDA.GetQuoteTaskSearchResults(asf).CreateDataReader());
            m_dtSearchResults.EndLoadData();

            // if not workflow admin then must security check workflow tasks results
            if(!m_bWFAdminUser)
            {
                // The loop runs backwards so RemoveAt does not shift rows it has yet to visit.
                // With rows 0 to 3, removing row 3 and then row 2 leaves 0 and 1 at their indexes.
                // Rows with a null WorkflowGroupID are removed as well, so a non-admin sees only
                // workflow tasks from their own groups.
                for (int ii = m_dtSearchResults.Rows.Count - 1; ii >= 0; ii--)
                {
                    if ((m_dtSearchResults.Rows[ii]["WorkflowGroupID"] == DBNull.Value) || (!m_alMyGroupIds.Contains(Convert.ToInt32(m_dtSearchResults.Rows[ii]["WorkflowGroupID"]))))
                    {
                        //not a wf task or is a wf task i don't have rights to- so delete
                        m_dtSearchResults.Rows.RemoveAt(ii);
                    }
                }
            }

            // If the saved task was filtered out or no longer exists, SelectServiceLine finds no
            // row and nothing is selected.
            if (selectTaskID > -1)
            {
                SelectServiceLine(selectTaskID);

            }
            this.Cursor = Cursors.Default;
        }

        private void tsbtnConfirm_Click(object sender, EventArgs e)
        {
            ConfirmQuotes();
        }

        private void tsbtnEditServiceDetails_Click(object sender, EventArgs e)
        {
            // The toolbar button requires exactly one selected row, while the context-menu Edit
            // item calls ShowDetails directly, and that opens the first selected row.
            if (dgvSearchResults.SelectedRows != null && dgvSearchResults.SelectedRows.Count == 1)
            {
                ShowDetails();
            }
            else
            {
                MessageBox.Show
                    (ResourceSchedulingResource.Strings.OnlyOneRecordCanBeEditedAtATime, ResourceSchedulingResource.Strings.ServiceDetails,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        /// <summary>
        /// The two view items are kept opposite: clicking the checked Standard item unchecks it and
        /// checks Confirmation, so every click on either item switches the view.
        /// </summary>
        private void tsmnuStandardView_Click(object sender, EventArgs e)
        {
            tsmnuStandardView.Checked = !tsmnuStandardView.Checked;
            tsmnuConfirmationView.Checked = !tsmnuStandardView.Checked;
            ShowHideColumnsBasedOnView();
        }

        private void tsmnuConfirmationView_Click(object sender, EventArgs e)
        {
            tsmnuConfirmationView.Checked = !tsmnuConfirmationView.Checked;
            tsmnuStandardView.Checked = !tsmnuConfirmationView.Checked;
            ShowHideColumnsBasedOnView();
        }

        private void editDetailsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ShowDetails();
        }

        private void tsmnuConfirm_Click(object sender, EventArgs e)
        {
            ConfirmQuotes();
        }

        /// <summary>
        /// Replaces the Rush cell value with an image: a byte equal to 1 shows the rush icon, and
        /// any other value, including DBNull or a non-byte, shows the blank image.
        /// </summary>
        private void dgvSearchResults_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex == dgvSearchResults.Columns["Rush"].Index)
            {
                if (e.Value is byte && (byte)e.Value == 1)
                {
                    e.Value = Properties.Resources.XpRushSmall;
                }
                else
                {
                    e.Value = Properties.Resources.Blank;
                }
            }
        }

        /// <summary>
        /// A left double-click opens the details dialog. A right-click on a cell (header row and
        /// header column excluded) makes that cell current and opens the context menu. The cell's
        /// display location is offset by e.Location, which is relative to the cell, to get the
        /// cursor point in grid coordinates.
        /// </summary>
        private void dgvSearchResults_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                if (e.Button == MouseButtons.Left && e.Clicks == 2)
                {
                    ShowDetails();
                }
                else if (e.Button == MouseButtons.Right && e.ColumnIndex >= 0)
                {
                    // Select the clicked cell and show the context menu at the mouse position
                    dgvSearchResults.Select();
                    dgvSearchResults.CurrentCell = dgvSearchResults.Rows[e.RowIndex].Cells[e.ColumnIndex];
                    Point menuLocation = dgvSearchResults.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, true).Location;
                    menuLocation.Offset(e.Location);
                    cmsServiceLines.Show(dgvSearchResults, menuLocation);
                }
            }
        }

        /// <summary>
        /// Every drag over the grid is shown as a move.
        /// </summary>
        private void dgvSearchResults_DragOver(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Move;
        }

        /// <summary>
        /// Arms a drag only when the press lands on a row. The box is SystemInformation.DragSize
        /// centered on the press: a 4x4 drag size at (100,50) gives a rectangle at (98,48) sized
        /// 4x4.
        /// </summary>
        private void dgvSearchResults_MouseDown(object sender, MouseEventArgs e)
        {
            //Get the index of the item the mouse is below.
            m_iRowIndexFromMouseDown = dgvSearchResults.HitTest(e.X, e.Y).RowIndex;
            if (m_iRowIndexFromMouseDown != -1)
            {
                // Remember the point where the mouse down occurred.
                // The DragSize indicates the size that the mouse can move
                // before a drag event should be started.                
                Size dragSize = SystemInformation.DragSize;

                // Create a rectangle using the DragSize, with the mouse position being
                // at the center of the rectangle.
                m_dragBoxFromMouseDown = new Rectangle(new Point(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2)), dragSize);
            }
            else
                // Reset the rectangle if the mouse is not over a row in the grid.
                m_dragBoxFromMouseDown = Rectangle.Empty;
        }

        /// <summary>
        /// A drag starts only while the left button is held and the pointer has left the armed box.
        /// The drag data is the full ServiceInformation for the first selected row, fetched from
        /// the data access layer at that moment.
        /// </summary>
        private void dgvSearchResults_MouseMove(object sender, MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                // If the mouse moves outside the rectangle, start the drag.
                if (m_dragBoxFromMouseDown != Rectangle.Empty &&
                    !m_dragBoxFromMouseDown.Contains(e.X, e.Y))
                {
                    ServiceInformation service = m_oSchedulingDA.GetScheduledTaskQuoteDetails((int)dgvSearchResults.SelectedRows[0].Cells["TaskID"].Value, (int)m_oAppObject.User.UserContext);
                    DragDropEffects dropEffect = dgvSearchResults.DoDragDrop(service, DragDropEffects.Move);
                }
            }
        }

        /// <summary>
        /// Example of the rule below: with selected rows whose NeedsConfirmation is true, DBNull
        /// and false, the first two leave Confirm enabled and the third disables it. Edit is
        /// enabled for exactly one selected row, and an empty selection disables all three actions.
        /// </summary>
        private void dgvSearchResults_SelectionChanged(object sender, EventArgs e)
        {
            if (dgvSearchResults.SelectedRows != null && dgvSearchResults.SelectedRows.Count > 0)
            {
                if (dgvSearchResults.Columns.Contains("NeedsConfirmation"))
                {
                    // Confirm stays enabled only if no selected row has NeedsConfirmation set to
                    // false. A row whose value is null or DBNull does not disable it.
                    for (int ii = 0; ii < dgvSearchResults.SelectedRows.Count; ii++)
                    {
                        if (dgvSearchResults.SelectedRows[ii].Cells["NeedsConfirmation"].Value != null && dgvSearchResults.SelectedRows[ii].Cells["NeedsConfirmation"].Value != DBNull.Value && !(bool)dgvSearchResults.SelectedRows[ii].Cells["NeedsConfirmation"].Value)
                        {
                            tsbtnConfirm.Enabled = false;
                            tsmnuConfirm.Enabled = false;
                            break;
                        }
                        tsbtnConfirm.Enabled = true;
                        tsmnuConfirm.Enabled = true;
                    }
                }
                if (dgvSearchResults.SelectedRows.Count == 1)
                {
                    tsbtnEditServiceDetails.Enabled = true;
                }
                else
                {
                    tsbtnEditServiceDetails.Enabled = false;
                }
            }
            else
            {
                tsbtnEditServiceDetails.Enabled = false;
                tsbtnConfirm.Enabled = false;
                tsmnuConfirm.Enabled = false;
            }
        }

        /// <summary>
        /// NeedsConfirmation, QuoteID and TaskID are always added but hidden, because selection,
        /// confirmation, reselection and drag read them by name. Touch-time and held-item columns
        /// exist only when their configuration flags are set. Initial visibility follows whichever
        /// view item is checked.
        /// </summary>
        private void ConfigureGridColumns()
        {
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeImageColumn("Rush", "Rush", true));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("QuoteNumber", "Quote #", true));
            dgvSearchResults.Columns.Add(new DataGridViewEnumLookupColumn<ZALDETIA.CommonLibrary.Quotation.QuoteStatus>("Status", "Quote Status"));
            dgvSearchResults.Columns.Add(new DataGridViewEnumLookupColumn<AppointmentType>("ServiceType", "Service"));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ClientName", "Client", true));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ClientIntegrationID", "ClientID", true));
            if (m_oSchedulingConfig.ShowTouchTimes)
            {
                dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("MaxCrew", "Crew Size", tsmnuStandardView.Checked));
                dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("MaxSkill", "Skill Lvl", tsmnuStandardView.Checked));
                dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("TouchTime", "TouchTime", tsmnuStandardView.Checked));
            }
            if (m_oSchedulingConfig.RetentionEnabled)
            {
                dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("UnscheduledHeldItems", "Held Items", tsmnuStandardView.Checked));
            }
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ScheduledTime", "Scheduled", tsmnuStandardView.Checked));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("CompletedTime", "Completed", tsmnuStandardView.Checked));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShipDate", "Plan Ship Date", tsmnuStandardView.Checked));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("HasPurchasedParts", "Purchased Parts?", (tsmnuStandardView.Checked && m_oSchedulingConfig.ShowPurchasedPartsColumn)));

            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("NeedsConfirmation", "NeedsConfirmation", false));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("QuoteID", "QuoteID", false));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("TaskID", "TaskID", false));

            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ContactName", "Contact Name", tsmnuConfirmationView.Checked));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ContactPhone", "Contact Phone", tsmnuConfirmationView.Checked));
            dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ContactFax", "Contact Fax", tsmnuConfirmationView.Checked));
        }

        /// <summary>
        /// Repeats the visibility rules from ConfigureGridColumns. It checks the same configuration
        /// flags before indexing optional columns by name, since columns that were never added
        /// cannot be found by name.
        /// </summary>
        private void ShowHideColumnsBasedOnView()
        {
            if (m_oSchedulingConfig.ShowTouchTimes)
            {
                dgvSearchResults.Columns["MaxCrew"].Visible = tsmnuStandardView.Checked;
                dgvSearchResults.Columns["MaxSkill"].Visible = tsmnuStandardView.Checked;
                dgvSearchResults.Columns["TouchTime"].Visible = tsmnuStandardView.Checked;
            }
            if (m_oSchedulingConfig.RetentionEnabled)
            {
                dgvSearchResults.Columns["UnscheduledHeldItems"].Visible = tsmnuStandardView.Checked;
            }
            dgvSearchResults.Columns["ScheduledTime"].Visible = tsmnuStandardView.Checked;
            dgvSearchResults.Columns["CompletedTime"].Visible = tsmnuStandardView.Checked;
            dgvSearchResults.Columns["ShipDate"].Visible = tsmnuStandardView.Checked;
            dgvSearchResults.Columns["HasPurchasedParts"].Visible = tsmnuStandardView.Checked && m_oSchedulingConfig.ShowPurchasedPartsColumn;

            dgvSearchResults.Columns["ContactName"].Visible = tsmnuConfirmationView.Checked;
            dgvSearchResults.Columns["ContactPhone"].Visible = tsmnuConfirmationView.Checked;
            dgvSearchResults.Columns["ContactFax"].Visible = tsmnuConfirmationView.Checked;
        }

        /// <summary>
        /// Uses the user's calendar license ID when one is present and 0 otherwise, and opens a
        /// modal details dialog for the first selected row's TaskID using the parent form's icon.
        /// An OK result only flags the grid as stale instead of searching again.
        /// </summary>
        private void ShowDetails()
        {
            if (dgvSearchResults.SelectedRows.Count > 0)
            {
                int licenseID = 0;
                if (m_oAppObject.User.LicenseIDs[LicensedModules.ParadigmCalendars.ToString()] != null)
                {
                    licenseID = int.Parse(m_oAppObject.User.LicenseIDs[LicensedModules.ParadigmCalendars.ToString()].Value);
                }
                ServiceDetail frmServiceDetail = new ServiceDetail(m_oSchedulingDA.GetScheduledTaskQuoteDetails((int)dgvSearchResults.SelectedRows[0].Cells["TaskID"].Value, (int)m_oAppObject.User.UserContext),
                                                                                            m_oSchedulingDA, m_oSchedulingConfig, licenseID, this.ParentForm.Icon, m_oAppObject, m_oProgrammingPoints);
                if (frmServiceDetail.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    FlagResultsAsDirty();
                }
            }
        }

        /// <summary>
        /// Several selected rows can belong to the same quote, so quotes are deduplicated by
        /// number. Rows with numbers Q1, Q1 and Q2 and IDs 10, 10 and 11 give the ID list "10,11"
        /// and the text "Q1,Q2". Only a Yes answer records the current user as confirmer for those
        /// quote IDs and flags the results as stale.
        /// </summary>
        private void ConfirmQuotes()
        {
            if (dgvSearchResults.SelectedRows != null && dgvSearchResults.SelectedRows.Count > 0)
            {
                string quoteNumber = string.Empty;
                List<string> quoteNumbers = new List<string>();
                StringBuilder quoteIDString = new StringBuilder();
                StringBuilder quoteNumberString = new StringBuilder();

                for (int ii = 0; ii < dgvSearchResults.SelectedRows.Count; ii++)
                {
                    quoteNumber = dgvSearchResults.SelectedRows[ii].Cells["QuoteNumber"].Value.ToString();
                    if (!quoteNumbers.Contains(quoteNumber))
                    {
                        if (quoteIDString.Length > 0) quoteIDString.Append(",");
                        quoteIDString.Append(dgvSearchResults.SelectedRows[ii].Cells["QuoteID"].Value.ToString());
                        if (quoteNumberString.Length > 0) quoteNumberString.Append(",");
                        quoteNumberString.Append(quoteNumber);
                        quoteNumbers.Add(quoteNumber);
                    }
                }

                if (MessageBox.Show(ResourceSchedulingResource.Strings.DoYouWantToConfirmTheFollowingQuotes + Environment.NewLine + quoteNumberString.ToString(), ResourceSchedulingResource.Strings.ConfirmService,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    m_oSchedulingDA.UpdateConfirmedByForQuotes(quoteIDString.ToString(), m_oAppObject.User.UserID);
                    FlagResultsAsDirty();
                }
            }
        }
        #endregion

        #region Disposed
        /// <summary>
        /// Disposes the designer's component container, which owns the context menu, before the
        /// base control is disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
