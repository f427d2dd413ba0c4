// The release to WIP of related schedules (opened by the main control's release of a production schedule with child
// schedules): one batch's start, shift and notes, and a tab a schedule with its assemblies among those selected and its
// paperwork, machines, labels and cut lists (a ReleaseToWIPControl each).
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Collects one start date, shift and notes for the batch and builds one tab per related
    /// schedule, each holding a ReleaseToWIPControl. The caller reads the shared values from the
    /// properties and each schedule's choices through the index methods. There, index i is the
    /// schedule's position in relatedSchedules and the position of its tab.
    /// </summary>
    public class FormReleaseRelatedSchedules : System.Windows.Forms.Form
    {
        private readonly DateTimePicker dtpStart = new DateTimePicker();
        private readonly ComboBox cbxShift = new ComboBox();
        private readonly TextBox txtNotes = new TextBox();
        private readonly TabControl tabSchedules = new TabControl();
        /// <summary>
        /// The release controls are kept in the same order as the tabs and relatedSchedules, so
        /// Release(index) maps an index straight back to its schedule.
        /// </summary>
        private readonly ArrayList m_alReleaseControls = new ArrayList();
        /// <summary>
        /// Holds one entry per related schedule, each pairing the schedule with its pending
        /// assemblies among the selected items.
        /// </summary>
        private readonly MasterScheduleAssemblyList m_oMasterScheduleAssemblyList = new MasterScheduleAssemblyList();
        private readonly WOSortList m_oWOSortList = new WOSortList();
        /// <summary>
        /// Kept so that Shift can return the original shift object by the combo's index, because
        /// the combo holds only the names.
        /// </summary>
        private IList m_alShifts;

        public FormReleaseRelatedSchedules()
        {
            Text = "Release To WIP";
            Size = new Size(640, 720);
            StartPosition = FormStartPosition.CenterParent;
            Panel pnlTop = new Panel { Dock = DockStyle.Top, Height = 96 };
            pnlTop.Controls.Add(new Label { Text = "Start date", Left = 8, Top = 10, Width = 80 });
            dtpStart.SetBounds(96, 6, 200, 20);
            pnlTop.Controls.Add(dtpStart);
            pnlTop.Controls.Add(new Label { Text = "Shift", Left = 8, Top = 38, Width = 80 });
            cbxShift.SetBounds(96, 34, 200, 20);
            cbxShift.DropDownStyle = ComboBoxStyle.DropDownList;
            pnlTop.Controls.Add(cbxShift);
            pnlTop.Controls.Add(new Label { Text = "Notes", Left = 8, Top = 66, Width = 80 });
            txtNotes.SetBounds(96, 62, 520, 20);
            pnlTop.Controls.Add(txtNotes);
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 36 };
            Button btnOK = new Button { Text = "OK", Name = "btnOK", DialogResult = DialogResult.OK, Left = 456, Top = 6 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 540, Top = 6 };
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            tabSchedules.Dock = DockStyle.Fill;
            Controls.Add(tabSchedules);
            Controls.Add(pnlTop);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// A tab for each related schedule with its assemblies among the items (IViewTag) that are pending there, and
        /// the schedule's reports, machines and their links (the report lists given are null: each schedule's own are
        /// read). The shifts are a NameIntList under the FENMERO schema, a NameGUIDList otherwise.
        /// </summary>
        public void Initialize(SchedulerConfiguration oConfig, Icon icon, BaseDataAccess oDataAccess, MasterScheduleList relatedSchedules, ViewTypes viewType,
            object shifts, ArrayList paperworks, ArrayList machines, ArrayList labels, ArrayList cutLists, string batchName, ArrayList viewTagItems,
            MasterSchedule currentSchedule)
        {
            Icon = icon;
            Text = "Release To WIP - Batch " + batchName;
            // Shifts must be an IList whose items are NameInt or NameGUID; any other item type
            // fails the NameGUID cast. The combo items follow the list's order, so SelectedIndex
            // indexes m_alShifts directly.
            m_alShifts = (IList)shifts;
            foreach (object shift in m_alShifts)
                cbxShift.Items.Add(shift is NameInt ? ((NameInt)shift).Name : ((NameGUID)shift).Name);
            // The first shift is preselected. With no shifts the index stays -1 and Shift returns
            // null.
            if (cbxShift.Items.Count > 0)
                cbxShift.SelectedIndex = 0;
            // Each work order is added once, in first-seen order. For example, tags for work
            // orders 7, 3, 7 give 7, 3.
            foreach (IViewTag tag in viewTagItems)
                if (!m_oWOSortList.Contains(tag.WorkOrderID))
                    m_oWOSortList.Add(tag.WorkOrderID);

            ArrayList reportTypes = new ArrayList { SchedulerActiveReportTypes.PackList, SchedulerActiveReportTypes.MachinePaperwork, SchedulerActiveReportTypes.LabelInterfaceProcedure };
            for (int i = 0; i < relatedSchedules.Count; i++)
            {
                MasterSchedule schedule = relatedSchedules[i];
                // The assembly query takes a schedule list, so each schedule is wrapped in a
                // one-item list to get only its own pending assemblies among viewTagItems.
                MasterScheduleList one = new MasterScheduleList();
                one.Add(schedule);
                MasterScheduleAssembly entry = new MasterScheduleAssembly();
                entry.MasterScheduleObj = schedule;
                entry.AssemblySequencesObj = oDataAccess.GetAssemblySequenceForRelatedSchedule(AssemblyStatus.Pending, one, viewTagItems);
                m_oMasterScheduleAssemblyList.Add(entry);

                // The reports for this schedule are fetched once, then filtered by type below for
                // the paperwork, label and cut list arguments.
                ArrayList reports = oDataAccess.GetScheduleReportsForMasterSchedule(schedule.ScheduleID, reportTypes, Guid.Empty.ToString());
                ReleaseToWIPControl release = new ReleaseToWIPControl { Dock = DockStyle.Fill };
                // A non-null list from the caller is used as is for every schedule; only a null
                // one is replaced, through ??, by this schedule's own data. The control gets a new
                // ArrayList of the assemblies, so adding or removing items there leaves the
                // entry's list unchanged.
                release.InitializeComponentForRelease(oDataAccess, viewType, schedule.ScheduleID.ToString(), i, new ArrayList(entry.AssemblySequencesObj),
                    paperworks ?? MyUtilities.FindDataAllReports(reports, SchedulerActiveReportTypes.PackList, schedule.ScheduleID),
                    machines ?? oDataAccess.GetMachinesScheduleForMasterScheduleByScheduleID(schedule.ScheduleID),
                    labels ?? MyUtilities.FindDataAllReports(reports, SchedulerActiveReportTypes.MachinePaperwork, schedule.ScheduleID),
                    cutLists ?? MyUtilities.FindDataAllReports(reports, SchedulerActiveReportTypes.LabelInterfaceProcedure, schedule.ScheduleID),
                    oConfig, oDataAccess.GetAllLinkToReportListGroupByScheduleLinkType(schedule.ScheduleID));
                TabPage page = new TabPage(schedule.Name);
                page.Controls.Add(release);
                tabSchedules.TabPages.Add(page);
                m_alReleaseControls.Add(release);
            }
        }

        /// <summary>The related schedules with their assemblies to release (a MasterScheduleAssemblyList).</summary>
        public object MasterScheduleAssemblyList
        {
            get { return m_oMasterScheduleAssemblyList; }
        }

        /// <summary>The work orders of the selected items, in the order selected.</summary>
        public WOSortList WOSortList
        {
            get { return m_oWOSortList; }
        }

        /// <summary>
        /// Initialize never sets the picker, so it starts at the DateTimePicker default, the date
        /// and time when the form was built.
        /// </summary>
        public DateTime StartDate
        {
            get { return dtpStart.Value; }
        }

        /// <summary>The chosen shift (NameInt or NameGUID); null when there are none.</summary>
        public object Shift
        {
            // Maps the combo index back to the shift object; -1 (no shifts) gives null.
            get { return cbxShift.SelectedIndex < 0 ? null : m_alShifts[cbxShift.SelectedIndex]; }
        }

        public string Notes
        {
            get { return txtNotes.Text; }
        }

        /// <summary>
        /// Index is the schedule's position in relatedSchedules. An index outside 0 to Count-1, or
        /// any index before Initialize has built the tabs, makes the ArrayList indexer throw
        /// ArgumentOutOfRangeException.
        /// </summary>
        private ReleaseToWIPControl Release(int index)
        {
            return (ReleaseToWIPControl)m_alReleaseControls[index];
        }

        /// <summary>
        /// This method and the seven below it forward to the ReleaseToWIPControl at that index and
        /// return what its matching method returns. They can only be called after Initialize.
        /// </summary>
        public ArrayList SelectedPaperwork(int index) { return Release(index).GetCheckedItemsPaperWorks(); }
        public ArrayList SelectedMachines(int index) { return Release(index).GetCheckedItemsMachines(); }
        public ArrayList SelectedLabels(int index) { return Release(index).GetCheckedItemsLabels(); }
        public ArrayList SelectedCutLists(int index) { return Release(index).GetCheckedItemsCutLists(); }
        public bool ReleasePaperwork(int index) { return Release(index).ReleasePaperwork(); }
        public bool ReleaseMachines(int index) { return Release(index).ReleaseMachines(); }
        public bool ReleaseLabels(int index) { return Release(index).ReleaseLabels(); }
        public bool ReleaseCutLists(int index) { return Release(index).ReleaseCutLists(); }
    }
}
