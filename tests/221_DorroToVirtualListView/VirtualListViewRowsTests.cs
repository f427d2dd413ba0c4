using System.Windows.Forms;
using DorroTo.VirtualListView;
using Xunit;

namespace Suite.Tests
{
    public class VirtualListViewRowsTests
    {
        // Removing a row moves the check marks of the rows below it up with their rows.
        [Fact]
        public void ChecksStayOnTheirRowsWhenARowAboveIsRemoved()
        {
            VirtualListView list = new VirtualListView();
            list.Items.Add("first");
            list.Items.Add("second");
            list.Items.Add("third");
            list.SetItemCheckedState(2, true);

            list.Items.RemoveAt(0);

            Assert.Equal("third", list.Items[1].Text);
            Assert.True(list.Items[1].Checked);
            Assert.False(list.Items[0].Checked);
        }

        // An object array added to a list of ListViewItems becomes a row like in an object-array list: the first
        // element is the row's text, the others its further columns.
        [Fact]
        public void AnObjectArrayAddedToItemRowsFillsTheColumnsInOrder()
        {
            VirtualListView list = new VirtualListView();
            list.Items.Add("a");
            list.Items.Add(new object[] { "P7", null, 3 });

            Assert.Equal(new[] { "P7", "", "3" }, VirtualListViewTests.Cells(list.Items[1]));
        }
    }
}
