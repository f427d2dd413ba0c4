using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.History;
using Xunit;

namespace Suite.Tests
{
    public class HistoryTests
    {
        [Fact]
        public void HistoryGroupsRoundTripThroughTheirXmlAndTheFirstValueOfAnEntryWins()
        {
            HistoryGroups groups = new HistoryGroups();
            groups.AddEntry("Shipping", "Ship", "City", "ShipCity", "Springfield");
            groups.AddEntry("Shipping", "Ship", "City", "ShipCity", "Shelbyville");
            groups.AddEntry("Dates", "Dates", "Order Date", "OrderDate", "2026-01-02", HistoryDetailHandling.Date);

            HistoryGroups read = new HistoryGroups();
            read.LoadSerialization(groups.GetSerialization());

            Assert.Equal("Springfield", read["Ship"].HistoryEntries["ShipCity"].Data);
            Assert.Equal(HistoryDetailHandling.Date, read["Dates"].HistoryEntries["OrderDate"].Handling);
        }
    }
}
