using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class QuoteResponseTests
    {
        // A supplier's order status for a quote (as the quote's response tab shows it) is shown one tab per group, with the
        // order acknowledgement date added as the last row of "Order Status".
        [Fact]
        public void OrderStatusIsShownOneTabPerGroupWithTheAcknowledgementDate()
        {
            var status = new ItemStatusList();
            status.Add(new BaseItemStatus { GroupName = "Order Status", Name = "Order Number", Value = "SO-1042" });
            status.Add(new BaseItemStatus { GroupName = "Shipping", Name = "Carrier", Value = "Freightway" });
            status.Add(new BaseItemStatus { GroupName = "Order Status", Name = "Status", Value = "In production" });
            DateTime acknowledged = new DateTime(2026, 3, 2, 9, 30, 0);

            using (var control = new QuoteResponse())
            {
                control.DisplayData(status.GetSerialization(), acknowledged);

                var tabs = (TabControl)control.Controls[0];
                Assert.Equal(new[] { "Order Status", "Shipping" }, tabs.TabPages.Cast<TabPage>().Select(p => p.Text).ToArray());
                var rows = Rows(tabs.TabPages[0]);
                Assert.Equal(new[] { "Order Number=SO-1042", "Status=In production", "Order Acknowledgement Date=" + acknowledged.ToString("g") }, rows);
                Assert.Equal(new[] { "Carrier=Freightway" }, Rows(tabs.TabPages[1]));
            }
        }

        // The quote's history tab: a click on the header of the note column (the sixth) sorts the history entries by note.
        [Fact]
        public void ClickingTheNoteColumnSortsTheHistoryByNote()
        {
            using (var form = new Form())
            {
                var control = new QuoteHistoryLineControl();
                form.Controls.Add(control);
                form.Show();
                var list = (ListView)control.Controls.Find("listViewLines", true)[0];
                foreach (string note in new[] { "Repriced", "Added" })
                    list.Items.Add(new ListViewItem(new[] { "", "02/03/2026 09:30:00", "anna", "PC1", "Edit", note }));

                typeof(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(list, new object[] { new ColumnClickEventArgs(5) });

                Assert.Equal(new[] { "Added", "Repriced" }, list.Items.Cast<ListViewItem>().Select(i => i.SubItems[5].Text).ToArray());
            }
        }

        private static string[] Rows(TabPage page)
        {
            var list = page.Controls[0].Controls.OfType<ListView>().Single();
            return list.Items.Cast<ListViewItem>().Select(i => i.Text + "=" + i.SubItems[1].Text).ToArray();
        }
    }
}
