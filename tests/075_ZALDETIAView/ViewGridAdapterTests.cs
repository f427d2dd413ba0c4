using System;
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using DorroTo.GroupGrid;
using DorroTo.GroupGrid.Aggregates;
using TenTec.Windows.iGridLib;
using Xunit;
using ZALDETIA.View;
using ZALDETIA.View.ViewGridAdapter;

namespace Suite.Tests
{
    public class ViewGridAdapterTests
    {
        // A view as a scheduler screen hands it to the adapter: its fields, its rows, a filter on "Qty" and its sort.
        private class View : BaseView
        {
            public View() : base(ViewTypes.Shipping) { }
            public override bool DoesViewItemMatchFilter(ViewItem Item) { return (string)Item.Fields[1].Value != "0"; }

            public ViewItem Add(params object[] values)
            {
                var item = new ViewItem();
                foreach (object value in values)
                    item.Fields.Add(new ViewValue { Value = value });
                ViewItems.Add(item);
                return item;
            }
        }

        private class SortByQtyDescending : ISortByViewColumn, IComparer
        {
            public int SortField { get { return 1; } }
            public Type ColumnType { get { return typeof(int); } }
            public int Compare(object x, object y) { return 0; }
        }

        private static View ScheduleView()
        {
            var view = new View();
            view.Fields.Add(new ViewField { ID = "quote", Name = "Quote #", ColumnType = typeof(string), DefaultSortIndex = 0, DefaultSortOrder = SortOrder.Descending });
            view.Fields.Add(new ViewField { ID = "qty", Name = "Qty", ColumnType = typeof(int), DefaultSortIndex = -1, SummaryType = ViewFieldSummaryType.sum });
            view.Fields.Add(new ViewField { ID = "rush", Name = "Rush", ColumnType = typeof(bool), DefaultSortIndex = -1 });
            view.Add("1010-10\r\n", "3", "1");
            view.Add("1010-2", "0", "no");
            return view;
        }

        // The view's fields become the grid's columns and each item a row: rush flags read Yes/No, numbers as numbers,
        // text on one line; with the filter applied the items that fail it stay out.
        [Fact]
        public void AViewsItemsAreShownInTheGrid()
        {
            var grid = new GroupGridControl();
            var adapter = new ShippingViewGridAdapter(grid) { AutoGroup = false };
            View view = ScheduleView();
            adapter.LoadData(view);

            Assert.Equal(new[] { "quote", "qty", "rush" }, grid.Columns.Select(c => c.Key));
            Assert.Equal(new object[] { "1010-10 ", 3, "Yes" }, new[] { "quote", "qty", "rush" }.Select(k => grid.Rows[0].Cells[k].Value));
            Assert.Equal("No", grid.Rows[1].Cells["rush"].Value);
            Assert.Equal(AggregateAction.NumericSum, grid.Columns[1].AggregateAction);
            Assert.Same(view.ViewItems[1], adapter.GetAllItems()[1]);

            adapter.LoadData(view, true);
            Assert.Equal(1, adapter.GetItemCount());
            Assert.Equal(1, grid.Rows.Count);
        }

        // A further page adds only the items not yet shown; loading a page again starts over.
        [Fact]
        public void ANewPageAppendsAndAPageLoadedAgainStartsOver()
        {
            var grid = new GroupGridControl();
            var adapter = new ShippingViewGridAdapter(grid) { AutoGroup = false };
            View view = ScheduleView();
            adapter.LoadDataPage(view, 1);
            view.Add("1011-1", "5", "0");
            adapter.LoadDataPage(view, 2);
            Assert.Equal(3, grid.Rows.Count);
            Assert.Equal(3, adapter.GetItemCount());

            view.ViewItems.RemoveAt(0);
            adapter.LoadDataPage(view, 2);
            Assert.Equal(2, grid.Rows.Count);
            Assert.Equal("1010-2", grid.Rows[0].Cells["quote"].Value);
        }

        // Quote numbers sort by their dash-separated numbers, through the adapter's own comparer, which the group grid
        // knows by its name and leaves its order as is; a view's own sort replaces the fields' default sort.
        [Fact]
        public void QuoteNumbersSortByTheirNumbersAndAViewsOwnSortWins()
        {
            var grid = new GroupGridControl();
            var adapter = new ShippingViewGridAdapter(grid) { AutoGroup = false };
            adapter.LoadData(ScheduleView());
            GroupGridColumn quote = grid.Columns[0];
            Assert.Contains("ZALDETIA.View.ViewGridAdapter", quote.SortComparer.ToString());
            Assert.True(quote.SortComparer.Compare("1010-10", "1010-2") > 0);
            Assert.True(quote.SortComparer.Compare("999-1", "1010-2") < 0);
            Assert.Equal(iGSortOrder.Descending, quote.SortOrder);
            Assert.Equal(0, quote.SortIndex);

            View sorted = ScheduleView();
            var byQty = new SortByQtyDescending();
            sorted.ViewSortFields.Add(byQty);
            grid = new GroupGridControl();
            adapter = new ShippingViewGridAdapter(grid) { AutoGroup = false };
            adapter.LoadData(sorted);
            Assert.Equal(-1, grid.Columns[0].SortIndex);
            Assert.Same(byQty, grid.Columns[1].SortComparer);
            Assert.Equal(iGSortOrder.Descending, grid.Columns[1].SortOrder);
        }

        // Work orders sort by order number and then by sequence, also where the sequence has no "of"; fractions sort by
        // their value among whole numbers.
        [Fact]
        public void WorkOrdersAndFractionsSortByTheirNumbers()
        {
            var view = new View();
            view.Fields.Add(new ViewField { ID = "wo", Name = "Work Order", ColumnType = typeof(ZALDETIA.CommonLibrary.Scheduling.WorkOrder), DefaultSortIndex = -1 });
            view.Fields.Add(new ViewField { ID = "width", Name = "Width", ColumnType = typeof(float), DefaultSortIndex = -1 });
            view.Add("10 1", "2");
            var grid = new GroupGridControl();
            new ShippingViewGridAdapter(grid) { AutoGroup = false }.LoadData(view);

            IComparer workOrder = grid.Columns[0].SortComparer, width = grid.Columns[1].SortComparer;
            Assert.True(workOrder.Compare("10 1", "10 2 of 3") < 0);
            Assert.True(workOrder.Compare("10 3 of 3", "10 2") > 0);
            Assert.True(width.Compare(1.5f.ToString(), "10") < 0);
            Assert.True(width.Compare("2", 1.5f.ToString()) > 0);
        }
    }
}
