/*
 * Shows the assembly sequences of one master schedule in a read-only grid and turns toolbar,
 * context menu and double-click actions into events for the host. Call Initialize before
 * DisplaySchedule, because filling the grid reads the data access object that Initialize stores.
 * Each grid row keeps its AssemblySequenceSchedule in its Tag, and every action reads the selected
 * rows back from there. Each selection change, new schedule or history toggle runs
 * EnableAndDisableToolbarButtons, which sets which rush, rework, details and paperwork items are
 * visible and enabled. The history button swaps the grid for the history list, fetching history on
 * first use.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.TrackingShared.Properties;

namespace ZALDETIA.TrackingShared
{
    public partial class ScheduleAssemblyControl : UserControl
    {
        /// <summary>
        /// Raised with a display option and an ID as a string, both from GetDetails and after a
        /// rush or rework action so the host can reload the current view.
        /// </summary>
        public event DrillUpDownEvent DrillDown;
        /// <summary>
        /// Raised with the work order ID of the first selected row and true to mark it rush or
        /// false to remove rush.
        /// </summary>
        public event MarkWorkOrderRushOrRemoveRush MarkWorkOrderRushOrRemoveRush;
        /// <summary>
        /// Raised by Rework with an empty string, the sequence number of the first selected row and
        /// 0.
        /// </summary>
        public event Rework ReworkAssm;
        /// <summary>
        /// Raised with the sequence IDs of every selected row and the master schedule ID.
        /// </summary>
        public event PrintPaperworkForAssemblies PrintPaperworkForAssm;

        /// <summary>
        /// Set by DisplaySchedule and may be null, in which case the grid stays empty.
        /// </summary>
        private MasterSchedule m_oSchedule;
        /// <summary>
        /// Decides whether the details items are shown and which view DrillDown targets after rush
        /// or rework.
        /// </summary>
        private DisplayOptions m_eCurrentDisplay;
        private bool m_bShowAssemblyDescription;
        private bool m_AllowEditWorkOrder;

        /// <summary>
        /// Used to load schedule history for the grid and for the history list.
        /// </summary>
        private TrackingDataAccess m_oTrackingDataAccess;

        public ScheduleAssemblyControl()
        {
            InitializeComponent();

            // All four rush items share one click handler, which reads this Tag with
            // Convert.ToBoolean: true means mark rush, false means remove rush.
            btnRush.Tag = true;
            rushToolStripMenuItem.Tag = true;
            btnRemoveRush.Tag = false;
            removeRushToolStripMenuItem.Tag = false;

            using (Graphics g = CreateGraphics())
            {
                // Scales from a 96 DPI baseline, e.g. at 144 DPI 23 * 1.5 = 34.5, which
                // Convert.ToInt32 rounds to the even 34. Widths get an integer factor, so 144 DPI
                // gives 1.5 → 2 while 120 DPI gives 1.25 → 1 and leaves widths unchanged.
                dgvAssm.ColumnHeadersHeight = Convert.ToInt32(23f * g.DpiX / 96);
                dgvAssm.Columns.OfType<DataGridViewColumn>().ToList().ForEach(c => c.Width *= Convert.ToInt32(g.DpiX / 96));
            }
        }

        /// <summary>
        /// When FromMP is false the toolbar is hidden, the grid fills the group box, and both the
        /// context menu and the double-click drill-down are removed. AllowTrackSchedulePaperwork
        /// changes only the toolbar paperwork button.
        /// </summary>
        public void Initialize(Boolean FromMP, DisplayOptions eCurrentDisplay, Color AlternateRowColor, Boolean showAssemblyDescription, TrackingDataAccess dataAccess, Boolean AllowEditWorkOrder, Boolean AllowTrackSchedulePaperwork)
        {
            m_eCurrentDisplay = eCurrentDisplay;
            m_oTrackingDataAccess = dataAccess;
            // Clears any rows and the title before the new settings apply.
            InitializeControls();
            historyListViewControl1.Initialize( AlternateRowColor);

            // set the alternating row color
            DataGridViewCellStyle defaultCellStyle = new DataGridViewCellStyle();
            defaultCellStyle.BackColor = AlternateRowColor ;
            dgvAssm.AlternatingRowsDefaultCellStyle = defaultCellStyle;

            if (!FromMP)
            {
                toolStrip1.Visible = false;
                dgvAssm.Dock = DockStyle.Fill;
                dgvAssm.ContextMenuStrip = null;
                dgvAssm.CellDoubleClick -= dgvAssm_CellDoubleClick;
            }

            m_bShowAssemblyDescription = showAssemblyDescription;
            m_AllowEditWorkOrder = AllowEditWorkOrder;
            toolStripButtonPaperwork.Enabled = AllowTrackSchedulePaperwork;
        }

        /// <summary>
        /// A null NullValue makes image cells with no icon draw empty instead of the image column's
        /// default missing-image picture.
        /// </summary>
        private void InitializeControls()
        {
            gbxSchedule.Text = "";
            dgvAssm.Rows.Clear();
            chRushRework.DefaultCellStyle.NullValue = null;
        }

        /// <summary>
        /// A null schedule leaves an empty grid with a blank title, but the buttons are still
        /// updated to match the empty selection.
        /// </summary>
        public void DisplaySchedule(MasterSchedule schedule)
        {
            m_oSchedule = schedule;

            InitializeControls();

            if (m_oSchedule != null)
            {
                gbxSchedule.Text = m_oSchedule.MasterScheduleName;
                DisplayAssemblySequences();
            }
            
            EnableAndDisableToolbarButtons();
        }

        /// <summary>
        /// Rebuilds every row from m_oSchedule, choosing one status icon per row and loading
        /// history for all rows in one data access call.
        /// </summary>
        private void DisplayAssemblySequences()
        {
            dgvAssm.Rows.Clear();

            if (m_oSchedule != null && m_oSchedule.AssemblySequences != null)
            {
                // The first loop stops at the first rush, rework or reject entry, so chRushRework
                // is hidden when none of them is flagged.
                Boolean bRushOrReworkExists = false;
                //only show the RushOrRework column if there is at least 1 assembly that is rush or reworked
                for (int i = 0; i < m_oSchedule.AssemblySequences.Count; i++)
                {
                    AssemblySequenceSchedule assSeq = m_oSchedule.AssemblySequences[i];
                    if (assSeq.AssemblySequence.Rush || assSeq.AssemblySequence.Rework || assSeq.AssemblySequence.Reject)
                    {
                        bRushOrReworkExists = true;
                        break;
                    }
                }
                chRushRework.Visible = bRushOrReworkExists;
                dgvAssm.Columns["chAssmDesc"].Visible = m_bShowAssemblyDescription;

                // History is fetched once for all sequence IDs, then split per row by matching ID1
                // below.
                var ids = m_oSchedule.AssemblySequences.Select(a => a.AssemblySequence.AssemblySequenceID).ToList();
                var history = m_oTrackingDataAccess.GetAssemblySequenceScheduleHistory(ids, m_oSchedule.MasterScheduleID);

                for (int i = 0; i < m_oSchedule.AssemblySequences.Count; i++)
                {
                    AssemblySequenceSchedule assemblySequence = m_oSchedule.AssemblySequences[i];

                    // Row index equals i because the rows were just cleared and AllowUserToAddRows
                    // is false, so no placeholder row shifts the indexes.
                    dgvAssm.Rows.Add();
                    // Order matters: the two alternate causes on a rejected entry win first, then
                    // rush (with a combined icon if also rejected or reworked), then reject, then
                    // rework. A row with none of these keeps a null cell.
                    if (assemblySequence.AssemblySequence.Reject && assemblySequence.AssemblySequence.ReworkCause == "Designated alternate")
                    {
                        dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.AlternateIcon, 16, 16);
                        dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly is a designated alternate";
                    }
                    else if (assemblySequence.AssemblySequence.Reject && assemblySequence.AssemblySequence.ReworkCause == "Replaced by alternate")
                    {
                        dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.AlternateIcon, 16, 16);
                        dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly was replaced by its designated alternate";
                    }
                    else if (assemblySequence.AssemblySequence.Rush)
                    {
                        if (assemblySequence.AssemblySequence.Reject)
                        {
                            dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.XPRushRework, 16, 16);
                            dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly is marked rush and was rejected";
                        }
                        else if (assemblySequence.AssemblySequence.Rework)
                        {
                            dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.XPRushRework, 16, 16);
                            dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly is marked rush and has been reworked";
                        }
                        else
                        {
                            dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.XPRush, 16, 16);
                            dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly is marked rush";
                        }
                    }
                    else if (assemblySequence.AssemblySequence.Reject)
                    {
                        dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.XPRework, 16, 16);
                        dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly has been rejected";
                    }
                    else if (assemblySequence.AssemblySequence.Rework)
                    {
                        dgvAssm.Rows[i].Cells["chRushRework"].Value = new Bitmap(Resources.XPRework, 16, 16);
                        dgvAssm.Rows[i].Cells["chRushRework"].ToolTipText = "This assembly has been reworked";
                    }

                    dgvAssm.Rows[i].Cells["chAssmName"].Value = assemblySequence.AssemblySequence.Assembly.AssemblyName;
                    if (m_bShowAssemblyDescription )
                    {
                        dgvAssm.Rows[i].Cells["chAssmDesc"].Value = assemblySequence.AssemblySequence.Assembly.Description;
                    }

                    // DateTime.MinValue marks a missing start date and shows as "NOT FOUND".
                    if (assemblySequence.AssemblySequence.StartDate != DateTime.MinValue)
                    {
                        dgvAssm.Rows[i].Cells["chStartDate"].Value = assemblySequence.AssemblySequence.StartDate.ToShortDateString();
                    }
                    else
                    {
                        dgvAssm.Rows[i].Cells["chStartDate"].Value = "NOT FOUND";
                    }

                    dgvAssm.Rows[i].Cells["chSeqNum"].Value = assemblySequence.AssemblySequence.SequenceNumber.ToString();
                    dgvAssm.Rows[i].Cells["chLocation"].Value = assemblySequence.AssemblySequence.Location;
                    dgvAssm.Rows[i].Cells["chSubLocation"].Value = assemblySequence.AssemblySequence.SubLocation;
                    dgvAssm.Rows[i].Cells["chStatus"].Value = assemblySequence.Status.ToString();
                    dgvAssm.Rows[i].Cells["chUser"].Value = assemblySequence.UserName;
                    // A MinValue scan time shows as an empty cell rather than the minimum date.
                    if (assemblySequence.ScanTime != DateTime.MinValue)
                    {
                        dgvAssm.Rows[i].Cells["chScanTime"].Value = assemblySequence.ScanTime.ToString();
                    }
                    else
                    {
                        dgvAssm.Rows[i].Cells["chScanTime"].Value = "";
                    }

                    // store the assembly sequence schedule as the row tag so it can be retrieved later
                    dgvAssm.Rows[i].Tag = assemblySequence;
                    dgvAssm.Refresh();
                    // The details items are visible only when the current display is not Assembly.
                    var displayDetails = DisplayDetails(m_eCurrentDisplay);
                    toolStripButtonDetails.Visible = displayDetails;
                    detailsToolStripMenuItem.Visible = displayDetails;

                    //get the history for this item
                    var assemblyHistory = history.Where(h => h.ID1 == assemblySequence.AssemblySequence.AssemblySequenceID).ToList();
                    // Called once per row, each time with that row's history entries only.
                    historyListViewControl1.PopulateListView(assemblyHistory);
                }
            }
        }

        /// <summary>
        /// Returns false only for DisplayOptions.Assembly, so details never drill from the assembly
        /// view into itself.
        /// </summary>
        private static Boolean DisplayDetails(DisplayOptions DisplayOption)
        {
            var bReturn = (DisplayOption != DisplayOptions.Assembly);
            return bReturn;
        }

        /// <summary>
        /// Raises DrillDown to the Assembly view with the first selected row's sequence ID, or
        /// shows a message when no row is selected.
        /// </summary>
        private void GetDetails()
        {
            AssemblySequenceSchedule assemblySequence = GetSelectedSchedule();
            if (assemblySequence != null)
            {
                if (DrillDown != null)
                    DrillDown(DisplayOptions.Assembly, assemblySequence.AssemblySequence.AssemblySequenceID.ToString());
            }
            else
            {
                MessageBox.Show(TrackingSharedResources.Strings.SelectAnAssembly, TrackingSharedResources.Strings.OrderTrackingTitle);
            }
        }

        /// <summary>
        /// Uses the History list cached on the row's object and fetches it only when that list is
        /// null or empty, storing the result so later toggles reuse it. An empty result is fetched
        /// again next time.
        /// </summary>
        private void LoadHistory()
        {
            AssemblySequenceSchedule assemblySequence = GetSelectedSchedule();
            // Also requires a Schedule, because the fetch needs its MasterScheduleID.
            if (assemblySequence != null && assemblySequence.AssemblySequence != null && assemblySequence.Schedule != null)
            {
                if (assemblySequence.History == null || assemblySequence.History.Count == 0)
                {
                    assemblySequence.History = m_oTrackingDataAccess.GetAssemblyToMasterScheduleHistory(new List<int>() { assemblySequence.AssemblySequence.AssemblySequenceID }, assemblySequence.Schedule.MasterScheduleID);
                    historyListViewControl1.PopulateListView(assemblySequence.History);
                }
                else
                {
                    historyListViewControl1.PopulateListView(assemblySequence.History);
                }
            }
            else
            {
                MessageBox.Show(TrackingSharedResources.Strings.SelectAnAssembly, TrackingSharedResources.Strings.OrderTrackingTitle);
            }
        }

        /// <summary>
        /// Returns the first selected row's tagged schedule, or null when nothing is selected.
        /// </summary>
        private AssemblySequenceSchedule GetSelectedSchedule()
        {
            if (dgvAssm.SelectedRows != null && dgvAssm.SelectedRows.Count > 0)
            {
                return (AssemblySequenceSchedule)dgvAssm.SelectedRows[0].Tag;
            }
            return null;
        }

        /// <summary>
        /// Only the first selected row is acted on, even when several are selected. The user must
        /// confirm the prompt before the event is raised.
        /// </summary>
        private void DoMarkWorkOrderRushOrRemoveRush(object SourceControl)
        {
            if (dgvAssm.SelectedRows.Count > 0)
            {
                Boolean bMarkAsRush = Convert.ToBoolean(((ToolStripItem)SourceControl).Tag);
                if (TrackingBusinessLogic.PromptForMarkAsRushOrRemoveRush(bMarkAsRush))
                {
                    AssemblySequenceSchedule assm = (AssemblySequenceSchedule)dgvAssm.SelectedRows[0].Tag;

                    MarkWorkOrderRushOrRemoveRush(assm.AssemblySequence.WorkOrderID, bMarkAsRush);

                    // Only the Assembly and WorkOrder displays trigger a reload; any other display
                    // option raises no DrillDown here.
                    if (DrillDown != null)
                    {
                        if (m_eCurrentDisplay == DisplayOptions.Assembly)
                            DrillDown(DisplayOptions.Assembly, assm.AssemblySequence.AssemblySequenceID.ToString());
                        else if (m_eCurrentDisplay == DisplayOptions.WorkOrder)
                            DrillDown(DisplayOptions.WorkOrder, assm.AssemblySequence.WorkOrderID.ToString());
                    }
                }
            }
        }

        /// <summary>
        /// Acts on the first selected row only; the Rework buttons are enabled only when exactly
        /// one row is selected.
        /// </summary>
        private void Rework()
        {
            if (dgvAssm.SelectedRows.Count > 0)
            {
                AssemblySequenceSchedule assm = (AssemblySequenceSchedule)dgvAssm.SelectedRows[0].Tag;

                if (assm != null && assm.AssemblySequence != null && ReworkAssm != null)
                    ReworkAssm("", assm.AssemblySequence.SequenceNumber, 0);

                if (DrillDown != null)
                {
                    if (m_eCurrentDisplay == DisplayOptions.Assembly)
                        DrillDown(DisplayOptions.Assembly, assm.AssemblySequence.AssemblySequenceID.ToString());
                    else if (m_eCurrentDisplay == DisplayOptions.WorkOrder)
                        DrillDown(DisplayOptions.WorkOrder, assm.AssemblySequence.WorkOrderID.ToString());
                }
            }
        }

        /// <summary>
        /// Checks that the grid has rows, not that any are selected; with rows but no selection the
        /// ID list stays empty and no event is raised.
        /// </summary>
        private void Paperwork()
        {
            if (dgvAssm.Rows.Count > 0)
            {
                if (PrintPaperworkForAssm != null)
                {
                    List<int> assemblyIds = new List<int>();
                    foreach (DataGridViewRow row in dgvAssm.SelectedRows)
                    {
                        if (row != null)
                        {
                            AssemblySequenceSchedule assemblySequence = (AssemblySequenceSchedule)row.Tag;
                            assemblyIds.Add(assemblySequence.AssemblySequence.AssemblySequenceID);
                        }
                    }
                    if (assemblyIds.Count > 0)
                        PrintPaperworkForAssm(assemblyIds, m_oSchedule.MasterScheduleID);
                }
            }
            else
            {
                MessageBox.Show(TrackingSharedResources.Strings.ThereAreNoAssembliesForThisSchedule, TrackingSharedResources.Strings.TrackingPaperwork, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void toolStripButtonPaperwork_Click(object sender, EventArgs e)
        {
            Paperwork();
        }

        private void toolStripButtonHistory_Click(object sender, EventArgs e)
        {
            // Flips the checked state by hand, then hides the grid while history is shown and
            // shows it again when unchecked.
            toolStripButtonHistory.Checked = !toolStripButtonHistory.Checked;

            Boolean bShowHistory = toolStripButtonHistory.Checked;
            dgvAssm.Visible = !bShowHistory;
            historyListViewControl1.Visible = bShowHistory;

            // Runs before LoadHistory so the buttons already reflect history mode when the list
            // fills.
            EnableAndDisableToolbarButtons();

            if (bShowHistory)
                LoadHistory();

        }

        private void toolStripButtonDetails_Click(object sender, EventArgs e)
        {
            GetDetails();
        }

        private void mnuMarkWorkOrderRushOrRemoveRush_Click(object sender, EventArgs e)
        {
            DoMarkWorkOrderRushOrRemoveRush(sender);
        }

        private void btnRework_Click(object sender, EventArgs e)
        {
            Rework();
        }

        private void dgvAssm_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // A RowIndex of -1 means the header was double-clicked, which is ignored.
            if (e.RowIndex > -1)
                GetDetails();
        }

        private void detailsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GetDetails();
        }

        private void paperworkToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Paperwork();
        }

        private void reworkToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Rework();
        }

        /// <summary>
        /// A right-click on an unselected row makes it the only selection so the context menu acts
        /// on it; right-clicking a row already in a multi-selection keeps that selection.
        /// </summary>
        private void dgvAssm_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            //set the clicked on row as the selected row if the right button was clicked on one
            if (e.RowIndex > -1 && e.Button == MouseButtons.Right && !dgvAssm.Rows[e.RowIndex].Selected)
            {
                dgvAssm.ClearSelection();
                dgvAssm.Rows[e.RowIndex].Selected = true;
            }
        }

        private void dgvAssm_SelectionChanged(object sender, EventArgs e)
        {
            EnableAndDisableToolbarButtons();
        }

        /// <summary>
        /// Recomputes visibility and enabled state of every action from the selection, history mode
        /// and the edit permission. In history mode the grid counts as having no selection.
        /// </summary>
        private void EnableAndDisableToolbarButtons()
        {
            Boolean bHistoryChecked = toolStripButtonHistory.Checked;
            Boolean bSelectedRows = !bHistoryChecked && dgvAssm.SelectedRows != null && dgvAssm.SelectedRows.Count > 0;

            // Despite the names, each flag below turns true when any selected row matches, so a
            // mixed selection can set both rush flags.
            Boolean bOnlyOneSelected = false;
            Boolean bOnlyRushSelected = false;
            Boolean bOnlyNormalSelected = false;
            Boolean bOnlyAlternateSelected = false;

            if (bSelectedRows)
            {
                bOnlyOneSelected = dgvAssm.SelectedRows.Count == 1;
                foreach (DataGridViewRow row in dgvAssm.SelectedRows)
                {
                    AssemblySequenceSchedule assmSchedule = (AssemblySequenceSchedule)row.Tag;
                    // Rows without a tagged schedule are skipped and do not affect any flag.
                    if (assmSchedule != null)
                    {
                        if (assmSchedule.AssemblySequence.Rush)
                            bOnlyRushSelected = true;
                        else
                            bOnlyNormalSelected = true;

                        if (assmSchedule.AssemblySequence.Reject)
                        {
                            // Only rejected rows whose ReworkCause is one of the two alternate
                            // causes count as alternate.
                            if (assmSchedule.AssemblySequence.ReworkCause == "Designated alternate" || assmSchedule.AssemblySequence.ReworkCause == "Replaced by alternate")
                            bOnlyAlternateSelected = true;
                        }
                    }
                }
            }

            // Example: one rush and one normal row selected makes both Rush and Remove Rush
            // visible; with edit allowed and no alternate row both are enabled, while rework and
            // details stay disabled because two rows are selected.
            btnRush.Visible = bOnlyNormalSelected;
            rushToolStripMenuItem.Visible = bOnlyNormalSelected;

            btnRemoveRush.Visible = bOnlyRushSelected;
            removeRushToolStripMenuItem.Visible = bOnlyRushSelected;

            btnRush.Enabled = m_AllowEditWorkOrder && !bOnlyAlternateSelected;
            rushToolStripMenuItem.Enabled = m_AllowEditWorkOrder && !bOnlyAlternateSelected;
            btnRemoveRush.Enabled = m_AllowEditWorkOrder && !bOnlyAlternateSelected;
            removeRushToolStripMenuItem.Enabled = m_AllowEditWorkOrder && !bOnlyAlternateSelected;

            btnRework.Enabled = bOnlyOneSelected && !bOnlyAlternateSelected;
            // History stays usable with no selection or exactly one row, and is disabled for
            // multi-row selections.
            toolStripButtonHistory.Enabled = !bSelectedRows || (bSelectedRows && bOnlyOneSelected);
            reworkToolStripMenuItem.Enabled = bOnlyOneSelected &&  !bOnlyAlternateSelected ;
            toolStripButtonDetails.Enabled = bOnlyOneSelected;
            detailsToolStripMenuItem.Enabled = bOnlyOneSelected;

            btnRework.Visible = !bHistoryChecked;
            reworkToolStripMenuItem.Visible = !bHistoryChecked;

            // Details need both normal grid mode and a display other than Assembly.
            var bDisplayDetails = !bHistoryChecked && DisplayDetails(m_eCurrentDisplay);
            toolStripButtonDetails.Visible = bDisplayDetails;
            detailsToolStripMenuItem.Visible = bDisplayDetails;

            toolStripButtonPaperwork.Visible = !bHistoryChecked;
            paperworkToolStripMenuItem.Visible = !bHistoryChecked;
        }
    }
}
