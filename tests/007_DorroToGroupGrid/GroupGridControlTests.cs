using System;
using System.Collections.Generic;
using DorroTo.GroupGrid;
using DorroTo.GroupGrid.Aggregates;
using TenTec.Windows.iGridLib;
using Xunit;

namespace Suite.Tests
{
    public class GroupGridControlTests
    {
        private class Upper : IGroupGridCellFormatter
        {
            public CellImageDisplayStyle DisplayStyle { get { return CellImageDisplayStyle.Text; } }
            public GroupGridCellFormat FormatAppearance(GroupGridCellFormat f) { return f; }
            public GroupGridCellFormat FormatValue(GroupGridCellFormat f)
            {
                f.CurrentValue.Value = f.CurrentValue.Value.ToString().ToUpper();
                return f;
            }
        }

        private static GroupGridControl Load(bool checkBoxes, params string[] names)
        {
            var grid = new GroupGridControl();
            grid.CheckBoxBehavior = new CheckBoxBehavior(checkBoxes);
            grid.Columns.Add(new GroupGridColumn { Key = "Name", Name = "Name", SortIndex = 1, CellFormatProvider = new Upper() });
            grid.Columns.Add(new GroupGridColumn { Key = "Qty", Name = "Qty", CollectionIndex = 1, SortIndex = 0, SortOrder = iGSortOrder.Descending });
            for (int i = 0; i < names.Length; i++)
                grid.AddRow(new[] { new GroupGridCellInfo(names[i], grid.Columns[0]), new GroupGridCellInfo(i, grid.Columns[1]) }, i);
            return grid;
        }

        [Fact]
        public void AddRowFillsCellsThroughFormatters()
        {
            using (var grid = Load(false, "oak", null))
            {
                Assert.Equal(2, grid.Rows.Count);
                Assert.Equal("OAK", grid.Rows[0].Cells["Name"].Value);
                Assert.Equal(1, grid.Rows[1].Cells["Qty"].Value);
                Assert.Equal("NOT FOUND", grid.Rows[1].Cells["Name"].Value);
                Assert.Equal(1, grid.Rows[1].Tag);
            }
        }

        [Fact]
        public void ChecksFollowSelectionAndCommands()
        {
            using (var grid = Load(true, "a", "b", "c"))
            {
                grid.Rows[1].Selected = true;
                grid.CheckSelection();
                Assert.Equal(new[] { grid.Rows[1] }, grid.CheckedRows);
                grid.CheckAll();
                Assert.Equal(3, grid.CheckedRows.Count);
                grid.CheckBoxBehavior.InvertCheckOnSelect = true;
                grid.CheckSelection(true);
                Assert.Equal(2, grid.CheckedRows.Count);
                grid.UncheckAll();
                grid.CheckBoxBehavior.InvertCheckOnSelect = false;
                grid.CheckBoxBehavior.CheckOnSelect = true;
                grid.SelectRange(0, 1);
                Assert.Equal(2, grid.CheckedRows.Count);
            }
        }

        [Fact]
        public void SortComesFromColumnsInSortIndexOrder()
        {
            using (var grid = Load(false, "a"))
            {
                Assert.Equal("Qty (Dsc) Name (Asc) ", grid.GetSortDescription());
                grid.Clear();
                Assert.False(grid.IsSorted);
            }
        }

        [Fact]
        public void QuoteNumbersSortInternalPlainThenRevisions()
        {
            var list = new List<string> { "100", "99-2", "99", "INT7", "99-1" };
            list.Sort(new SortByQuoteNumberComparer().Compare);
            Assert.Equal(new[] { "INT7", "99", "99-1", "99-2", "100" }, list);
        }

        [Fact]
        public void NestedAggregatesRollUpIntoParent()
        {
            var parent = AggregateFactory.GetAggregate(AggregateAction.NumericSum);
            var child = AggregateFactory.GetAggregate(parent);
            child.Add(2.5);
            child.Add("4");
            parent.Add("x");
            Assert.Equal("6.5", child.GetFormattedValue());
            Assert.Equal("6.5", parent.GetFormattedValue());
        }

        [Fact]
        public void SumOfAGroupBelowZeroShowsTheNegativeTotal()
        {
            var sum = AggregateFactory.GetAggregate(AggregateAction.NumericSum);
            sum.Add(2.5);
            sum.Add("-4");
            Assert.Equal("-1.5", sum.GetFormattedValue());
        }

        [Fact]
        public void SelectRangeSelectsTheGivenNumberOfRows()
        {
            using (var grid = Load(false, "a", "b", "c"))
            {
                grid.SelectRange(0, 2);
                Assert.Equal(2, grid.SelectedRows.Count);
            }
        }

        [Fact]
        public void YesNoAggregatesSkipEmptyValues()
        {
            var any = AggregateFactory.GetAggregate(AggregateAction.YesNoAny);
            var all = AggregateFactory.GetAggregate(AggregateAction.YesNoAll);
            foreach (object value in new object[] { null, "Yes" })
            {
                any.Add(value);
                all.Add(value);
            }
            Assert.Equal("Yes", any.GetFormattedValue());
            Assert.Equal("Yes", all.GetFormattedValue());
        }
    }
}
