/*
 * Checks that the purchased-parts list sorts by date when its Last Received Date column is
 * clicked. Row builds a row whose text is the part code, followed by eleven subitem values with
 * the date last, so the date sits at column 11.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class WorkOrderPurchasePartsTests
    {
        private static ListViewItem Row(string partCode, DateTime lastReceived)
        {
            var item = new ListViewItem(partCode);
            // The two rows differ only in part code and date, so any reordering can come only from
            // one of those.
            item.SubItems.AddRange(new[] { "1", "Frame", "Closed", "PO-1", "", "", "Hinge", "", "4.5", "", lastReceived.ToShortDateString() });
            return item;
        }

        // A click on the last column, Last Received Date, sorts the purchased parts by that date.
        [Fact]
        public void PurchasedPartsSortByTheLastReceivedDate()
        {
            using (var form = new Form())
            {
                var control = new WorkOrderPurchasePartsControl();
                form.Controls.Add(control);
                // The control is hosted in a shown form so its list has a window before the rows
                // are sorted.
                form.Show();
                var list = (ListView)typeof(WorkOrderPurchasePartsControl).GetField("listView1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control);
                list.Items.Add(Row("P-2", new DateTime(2026, 5, 20)));
                // P-2 is added first and has the later date, so only a sort by date puts P-1 on
                // top.
                list.Items.Add(Row("P-1", new DateTime(2026, 4, 2)));

                // OnColumnClick raises the ColumnClick event that the control handles, as a real
                // header click would, here for column 11.
                typeof(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(list, new object[] { new ColumnClickEventArgs(11) });

                Assert.Equal(new[] { "P-1", "P-2" }, list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
            }
        }
    }
}
