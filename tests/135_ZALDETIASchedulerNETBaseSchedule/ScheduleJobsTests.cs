/*
 * Tests three scheduler pieces used when releasing and rescheduling jobs. These are the release
 * dialog's linked paperwork checks, the start date dialog's result after a five-day move and a
 * shift change, and the batch control's list of queued batches. Each test builds its inputs in
 * memory and shows the form so its controls exist. It then drives those controls by names found
 * with Controls.Find and reads the results from the form's public properties. Report and Ids
 * convert between reports and their IDs, and PlannedOrders and QueuedBatches each override one
 * data query.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised;

namespace Suite.Tests
{
    public class ScheduleJobsTests
    {
        // The release to WIP: checking a report checks the reports linked to it; OK hands back the checked reports and
        // the first shift.
        [Fact]
        public void ReleaseChecksLinkedReportsTogether()
        {
            var shifts = new NameGUIDList();
            shifts.Add(new NameGUID { Name = "Day", ID = Guid.NewGuid() });
            var paperwork = new ArrayList { Report("1", "Pack list"), Report("2", "Cut sheet"), Report("3", "Glass order") };
            // A PaperWork link from report 1 to report 2. The test checks only list item 1, which
            // is report 2 at the link's target end, and expects report 1 back as well, so the link
            // is followed toward its source too.
            var link = new LinkToReportListGroup { ScheduleLinkType = ScheduleLinkType.PaperWork };
            link.LinkToReportList.Add(new LinkToReport { FromItemID = 1, ToItemID = 2 });
            var links = new LinkToReportListGroupList { link };
            using (var form = new FormRelease())
            {
                // Only the shifts, the paperwork and the links carry data here; the other lists
                // are empty.
                form.Initialize(ZALDETIA.View.ViewTypes.Assembly, shifts, paperwork, new ArrayList(), new ArrayList(), new ArrayList(),
                    "B-7", links, new SchedulerConfiguration());
                form.Show();
                ListView list = (ListView)form.Controls.Find("lvPaperworks", true)[0];
                list.Items[1].Checked = true;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                // Report 2 was checked by hand and report 1 through the link; both come back, in
                // the order 1 then 2.
                Assert.Equal(new[] { "1", "2" }, Ids(form.SelectedPaperwork));
                Assert.True(form.ReleasePaperwork);
                Assert.False(form.ReleaseMachines);
                // With one shift supplied, the dialog returns that same shift object.
                Assert.Same(shifts[0], form.Shift);
            }
        }

        // The start date change from the work order view: the start (none yet: today) moved five days later on the chosen
        // shift, the plan ship date still ahead.
        [Fact]
        public void StartDateChangeMovesTheWorkOrder()
        {
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            var day = new NameGUID { Name = "Day", ID = Guid.NewGuid() };
            var night = new NameGUID { Name = "Night", ID = Guid.NewGuid() };
            var shifts = new NameGUIDList();
            shifts.Add(day);
            shifts.Add(night);
            // PlannedOrders puts the plan ship date 10 days from today, beyond the five-day move
            // plus the 2-day buffer, and the test expects OK to close the dialog with
            // DialogResult.OK.
            var config = new SchedulerConfiguration { EnableChangeStartWarning = true, ShipDateBufferDays = 2 };
            var data = new PlannedOrders();
            data.Initialize(config, null);
            using (var form = new FormChangeStart())
            {
                // The current start passed in is DateTime.MinValue on the day shift's ID; the
                // expected 5 days is counted from today, not from MinValue.
                form.Initialize(shifts, DateTime.MinValue, day.ID.ToString(), config, data, null, app,
                    new ZALDETIA.InventoryManager.ApplicationObject(), new MasterSchedule { ScheduleID = 3 },
                    new ArrayList { new ZALDETIA.View.WorkOrderViewTag { SequenceID = "WO1" } }, new List<string> { "WO1" });
                form.Show();
                // DateTime.Now plus 5 days, time of day included, so the returned StartDate must
                // equal this exact value.
                DateTime moved = DateTime.Now.AddDays(5);
                ((DateTimePicker)form.Controls.Find("dtStartDate", true)[0]).Value = moved;
                ((ComboBox)form.Controls.Find("cbxShift", true)[0]).SelectedIndex = 1;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(5, form.DaysChanged);
                Assert.Equal(moved, form.StartDate);
                Assert.Same(night, form.Shift);
                // No start date option is touched, so CurrentSchedule is the result when the user
                // makes no choice.
                Assert.Equal(SchedulerChangeStartDateOption.CurrentSchedule, form.StartDateOption);
            }
        }

        // The batch tab: the schedule's queued batches are listed, a batch with an error in red; the selection hands on
        // the batch IDs.
        [Fact]
        public void BatchTabListsTheQueuedBatches()
        {
            using (var form = new Form())
            {
                var batches = new BatchControl();
                form.Controls.Add(batches);
                form.Show();
                batches.Initialize(new QueuedBatches(), new SchedulerConfiguration());
                batches.CurrentSchedule = new MasterSchedule { ScheduleID = 3 };
                // QueuedBatches returns rows only for schedule ID 3, so the schedule is set before
                // the refresh.
                batches.RefreshControl();
                ListView list = (ListView)batches.Controls.Find("lvBatch", true)[0];

                Assert.Equal(2, list.Items.Count);
                Assert.Equal("B-1", list.Items[0].Text);
                // B-2, the row with ErrorID 7, gets a red back color, and its column at index 6
                // reads Yes.
                Assert.Equal(Color.Red, list.Items[1].BackColor);
                Assert.Equal("Yes", list.Items[1].SubItems[6].Text);
                list.Items[1].Selected = true;
                // GetSelectedItems(false) hands back batch IDs rather than names, so the selected
                // B-2 gives 11.
                Assert.Equal(new[] { "11" }, batches.GetSelectedItems(false).ToArray());
            }
        }

        private static SchedulerActiveReport Report(string id, string name)
        {
            return new SchedulerActiveReport { ID = id, Name = name };
        }

        private static string[] Ids(ArrayList reports)
        {
            // Reads the ID of each report in order, so the asserts can compare against a string
            // array.
            var ids = new string[reports.Count];
            for (int i = 0; i < ids.Length; i++)
                ids[i] = ((SchedulerActiveReport)reports[i]).ID;
            return ids;
        }

        private class PlannedOrders : BaseDataAccess
        {
            public override WorkOrder GetWorkOrderByWorkOrderID(string workOrderID)
            {
                return new WorkOrder { PlanShipDate = DateTime.Today.AddDays(10) };
            }
        }

        private class QueuedBatches : BaseDataAccess
        {
            public override DataTable GetBatchesProcessing(int scheduleID)
            {
                var table = new DataTable();
                foreach (string column in new[] { "BatchID", "Name", "NumberOfAttempts", "DateAdded", "ReleaseProcessed",
                    "ReportsProcessed", "MachinesProcessed", "ReleaseQueueID", "ErrorID", "NumAssemblies" })
                    table.Columns.Add(column);
                // Any schedule ID other than 3 gets the columns with no rows.
                if (scheduleID == 3)
                {
                    table.Rows.Add("10", "B-1", "0", "2025-03-10", "False", "False", "False", "100", null, "4");
                    table.Rows.Add("11", "B-2", "3", "2025-03-11", "True", "False", "False", "101", "7", "2");
                }
                return table;
            }
        }
    }
}
