/*
 * Shows the resource groups form for group 0, whose mocked data holds one stored unavailable day.
 * The test goes to the availability calendar and releases that day, then marks it unavailable
 * again, checking the button's caption and the calendar's day styles after each step.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MindFusion.Scheduling.WinForms;
using Moq;
using ResourceScheduling;
using ResourceSchedulingClassLibrary;
using Xunit;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class ResourceGroupsFormReblockTests
    {
        // A stored day released in the dialog and then marked unavailable again shows as unavailable once more.
        [Fact]
        public void AReleasedStoredDayMarkedUnavailableAgainIsShownUnavailable()
        {
            // Ten days ahead, so the stored date lies in the future.
            DateTime stored = DateTime.Today.AddDays(10);
            var data = new Mock<IResourceSchedulingDataAccess>();
            data.Setup(d => d.GetSchedulableUsers(0)).Returns(new List<ContactObject>());
            data.Setup(d => d.GetUnavailableDatesForResourceGroup(0, false)).Returns(new List<DateTime> { stored });

            using (var form = new ResourceGroupsForm())
            {
                // Group 0 and the false flag match the mocked calls, so the stored date and an
                // empty user list are what the form loads.
                form.Initialize(null, data.Object, Color.White, false, 0);
                form.Show();
                var tabs = (TabControl)form.Controls.Find("tabUses", true)[0];
                tabs.SelectedTab = (TabPage)form.Controls.Find("tpAvailability", true)[0];
                var calendar = (Calendar)form.Controls.Find("mfAvailability", true)[0];
                var button = (Button)form.Controls.Find("btnAvailability", true)[0];

                // The end of a selection lies past its last day, so this selects the stored day
                // alone.
                calendar.Selection.Set(stored, stored.AddDays(1), null, null, null, null);
                // A selection that holds only stored days offers to release them.
                Assert.Equal("Mark as Available", button.Text);
                button.PerformClick();
                // Releasing the only stored day leaves the calendar with no day styles.
                Assert.Empty(calendar.DayStyles);

                calendar.Selection.Set(stored, stored.AddDays(1), null, null, null, null);
                // After the release the same day counts as available, so the caption turns back to
                // marking it unavailable.
                Assert.Equal("Mark as Unavailable", button.Text);
                button.PerformClick();
                // Exactly one style comes back, starting on the stored day.
                Assert.Equal(new[] { stored }, calendar.DayStyles.Select(s => s.From));
            }
        }
    }
}
