/*
 * Tests the scheduler's main control on a plain form, from choosing a schedule to releasing
 * pending assemblies as a batch. ShowSchedules gives the user security XML with the release right,
 * initializes the control, selects the first tree node and runs Find. That leaves three pending
 * assemblies from PlantSchedules in the grid. The release test answers the release dialog from a
 * timer that watches Application.OpenForms, so OK can be clicked while that dialog runs inside the
 * button click. PlantSchedules records what reaches ReleaseScheduleToWIP. The second test reads
 * the pending control's selection directly to show that the held assembly is dropped.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using DorroTo.GroupGrid;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised;
using ZALDETIA.User;
using ZALDETIA.View;

namespace Suite.Tests
{
    public class ScheduleMainControlTests
    {
        // The schedules' main control as a host shows it: the schedule chosen in its tree and found, its pending assemblies
        // listed; two of them selected and released to WIP from the pending tab, on the release dialog's start and shift.
        [Fact]
        public void PendingAssembliesAreReleasedToWIPInABatch()
        {
            // A new data layer for each test, so Released, Batch and ShiftID start out null.
            var data = new PlantSchedules();
            using (var form = new Form { Width = 1000, Height = 700 })
            using (var schedules = ShowSchedules(form, data))
            {
                GroupGridControl grid = PendingGrid(schedules);
                // One row for each pending assembly: 41, 42 and 43.
                Assert.Equal(3, grid.Rows.Count);
                grid.Rows[0].Selected = true;
                // Rows 0 and 2 are assemblies 41 and 43; row 1, the held 42, stays unselected.
                grid.Rows[2].Selected = true;

                // A Windows Forms timer, so Tick runs on the UI thread and can find the release
                // dialog while it is open, checking every 100 ms.
                var dialogs = new Timer { Interval = 100 };
                dialogs.Tick += delegate
                {
                    FormRelease release = Application.OpenForms.OfType<FormRelease>().FirstOrDefault();
                    if (release != null)
                    {
                        // Stopped before clicking, so OK is pressed only once.
                        dialogs.Stop();
                        ((Button)release.Controls.Find("btnOK", true)[0]).PerformClick();
                    }
                };
                dialogs.Start();
                // btnRelease sits on a toolstrip inside the pending control, so the Button helper
                // searches that control's strips by item name.
                Button(schedules.Controls.Find("pendingControl1", true)[0], "btnRelease").PerformClick();

                // IDs 41 and 43 reach the data layer with batch name B-7 from GetNextBatchNumber
                // and the ID of Day, the only shift GetAllCompanyShifts offers.
                Assert.Equal(new[] { "41", "43" }, data.Released.Cast<string>());
                Assert.Equal("B-7", data.Batch.Name);
                Assert.Equal(data.Day.ID.ToString(), data.ShiftID);
            }
        }

        // The pending list keeps held assemblies out of what it hands on: a held one selected with another is not released.
        [Fact]
        public void HeldAssembliesStayOutOfTheRelease()
        {
            var data = new PlantSchedules();
            using (var form = new Form { Width = 1000, Height = 700 })
            using (var schedules = ShowSchedules(form, data))
            {
                GroupGridControl grid = PendingGrid(schedules);
                // Held assembly 42 is selected together with assembly 43.
                grid.Rows[1].Selected = true;
                grid.Rows[2].Selected = true;
                var pending = (PendingControl)schedules.Controls.Find("pendingControl1", true)[0];

                // Only 43 comes back, because the held assembly is dropped from the selection.
                Assert.Equal(new[] { "43" }, pending.GetSelectedItems().Cast<IViewTag>().Select(t => t.SequenceID));
            }
        }

        private static MainSchedulesControl ShowSchedules(Form form, PlantSchedules data)
        {
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            // The user's security XML sets MPSchReleaseToWIPBatch to true, the right the release
            // test uses.
            app.User = new clsUser { UserID = Guid.NewGuid(), SecurityXML = "<Security><MPSchReleaseToWIPBatch value=\"true\"/></Security>" };
            var config = new SchedulerConfiguration { ShowTabAllOnSchedule = true, ShowTabCompleteOnSchedule = true };
            data.Initialize(config, app.User);
            var schedules = new MainSchedulesControl { Dock = DockStyle.Fill };
            form.Controls.Add(schedules);
            schedules.Initialize(app, data, config, false, new ZALDETIA.InventoryManager.ApplicationObject());
            form.Show();
            var tree = (TreeView)schedules.Controls.Find("tvSchedules", true)[0];
            tree.SelectedNode = tree.Nodes[0];
            var filters = (ToolStrip)schedules.Controls.Find("toolStripFilters", true)[0];
            // Find loads the chosen schedule; DoEvents then runs the queued messages so the grid
            // is filled before the tests read it.
            filters.Items["btnFind"].PerformClick();
            Application.DoEvents();
            return schedules;
        }

        private static GroupGridControl PendingGrid(MainSchedulesControl schedules)
        {
            return (GroupGridControl)schedules.Controls.Find("pendingControl1", true)[0].Controls.Find("grdViewGrid", true)[0];
        }

        /// <summary>
        /// Searches every ToolStrip named ToolStrip1 under the given control and returns the first
        /// item with that name, or null if none has it.
        /// </summary>
        private static ToolStripItem Button(Control tab, string name)
        {
            foreach (ToolStrip strip in tab.Controls.Find("ToolStrip1", true).OfType<ToolStrip>())
                if (strip.Items.ContainsKey(name))
                    return strip.Items[name];
            return null;
        }

        // A plant's one assembly schedule with three pending assemblies (the second held), a day shift, and the release.
        private class PlantSchedules : BaseDataAccess
        {
            /// <summary>
            /// Readonly, so the shift handed out by GetAllCompanyShifts keeps the ID the release
            /// test compares against.
            /// </summary>
            public readonly NameGUID Day = new NameGUID { Name = "Day", ID = Guid.NewGuid() };
            /// <summary>
            /// Set by ReleaseScheduleToWIP, together with Batch and ShiftID, and then read by the
            /// release test.
            /// </summary>
            public ArrayList Released;
            public ViewBatch Batch;
            public string ShiftID;

            private static MasterSchedule Line()
            {
                return new MasterSchedule { ScheduleID = 3, Name = "Line 1", ScheduleType = ScheduleTypes.Assembly, BinningAssembly = "", BinningClass = "" };
            }

            public override MasterScheduleList GetAllMasterSchedules(bool activeOnly, bool byUser, string userID)
            {
                return new MasterScheduleList { Line() };
            }

            public override ParentMasterScheduleList GetAllParentMasterSchedules(bool activeOnly)
            {
                return new ParentMasterScheduleList();
            }

            public override MasterScheduleList GetRelatedSchedulesCount(int scheduleID, string userID)
            {
                return new MasterScheduleList { Line() };
            }

            /// <summary>
            /// Ignores every filter and fills the view with one item per ID. Each field's value is
            /// the field name plus the ID, and only 42 is marked Hold.
            /// </summary>
            public override void GetAssemblySequenceViewItemsWithPaging(IView view, int scheduleID, AssemblyStatus status, bool showAll, DateTime startDate,
                DateTime endDate, FilterTypeDateSchedule dateFilter)
            {
                view.ViewItems.Clear();
                foreach (string id in new[] { "41", "42", "43" })
                {
                    var item = new ViewItem { Tag = new AssemblyViewTag { ID = id, SequenceID = id, WorkOrderID = "9", Number = "WO-9", Hold = id == "42" } };
                    foreach (ViewField field in view.Fields)
                        item.Fields.Add(new ViewValue { Value = field.Name + " " + id });
                    view.ViewItems.Add(item);
                }
                // The paging count is set to the three items just added.
                view.Paging.ItemCount = view.ViewItems.Count;
            }

            public override string GetNextBatchNumber(int scheduleID) { return "B-7"; }

            public override object GetAllCompanyShifts()
            {
                var shifts = new NameGUIDList();
                shifts.Add(Day);
                return shifts;
            }

            public override ArrayList GetScheduleReportsForMasterSchedule(int scheduleID, ArrayList reportTypes, string userID) { return new ArrayList(); }
            public override ArrayList GetMachinesScheduleForMasterScheduleByScheduleID(int scheduleID) { return new ArrayList(); }
            public override List<string> GetStartedItemsToBeReleased(object ids, ScheduleTypes scheduleType, MasterSchedule schedule) { return new List<string>(); }
            /// <summary>
            /// Returns a fixed filter ID for any list of IDs, and purging that ID does nothing.
            /// </summary>
            public override string PopulateViewFilterIDs(ArrayList ids) { return "F-1"; }
            public override void PurgeViewFilterIDs(string filterID) { }
            public override void SavePerformanceData(List<PerformanceData> timings) { }

            public override void ReleaseScheduleToWIP(ref object ids, ref ViewBatch batch, string userID, string machineID, string shiftID,
                ScheduleTypes scheduleType, int scheduleID)
            {
                // Keeps the IDs, the batch and the shift for the asserts, then sets the batch ID
                // to 70 through the ref parameter.
                Released = (ArrayList)ids;
                Batch = batch;
                ShiftID = shiftID;
                batch.ID = "70";
            }

            /// <summary>
            /// One row with BID 70, the ID just given to the released batch, whatever name is asked
            /// for.
            /// </summary>
            public override DataTable GetBatchesProcessed(int scheduleID, string batchName)
            {
                var table = new DataTable();
                table.Columns.Add("BID");
                table.Rows.Add("70");
                return table;
            }
        }
    }
}
