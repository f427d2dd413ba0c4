/*
 * Checks history groups and line master history. Groups written with GetSerialization and read
 * back with LoadSerialization must keep their entries. A repeated entry key keeps its first value,
 * and an entry's handling survives the round trip. A history service built with no configuration
 * must turn a line master that has a stored snapshot but no new one into NONE entries.
 */
using System;
using System.Linq;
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
            // This has the same group and entry key as the line before, so "Shelbyville" must not
            // replace "Springfield".
            groups.AddEntry("Shipping", "Ship", "City", "ShipCity", "Shelbyville");
            groups.AddEntry("Dates", "Dates", "Order Date", "OrderDate", "2026-01-02", HistoryDetailHandling.Date);

            HistoryGroups read = new HistoryGroups();
            read.LoadSerialization(groups.GetSerialization());

            // Groups are looked up by the second argument ("Ship"), and entries by the fourth
            // ("ShipCity").
            Assert.Equal("Springfield", read["Ship"].HistoryEntries["ShipCity"].Data);
            Assert.Equal(HistoryDetailHandling.Date, read["Dates"].HistoryEntries["OrderDate"].Handling);
        }

        // A line master's history with its stored snapshot but no new one: the master and its line are both entered as no
        // change (NONE).
        [Fact]
        public void AMasterWithAStoredSnapshotButNoNewOneEntersItsLinesAsNoChange()
        {
            var master = new clsLineItemMaster { Number = 1 };
            var line = new clsLineItem { Number = 1 };
            master.AddLineItem(line);
            var stored = new LineItemMasterHistory { LineNumberForDisplay = 1 };
            // The stored snapshot lists the line by its ID with number 1, matching the line added
            // to the master.
            stored.LineItemHistory.AddLineItemHistory(line.LineItemID, 1);
            var history = new HistoryService(new HistoryServiceConfiguration(null, ""));

            // Only the master and the stored serialization are given; every other history input is
            // null.
            HistoryEntryList entries = history.GenerateLineItemMasterHistory(Guid.NewGuid(), Guid.NewGuid(), master, null,
                stored.GetSerialization(), null, null, null, null, null, null);

            // Exactly two entries must come back, and both must be NONE.
            Assert.Equal(new[] { HistoryAction.NONE, HistoryAction.NONE }, entries.Select(e => e.HistoryAction).ToArray());
        }
    }
}
