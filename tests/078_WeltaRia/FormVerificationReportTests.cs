/*
 * Opens the verification report form with one completed line master and one not completed, then
 * reads its two list views. The completed list shows a line's description in its second column,
 * while the not-completed list shows the line number as the item text.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class FormVerificationReportTests
    {
        // The Verify button's report lists the lines whose verification was completed apart from those that were not.
        [Fact]
        public void ReportListsCompletedAndNotCompletedLines()
        {
            var quote = new clsQuotation { QuotationName = "Kitchen" };
            var done = new clsLineItemMaster { Number = 1, Description = "Casement" };
            var open = new clsLineItemMaster { Number = 2, Description = "Patio door" };

            // Only the quote and the two line lists are given; the nulls and false are passed as
            // they are.
            using (var form = new FormVerificationReport(null, null, quote, new List<clsLineItemMaster> { done }, new List<clsLineItemMaster> { open }, false))
            {
                form.Show();
                var completed = (ListView)form.Controls.Find("lvCompleted", true)[0];
                var notCompleted = (ListView)form.Controls.Find("lvNotCompleted", true)[0];
                // The description is in SubItems[1]; SubItems[0] is the item's own text.
                Assert.Equal(new[] { "Casement" }, completed.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text).ToArray());
                // This list is read by item text, which holds the line number 2.
                Assert.Equal(new[] { "2" }, notCompleted.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
            }
        }
    }
}
