/*
 * Tests two scheduler WinForms pieces by driving their named controls. One is the completion date
 * dialog's day counts for a work order with no completion date. The other is the batch control's
 * processed tab when one batch lacks a completion date. Each test supplies a BaseDataAccess
 * subclass that overrides only the query the control calls. Each test shows the form before
 * touching any controls, so that the controls exist.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised;

namespace Suite.Tests
{
    public class ScheduleDatesAndBatchRowsTests
    {
        // A work order not yet completed moves by the same days as the completion date: four days later gives 4.
        [Fact]
        public void AnUncompletedWorkOrderMovesTheSameWayAsTheDate()
        {
            // The application object is created without running any constructor; the dialog
            // receives it only as a reference here.
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            var initial = new DateTime(2025, 3, 10);
            using (var form = new FormChangeCompletion(null, initial, new UncompletedOrders(), new SchedulerConfiguration(), app,
                new List<string> { "A" }, new ArrayList(), new MasterSchedule(), false))
            {
                form.Show();
                ((DateTimePicker)form.Controls.Find("dtCompletionDate", true)[0]).Value = initial.AddDays(4);
                ((RadioButton)form.Controls.Find("radioAll", true)[0]).Checked = true;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                // The initial date is 10 March and the picker is set to 14 March, so the overall
                // change is 4. Work order A, whose CompletedDate is DateTime.MinValue, gets the
                // same 4 rather than a distance from a real completion date.
                Assert.Equal(4, form.DaysChanged);
                Assert.Equal(4, form.DaysChangedByWO["A"]);
            }
        }

        // The processed tab: a batch without a completion date after a complete one is not listed with the other's dates.
        [Fact]
        public void AProcessedBatchWithoutACompletionDateIsNotListed()
        {
            using (var form = new Form())
            {
                var batches = new BatchControl();
                form.Controls.Add(batches);
                form.Show();
                batches.Initialize(new ProcessedBatches(), new SchedulerConfiguration());
                batches.CurrentSchedule = new MasterSchedule { ScheduleID = 3 };
                TabControl tabs = (TabControl)batches.Controls.Find("tabProcessed", true)[0];
                // Index 1 selects the processed tab, and RefreshControl is called afterwards so
                // the list is filled for that tab.
                tabs.SelectedIndex = 1;
                batches.RefreshControl();
                ListView list = (ListView)batches.Controls.Find("lvProcessed", true)[0];

                // Of the two rows, only B-1, which has both dates, is listed; B-2 with no
                // completion date is left out.
                Assert.Equal(1, list.Items.Count);
                Assert.Equal("B-1", list.Items[0].Text);
            }
        }

        private class UncompletedOrders : BaseDataAccess
        {
            public override WorkOrder GetWorkOrderByWorkOrderID(string workOrderID)
            {
                // DateTime.MinValue is the completion date that marks the work order as not
                // completed.
                return new WorkOrder { CompletedDate = DateTime.MinValue };
            }
        }

        private class ProcessedBatches : BaseDataAccess
        {
            public override DataTable GetBatchesProcessed(int scheduleID)
            {
                var table = new DataTable();
                foreach (string column in new[] { "BatchID", "Name", "StartDate", "CompletionDate", "NumAssemblies" })
                    table.Columns.Add(column);
                table.Rows.Add("10", "B-1", "2025-03-10", "2025-03-12", "4");
                // A null completion date; Rows.Add stores it as DBNull in that column.
                table.Rows.Add("11", "B-2", "2025-03-11", null, "2");
                return table;
            }
        }
    }
}
