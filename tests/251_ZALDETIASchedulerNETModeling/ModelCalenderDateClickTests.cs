using System;
using System.Collections;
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

namespace Suite.Tests
{
    public class ModelCalenderDateClickTests
    {
        // Work days Monday to Friday with one day shift; one selected schedule; no station capacity.
        private class Model : ModelDataAccess
        {
            public Model() : base(null, null, null) { }

            public override MasterScheduleList GetMasterScheduleForAssemblies(ArrayList Assemblies)
            {
                MasterScheduleList list = new MasterScheduleList();
                list.Add(new MasterSchedule { ScheduleID = 3, Name = "Glazing", LeadTime = 2 });
                return list;
            }
            public override bool ValidWorkDay(DateTime Date) { return Date.DayOfWeek != DayOfWeek.Saturday && Date.DayOfWeek != DayOfWeek.Sunday; }
            public override ShiftInstanceDataList GetShiftsForDay(DateTime SelectedDay)
            {
                ShiftInstanceDataList shifts = new ShiftInstanceDataList();
                if (ValidWorkDay(SelectedDay))
                    shifts.Add(new ShiftInstanceData { ShiftID = "1", ShiftInstanceID = "D" + SelectedDay.Day, Name = "Day", Duration = 8 });
                return shifts;
            }
            public override WorkstationList GetSelectedWorkCentersForSchedule(string MasterScheduleID, ArrayList alWorkOrderIDs, string ShiftID, DateTime SelectedDate) { return new WorkstationList(); }
            public override WorkstationList GetScheduledWorkCentersForSchedule(string MasterScheduleID, DateTime SelectedDate, string ShiftID) { return new WorkstationList(); }
            public override WorkstationList GetWIPWorkCentersForSchedule(string MasterScheduleID, DateTime SelectedDate, string ShiftID) { return new WorkstationList(); }
            public override WorkstationList GetScheduledWorkCentersForShiftInstance(DateTime SelectedDate, string ShiftID) { return new WorkstationList(); }
            public override WorkstationList GetWIPWorkCentersForShiftInstance(DateTime SelectedDate, string ShiftID) { return new WorkstationList(); }
        }

        // A click on a day's date, not on one of its shifts, lists the schedules that start that day and shows the
        // first (lead time 2 before Monday the 11th: Thursday the 7th).
        [Fact]
        public void ClickingADaysDateShowsTheScheduleThatStartsThatDay()
        {
            Model model = (Model)FormatterServices.GetUninitializedObject(typeof(Model));
            ModelCalenderControl control = new ModelCalenderControl();
            control.Initialize(new BaseDataAccess(), model, new DateTime(2024, 3, 11), new ArrayList { new ViewTag { SequenceID = "WO9" } });
            using (Form form = new Form { ClientSize = new Size(488, 552) })
            {
                control.Dock = DockStyle.Fill;
                form.Controls.Add(control);
                form.Show();
                Application.DoEvents();
                MasterScheduleData shown = null;
                control.ScheduleSelected += data => shown = data;
                MyMonthCalendar calendar = (MyMonthCalendar)control.Controls.Find("myMonthCalendar1", true)[0];
                // The 7th's date, above its shift bars: seven columns under a 20 pixel header, six rows.
                int width = calendar.ClientSize.Width / 7, height = (calendar.ClientSize.Height - 20) / 6;
                int slot = 6 + (int)new DateTime(2024, 3, 1).DayOfWeek;

                typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(calendar,
                    new object[] { new MouseEventArgs(MouseButtons.Left, 1, slot % 7 * width + width / 2, 20 + slot / 7 * height + 8, 0) });

                Assert.Equal("Glazing", shown.Name);
                Assert.Equal(new DateTime(2024, 3, 7), shown.StartDate.Date);
                Assert.Single(((ListView)control.Controls.Find("listDates", true)[0]).Items.Cast<ListViewItem>());
            }
        }
    }
}
