using System.Collections;
using System.Collections.Generic;
using Moq;
using Xunit;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class BaseBinLogicRestartTests
    {
        // Set up with plain numbers (no scheduler configuration), a batch larger than a cart starts the next cart at the
        // starting bin, and the next batch takes a new cart that starts at the starting bin too.
        [Fact]
        public void BatchesSetUpWithoutAConfigurationStartEachCartAtTheStartingBin()
        {
            var placed = new List<string>();
            var dataAccess = new Mock<BaseDataAccess>();
            dataAccess.Setup(d => d.UpdateAssemblyViewItemPMS(It.IsAny<ArrayList>(), It.IsAny<string>(), It.IsAny<string>()))
                .Callback<ArrayList, string, string>((items, bin, cart) =>
                    placed.Add(((AssemblySequence)items[0]).AssemblySequenceID + ":" + cart + "/" + bin));
            var logic = new BaseBinLogic();
            logic.Initialize("", 3, 1, 7, dataAccess.Object);

            Assert.True(logic.CreateBinsPMS(new ArrayList { new AssemblySequence { AssemblySequenceID = 1 }, new AssemblySequence { AssemblySequenceID = 2 },
                new AssemblySequence { AssemblySequenceID = 3 }, new AssemblySequence { AssemblySequenceID = 4 } }));
            Assert.True(logic.CreateBinsPMS(new ArrayList { new AssemblySequence { AssemblySequenceID = 5 } }));

            Assert.Equal(new[] { "1:7/1", "2:7/2", "3:7/3", "4:8/1", "5:9/1" }, placed);
        }
    }
}
