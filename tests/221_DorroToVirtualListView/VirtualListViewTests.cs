/*
 * Exercises three ways VirtualListView gets its rows. Object arrays are stored as entries, bound
 * objects are read through MappingNames, and rows are asked of the host through QueryItem once a
 * count is set. Cells flattens a row into its subitem texts, and VirtualListViewRowsTests uses it
 * too.
 */
using System.Linq;
using System.Windows.Forms;
using DorroTo.VirtualListView;
using Xunit;

namespace Suite.Tests
{
    public class VirtualListViewTests
    {
        class Part
        {
            public string Code { get; set; }
            public string Name { get; set; }
        }

        internal static string[] Cells(ListViewItem row)
        {
            return row.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).ToArray();
        }

        [Fact]
        public void RowsAreBuiltFromStoredEntriesOrAskedOfTheHost()
        {
            // Not shown: its rows are painted through Win32 calls (BeginPaint) that Mono lacks.
            VirtualListView list = new VirtualListView();
            // Each element becomes one column's text: 5 becomes "5" and null becomes an empty
            // string.
            list.Items.Add(new object[] { 5, null, "x" });
            list.Items.Add(new object[] { "b" });
            list.SetItemCheckedState(1, true);
            Assert.Equal(new[] { "5", "", "x" }, Cells(list.Items[0]));
            Assert.True(list.Items[1].Checked);
            Assert.False(list.Items[0].Checked);

            list.Items.Clear();
            // "Missing" matches no property on Part. The assert below expects only two cells, so
            // that name yields no cell at all.
            list.MappingNames = new[] { "Code", "Missing", "Name" };
            list.Items.AddRange(new System.Collections.ArrayList { new Part { Code = "P1", Name = "Sash" } });
            Assert.Equal(new[] { "P1", "Sash" }, Cells(list.Items[0]));

            list.Items.Clear();
            // With a count set and no stored entries, Items.Count reports 1000. Each row is built
            // on request by the QueryItem handler from its index, so index 999 gives "row 999".
            list.SetItemCount(1000);
            list.QueryItem += (int index, out ListViewItem item) => item = new ListViewItem("row " + index);
            Assert.Equal(1000, list.Items.Count);
            Assert.Equal("row 999", list.Items[999].Text);
        }

        [Fact]
        public void AnotherListsItemsAreTakenAsRows()
        {
            VirtualListView source = new VirtualListView();
            source.Items.Add("a");
            VirtualListView copy = new VirtualListView();
            // AddRange is given the other list's item collection itself, not an array.
            copy.Items.AddRange(source.Items);
            Assert.Equal("a", copy.Items[0].Text);
        }
    }
}
