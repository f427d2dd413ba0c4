/*
 * Checks that a machine link ties a paperwork report to a machine in the release-to-WIP control,
 * hosted on a plain form. Machine 5 is linked to report 1, so checking report 1 in the paperwork
 * list must also check machine 5 in the machine tab. As a result, the checked paperwork and the
 * checked machines each hold exactly one item. The control then reports that machines are released
 * but labels are not.
 */
using System.Collections;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised;

namespace Suite.Tests
{
    public class ScheduleReleaseTests
    {
        // The release to WIP as a control: checking a paperwork report checks the machine linked to it in the machine tab,
        // and the release then takes that report and that machine, not the others.
        [Fact]
        public void ReleaseControlChecksTheLinkedMachine()
        {
            var paperwork = new ArrayList { new SchedulerActiveReport { ID = "1", Name = "Pack list" }, new SchedulerActiveReport { ID = "2", Name = "Cut sheet" } };
            var machines = new ArrayList { new MachineSchedule { MachineID = 5, MachineName = "Saw" }, new MachineSchedule { MachineID = 6, MachineName = "Welder" } };
            // A Machine link from machine 5 to report 1; checking the report follows the link back
            // to the machine.
            var link = new LinkToReportListGroup { ScheduleLinkType = ScheduleLinkType.Machine };
            link.LinkToReportList.Add(new LinkToReport { FromItemID = 5, ToItemID = 1 });
            var assemblies = new ArrayList { new AssemblySequenceArray { AssemblySequenceID = 40, WorkOrderNumber = "WO-9", SequenceNumber = 1 } };
            using (var form = new Form())
            using (var release = new ReleaseToWIPControl())
            {
                form.Controls.Add(release);
                // Only the paperwork, the machines, the one assembly and the link carry data; the
                // other lists are empty.
                release.InitializeComponentForRelease(null, ZALDETIA.View.ViewTypes.Assembly, "3", 0, assemblies, paperwork, machines,
                    new ArrayList(), new ArrayList(), new SchedulerConfiguration(), new LinkToReportListGroupList { link });
                form.Show();
                // The paperwork list is the first child control of paperworkRelease1.
                ListView paperworkList = (ListView)form.Controls.Find("paperworkRelease1", true)[0].Controls[0];
                paperworkList.Items[0].Checked = true;

                Assert.Single(release.GetCheckedItemsPaperWorks());
                ArrayList checkedMachines = release.GetCheckedItemsMachines();
                Assert.Single(checkedMachines);
                // Welder, machine 6, has no link, so only Saw with ID 5 is checked.
                Assert.Equal(5, ((MachineSchedule)checkedMachines[0]).MachineID);
                Assert.True(release.ReleaseMachines());
                Assert.False(release.ReleaseLabels());
            }
        }
    }
}
