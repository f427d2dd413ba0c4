using System.Collections;
using System.Collections.Generic;
using Moq;
using Xunit;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class BaseBinLogicTests
    {
        // The binning module a schedule names, created by its names as the scheduler does, fills the bins of a cart in
        // turn, starts the next cart at the first bin again, and refuses a batch with no items.
        [Fact]
        public void BatchItemsFillTheBinsOfACartThenTheNextCart()
        {
            var placed = new List<string>();
            var dataAccess = new Mock<BaseDataAccess>();
            dataAccess.Setup(d => d.UpdateAssemblyViewItemPMS(It.IsAny<ArrayList>(), It.IsAny<string>(), It.IsAny<string>()))
                .Callback<ArrayList, string, string>((items, bin, cart) =>
                    placed.Add(((AssemblySequence)items[0]).AssemblySequenceID + ":" + cart + "/" + bin));
            var logic = (IBinLogic)System.Reflection.Assembly.Load("ZALDETIA.SchedulerNET.BaseBinLogic")
                .CreateInstance("ZALDETIA.SchedulerNET.BaseBinLogic", true);
            logic.Initialize(dataAccess.Object, new SchedulerConfiguration { BinsPerCart = 3, StartingBinNumber = 1, StartingCartNumber = 7 });
            var batch = new ArrayList();
            for (int i = 1; i <= 5; i++)
                batch.Add(new AssemblySequence { AssemblySequenceID = i });

            Assert.True(logic.CreateBinsPMS(batch));
            Assert.Equal(new[] { "1:7/1", "2:7/2", "3:7/3", "4:8/1", "5:8/2" }, placed);
            Assert.False(logic.CreateBinsPMS(new ArrayList()));
            Assert.Equal(5, placed.Count);
        }
    }
}
