using System.Collections;
using System.IO;
using System.Reflection;
using Moq;
using Xunit;
using ZALDETIA.SchedulerNET;
using ZALDETIA.View;

namespace Suite.Tests
{
    public class KvalMachineIntegrationTests
    {
        private static ICreateMachineIntegrationFile2 CreateKval()
        {
            // As the scheduler creates a machine's integration: by the assembly and class the machine names.
            return (ICreateMachineIntegrationFile2)Assembly.Load("ZALDETIA.SchedulerNET.KvalMachineIntegration")
                .CreateInstance("ZALDETIA.SchedulerNET.KvalMachineIntegration", true);
        }

        // With a view in use that holds no rows, the batch writes nothing and counts as done; without one, the batch's
        // assemblies for the machine are read, and with no output folder nothing can be written: refused.
        [Fact]
        public void AnEmptyViewWritesNothingAndNoOutputFolderIsRefused()
        {
            var dataAccess = new Mock<BaseDataAccess>();
            ICreateMachineIntegrationFile2 kval = CreateKval();
            kval.DataAccess = dataAccess.Object;
            kval.CurrentViewType = ViewTypes.AssemblyToSchedule;
            Assert.Equal("Kval.txt", kval.DefaultFileName1);

            kval.UseView = true;
            Assert.True(kval.CreateOutputFile("12", "3", new ArrayList()));
            dataAccess.Verify(d => d.GetAssemblyIDsForMachineAndBatch(It.IsAny<string>(), It.IsAny<string>(), It.IsAny<ArrayList>(), It.IsAny<ViewTypes>()), Times.Never());

            kval.UseView = false;
            dataAccess.Setup(d => d.GetAssemblyIDsForMachineAndBatch("12", "3", It.IsAny<ArrayList>(), ViewTypes.AssemblyToSchedule))
                .Returns(new ArrayList { new AssemblyBatch { AssemblySequenceID = 40, BatchNumber = "B12" } });
            Assert.False(kval.CreateOutputFile("12", "3", new ArrayList()));
            dataAccess.Verify(d => d.GetAssemblyIDsForMachineAndBatch("12", "3", It.IsAny<ArrayList>(), ViewTypes.AssemblyToSchedule), Times.Once());
        }
    }
}
