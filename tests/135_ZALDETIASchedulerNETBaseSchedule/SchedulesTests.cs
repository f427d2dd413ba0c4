/*
 * Tests the schedule tab toolbar's events and the completion date dialog's day counts for each
 * work order. The toolbar test subscribes to ReleaseClick and RunMachinesEvent, clicks the strip
 * items by name, and records what arrives. The dialog test answers work order lookups from
 * CompletedOrders and reads the dialog's result fields after OK.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised;

namespace Suite.Tests
{
    public class SchedulesTests
    {
        // The schedule tab's toolbar: Release asks its tab to release the schedule, Machines runs the machines from WIP;
        // without a user's rights the paperwork button stays off.
        [Fact]
        public void ReleaseAndMachinesReachTheTab()
        {
            using (var form = new Form())
            {
                var toolbar = new BaseToolBarControl();
                form.Controls.Add(toolbar);
                form.Show();
                // Initialized with null, so no user rights apply and the reports button is
                // expected to be off.
                toolbar.Initialize(null);
                bool released = false;
                // Nullable, so a missing RunMachinesEvent would leave it null and fail the FromWIP
                // assert.
                ScheduleControlSource? machinesFrom = null;
                toolbar.ReleaseClick += (sender, e) => released = true;
                toolbar.RunMachinesEvent += source => machinesFrom = source;
                ToolStrip strip = (ToolStrip)toolbar.Controls.Find("ToolStrip1", true)[0];

                strip.Items["btnRelease"].PerformClick();
                strip.Items["tsbtnMachines"].PerformClick();

                Assert.True(released);
                // The machines button reports FromWIP as its source.
                Assert.Equal(ScheduleControlSource.FromWIP, machinesFrom);
                Assert.False(strip.Items["ToolStripButtonReports"].Enabled);
            }
        }

        // A completion date moved four days later: each completed work order moves by its distance from the new date,
        // and the start dates are recalculated as chosen.
        [Fact]
        public void CompletionChangeMovesTheWorkOrders()
        {
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            var initial = new DateTime(2025, 3, 10);
            using (var form = new FormChangeCompletion(null, initial, new CompletedOrders(), new SchedulerConfiguration(), app,
                new List<string> { "A", "B" }, new ArrayList(), new MasterSchedule(), false))
            {
                form.Show();
                ((DateTimePicker)form.Controls.Find("dtCompletionDate", true)[0]).Value = initial.AddDays(4);
                ((RadioButton)form.Controls.Find("radioAll", true)[0]).Checked = true;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(4, form.DaysChanged);
                // The new date is 14 March, so A, completed on 2 March, moves 12 days and B,
                // completed on 5 March, moves 9, while the overall change stays 4.
                Assert.Equal(12, form.DaysChangedByWO["A"]);
                Assert.Equal(9, form.DaysChangedByWO["B"]);
                // Checking radioAll gives the All recalculation of start dates.
                Assert.Equal(StartDateRecalculation.All, form.startDateRecalculation);
            }
        }

        private class CompletedOrders : BaseDataAccess
        {
            public override WorkOrder GetWorkOrderByWorkOrderID(string workOrderID)
            {
                // Work order A completed on 2 March; any other ID completed on 5 March.
                return new WorkOrder { CompletedDate = new DateTime(2025, 3, workOrderID == "A" ? 2 : 5) };
            }
        }
    }
}
