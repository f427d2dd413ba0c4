/*
 * Checks that HistoryEntryList.Sort puts entries in DateEntered order, whatever their source. The
 * entries are added out of date order and the work order entry is not first, so neither insertion
 * order nor source order would pass.
 */
using System;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class WorkOrderHistoryTests
    {
        // A work order's history, gathered from its work order, assembly and part entries, reads oldest first.
        [Fact]
        public void HistoryEntriesSortOldestFirst()
        {
            var history = new HistoryEntryList();
            history.Add(new HistoryEntry { Title = "Rework", Source = HistorySources.Assembly, DateEntered = new DateTime(2024, 3, 5) });
            history.Add(new HistoryEntry { Title = "Scheduled", Source = HistorySources.WorkOrder, DateEntered = new DateTime(2024, 3, 1) });
            history.Add(new HistoryEntry { Title = "Part cut", Source = HistorySources.Part, DateEntered = new DateTime(2024, 3, 3) });

            // Sort uses the entries' own comparison, which the assert expects to follow the entry
            // date.
            history.Sort();

            Assert.Equal(new[] { "Scheduled", "Part cut", "Rework" }, new[] { history[0].Title, history[1].Title, history[2].Title });
        }
    }
}
