using System;
using System.Collections;
using System.Linq;
using System.Reflection;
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
        // A click on a day's date, not on one of its shifts, lists the schedules that start that day and shows the
        // first (lead time 2 before Monday the 11th: Thursday the 7th).
        [Fact]
        public void ClickingADaysDateShowsTheScheduleThatStartsThatDay()
        {
            var model = ModelCalenderControlTests.Model.Create(new MasterSchedule { ScheduleID = 3, Name = "Glazing", LeadTime = 2 });
            ModelCalenderControl control = new ModelCalenderControl();
            control.Initialize(new BaseDataAccess(), model, new DateTime(2024, 3, 11), new ArrayList { new ViewTag { SequenceID = "WO9" } });
            using (Form form = ModelCalenderControlTests.Host(control))
            {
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
