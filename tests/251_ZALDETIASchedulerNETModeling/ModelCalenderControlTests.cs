/*
 * Drives the scheduler's model calendar control against an in-memory Model that overrides
 * ModelDataAccess with fixed shifts, schedules and workstation capacities. Each test calls
 * Initialize with a completion date and the selected work orders, and most then host the control
 * in a shown form so the month calendar lays out its cells. The tests raise the calendar's
 * protected mouse-up or drag-drop handlers by reflection, at points worked out from the grid the
 * calendar is drawn on. Whatever the control then selects arrives through ScheduleSelected, which
 * the tests capture and check. ShiftPoint's geometry has to match the calendar's drawing, or a
 * click lands on the wrong day or shift.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.Modeling;
using ZALDETIA.View;
using ZALDETIA.WinControls;
using ZALDETIA.WinControls.Component;

namespace Suite.Tests
{
    public class ModelCalenderControlTests
    {
        // The scheduler's model, kept in memory: work days Monday to Friday, each with a day and a night shift; the
        // selected work orders' schedules with their lead times; a saw and a glass station's capacity.
        internal class Model : ModelDataAccess
        {
            /// <summary>
            /// Create does not call this; it exists so the type can be built normally, handing the
            /// base null for all three arguments.
            /// </summary>
            public Model() : base(null, null, null) { }
            public List<MasterSchedule> Schedules;
            public ArrayList AskedFor;

            public static Model Create(params MasterSchedule[] schedules)
            {
                // GetUninitializedObject runs no constructor, the base one included, so only the
                // fields set here hold values; AskedFor stays null until the control asks for
                // schedules.
                Model model = (Model)FormatterServices.GetUninitializedObject(typeof(Model));
                model.Schedules = schedules.ToList();
                return model;
            }

            public override MasterScheduleList GetMasterScheduleForAssemblies(ArrayList Assemblies)
            {
                // Kept so a test can check which work order IDs the control passed in.
                AskedFor = Assemblies;
                MasterScheduleList list = new MasterScheduleList();
                // Every call returns all the configured schedules, whatever assemblies are asked
                // for.
                list.AddRange(Schedules);
                return list;
            }
            /// <summary>
            /// Saturday and Sunday are the only non-work days; every other date counts.
            /// </summary>
            public override bool ValidWorkDay(DateTime Date) { return Date.DayOfWeek != DayOfWeek.Saturday && Date.DayOfWeek != DayOfWeek.Sunday; }
            public override ShiftInstanceDataList GetShiftsForDay(DateTime SelectedDay)
            {
                ShiftInstanceDataList shifts = new ShiftInstanceDataList();
                if (ValidWorkDay(SelectedDay))
                {
                    // Instance IDs are built from the day of the month, so 8 March's night shift
                    // is "N8"; they repeat from month to month, and the tests stay inside March.
                    shifts.Add(new ShiftInstanceData { ShiftID = "1", ShiftInstanceID = "D" + SelectedDay.Day, Name = "Day", Duration = 8 });
                    shifts.Add(new ShiftInstanceData { ShiftID = "2", ShiftInstanceID = "N" + SelectedDay.Day, Name = "Night", Duration = 8 });
                }
                return shifts;
            }
            /// <summary>
            /// idUsed alternates a boxed int ID and a boxed double capacity, so capacities must be
            /// written as doubles (3.0), because the cast unboxes to double; ID 10 becomes the Saw
            /// in Cutting, any other ID the Glass in Assembly, each with capacity 8.
            /// </summary>
            private static WorkstationList Stations(params object[] idUsed)
            {
                WorkstationList list = new WorkstationList();
                for (int i = 0; i < idUsed.Length; i += 2)
                {
                    int id = (int)idUsed[i];
                    list.Add(new Workstation { ID = id, Name = id == 10 ? "Saw" : "Glass", Dept = id == 10 ? "Cutting" : "Assembly", MaxCapacity = 8, CapacityUsed = (double)idUsed[i + 1] });
                }
                return list;
            }
            /// <summary>
            /// Per-schedule lists: only the saw is selected (3); the saw (5) and glass (2) are
            /// scheduled; only the glass has work in process (1).
            /// </summary>
            public override WorkstationList GetSelectedWorkCentersForSchedule(string MasterScheduleID, ArrayList alWorkOrderIDs, string ShiftID, DateTime SelectedDate) { return Stations(10, 3.0); }
            public override WorkstationList GetScheduledWorkCentersForSchedule(string MasterScheduleID, DateTime SelectedDate, string ShiftID) { return Stations(10, 5.0, 11, 2.0); }
            public override WorkstationList GetWIPWorkCentersForSchedule(string MasterScheduleID, DateTime SelectedDate, string ShiftID) { return Stations(11, 1.0); }
            /// <summary>
            /// When no schedule starts in a shift, these shift-instance lists are used instead: the
            /// saw with 4 scheduled and nothing in process.
            /// </summary>
            public override WorkstationList GetScheduledWorkCentersForShiftInstance(DateTime SelectedDate, string ShiftID) { return Stations(10, 4.0); }
            public override WorkstationList GetWIPWorkCentersForShiftInstance(DateTime SelectedDate, string ShiftID) { return Stations(); }
            public override AssemblySeqDataList GetSelectedWorkCentersForWorkStation(int WorkCenterID, string MasterScheduleID, ArrayList alWorkOrderIDs, string ShiftID, DateTime SelectedDate)
            {
                AssemblySeqDataList list = new AssemblySeqDataList();
                // One assembly per station, its ID being "A" plus the station ID, e.g. "A10" for
                // the saw.
                list.Add(new AssemblySeqData { ID = "A" + WorkCenterID, WorkCenterID = WorkCenterID });
                return list;
            }
        }

        private static MasterSchedule Schedule(int id, string name, int leadTime)
        {
            return new MasterSchedule { ScheduleID = id, Name = name, LeadTime = leadTime };
        }

        private static MyMonthCalendar Calendar(Control control)
        {
            // Find searches nested controls too; indexing [0] throws if no control of that name
            // exists.
            return (MyMonthCalendar)control.Controls.Find("myMonthCalendar1", true)[0];
        }

        private static Cell Day(MyMonthCalendar calendar, int day)
        {
            // Single throws unless exactly one cell shows that day number.
            return calendar.Days.Single(c => c.CellDate.Day == day);
        }

        // The point of a day's shift bar in the calendar: seven columns under a 20 pixel header, six rows, the shifts
        // 14 pixels each under the day's number.
        private static Point ShiftPoint(MyMonthCalendar calendar, int day, int shift)
        {
            // For March 2024, which starts on a Friday (DayOfWeek 5), day 7 gives slot 7 - 1 + 5 =
            // 11: column 11 % 7 = 4, row 11 / 7 = 1. The Y offset skips 16 pixels for the day's
            // number, then 14 per shift, and adds 7 to hit the bar's middle.
            int width = calendar.ClientSize.Width / 7, height = (calendar.ClientSize.Height - 20) / 6;
            int slot = day - 1 + (int)new DateTime(calendar.CurrentMonth.Year, calendar.CurrentMonth.Month, 1).DayOfWeek;
            return new Point(slot % 7 * width + width / 2, 20 + slot / 7 * height + 16 + shift * 14 + 7);
        }

        private static void Raise(Control control, string method, EventArgs e)
        {
            // OnMouseUp and OnDragDrop are protected on Control, so reflection calls them directly
            // and the calendar's overrides run without any real input.
            typeof(Control).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { e });
        }

        internal static Form Host(ModelCalenderControl control)
        {
            // A fixed client size fixes the docked calendar's size and so the cell sizes
            // ShiftPoint divides out.
            Form form = new Form { ClientSize = new Size(488, 552) };
            control.Dock = DockStyle.Fill;
            form.Controls.Add(control);
            // Showing the form and pumping messages lets the calendar get its real ClientSize and
            // cells before a test reads them.
            form.Show();
            Application.DoEvents();
            return form;
        }

        // A selection's schedule starts its lead time of work days before the completion date (Monday, lead time 2:
        // Thursday) in that day's first shift, marked there in the calendar; a click on that shift shows the
        // schedule with its stations' selected, scheduled and work in process capacity, by department.
        [Fact]
        public void ScheduleStartsLeadTimeWorkDaysBeforeCompletionAndShowsItsCapacity()
        {
            Model model = Model.Create(Schedule(3, "Glazing", 2));
            ModelCalenderControl control = new ModelCalenderControl();
            control.Initialize(new BaseDataAccess(), model, new DateTime(2024, 3, 11), new ArrayList { new ViewTag { SequenceID = "WO9" } });
            using (Form form = Host(control))
            {
                MyMonthCalendar calendar = Calendar(control);
                // The control passes each ViewTag's SequenceID to the model as the assembly list.
                Assert.Equal(new[] { "WO9" }, model.AskedFor.Cast<string>());
                Assert.NotNull(Day(calendar, 7).Shifts[0].ShiftIcon);
                Assert.Null(Day(calendar, 7).Shifts[1].ShiftIcon);
                Assert.Equal(new[] { Color.LightBlue, Color.LightGreen }, Day(calendar, 7).Shifts.Select(s => s.ShiftColor));
                // 9 March 2024 is a Saturday, so the model gives it no shifts.
                Assert.Empty(Day(calendar, 9).Shifts);
                Assert.True(calendar.Days.Where(c => c.CellDate.Day != 7).All(c => c.Shifts.All(s => s.ShiftIcon == null)));

                MasterScheduleData shown = null;
                control.ScheduleSelected += data => shown = data;
                Raise(calendar, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, ShiftPoint(calendar, 7, 0).X, ShiftPoint(calendar, 7, 0).Y, 0));

                Assert.Equal("Glazing", shown.Name);
                Assert.Equal(new DateTime(2024, 3, 7), shown.StartDate.Date);
                Assert.Equal("Day", shown.ShiftInstanceData.Name);
                // The model reports the saw first, yet Assembly's glass comes first, so the list
                // is ordered by department.
                Assert.Equal(new[] { "Assembly", "Cutting" }, shown.WorkCenterDataList.Select(w => w.Department));
                WorkCenterData glass = shown.WorkCenterDataList[0], saw = shown.WorkCenterDataList[1];
                // The glass is not in the selected list, so its selected capacity is 0; its
                // scheduled 2 and WIP 1 come from the per-schedule lists.
                Assert.Equal(new[] { 0.0, 2.0, 1.0 }, new[] { glass.SelectedCapacity, glass.ScheduledCapacity, glass.WIPCapacity });
                // The saw has no WIP entry, so its WIP is 0.
                Assert.Equal(new[] { 3.0, 5.0, 0.0 }, new[] { saw.SelectedCapacity, saw.ScheduledCapacity, saw.WIPCapacity });
                // Its assembly comes from GetSelectedWorkCentersForWorkStation, called with the
                // saw's ID 10.
                Assert.Equal("A10", saw.SelectedAssemblies.Single().ID);
                Assert.Single(control.GetScheduleData());
            }
        }

        // A schedule dropped on another day's shift starts there: its mark moves and it is shown in that shift. A shift
        // no schedule starts in shows that shift's capacity alone.
        [Fact]
        public void DroppingAScheduleOnAShiftMovesItsStart()
        {
            Model model = Model.Create(Schedule(3, "Glazing", 2));
            ModelCalenderControl control = new ModelCalenderControl();
            control.Initialize(new BaseDataAccess(), model, new DateTime(2024, 3, 11), new ArrayList { new ViewTag { SequenceID = "WO9" } });
            using (Form form = Host(control))
            {
                MyMonthCalendar calendar = Calendar(control);
                MasterScheduleData shown = null;
                control.ScheduleSelected += data => shown = data;

                // The 12th's night shift starts no schedule, so the selection has no name and
                // shows the shift instance's capacity: the saw's 4 scheduled.
                Raise(calendar, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, ShiftPoint(calendar, 12, 1).X, ShiftPoint(calendar, 12, 1).Y, 0));
                Assert.Null(shown.Name);
                Assert.Equal("Night", shown.ShiftInstanceData.Name);
                Assert.Equal(4.0, shown.WorkCenterDataList.Single().ScheduledCapacity);

                // DragEventArgs carries screen coordinates, unlike the mouse-up's client
                // coordinates, so the point is converted first.
                Point target = calendar.PointToScreen(ShiftPoint(calendar, 8, 1));
                // The dropped data is the schedule ID "3" as a string, which the drop matches to
                // Glazing.
                Raise(calendar, "OnDragDrop", new DragEventArgs(new DataObject(typeof(string).FullName, "3"), 0, target.X, target.Y, DragDropEffects.Move, DragDropEffects.Move));

                Assert.Equal("Glazing", shown.Name);
                Assert.Equal(new DateTime(2024, 3, 8), shown.StartDate.Date);
                // "N8" is the model's ID for the 8th's night shift.
                Assert.Equal("N8", shown.ShiftInstanceData.ShiftInstanceID);
                Assert.NotNull(Day(calendar, 8).Shifts[1].ShiftIcon);
                Assert.Null(Day(calendar, 7).Shifts[0].ShiftIcon);
            }
        }

        // A lead time of zero starts on the completion date, or the work day before it when that is no work day; a
        // negative lead time counts work days forward (Saturday, -1: Monday).
        [Fact]
        public void ZeroAndNegativeLeadTimesStartOnAWorkDay()
        {
            Model model = Model.Create(Schedule(3, "Glazing", 0), Schedule(4, "Packing", -1));
            ModelCalenderControl control = new ModelCalenderControl();
            // 9 March 2024 is a Saturday, and nothing is selected; the form is never shown,
            // because only the marks are read and nothing is clicked.
            control.Initialize(new BaseDataAccess(), model, new DateTime(2024, 3, 9), new ArrayList());

            MyMonthCalendar calendar = Calendar(control);
            // The lead time of zero on Saturday falls back to Friday the 8th; the 11th comes from
            // the -1 lead time.
            Assert.Equal(new[] { 8, 11 }, calendar.Days.Where(c => c.Shifts.Any(s => s.ShiftIcon != null)).Select(c => c.CellDate.Day));
        }
    }
}
