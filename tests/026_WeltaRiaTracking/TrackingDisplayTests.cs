/*
 * Hosts a tracking display in a shown form and walks its control tree to find the sales order and
 * shipment panels. It then checks which of them is visible before and after a search.
 */
using System.Linq;
using System.Windows.Forms;
using WeltaRia.Tracking;
using ZALDETIA.TrackingShared;
using Xunit;

namespace Suite.Tests
{
    public class TrackingDisplayTests
    {
        /// <summary>
        /// Depth-first search: each child is tested for the type before its own children, so the
        /// first match in Controls order wins; it returns null when nothing matches.
        /// </summary>
        private static T FindChild<T>(Control parent) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                T found = child as T ?? FindChild<T>(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        // The tracking display shows one level at a time; a shipment search whose text is no shipment number
        // clears the view instead of looking anything up.
        [Fact]
        public void ShipmentSearchWithoutANumberClearsTheView()
        {
            using (var form = new Form())
            using (var display = new TrackingDisplayControl())
            {
                form.Controls.Add(display);
                // In WinForms a child reads Visible as false while its form is hidden, so the form
                // must be shown before the checks.
                form.Show();
                var salesOrder = FindChild<TrackingDisplaySalesOrderControl>(display);
                var shipment = FindChild<TrackingDisplayShipmentControl>(display);

                display.ChangeControlView(DisplayOptions.SalesOrder);
                Assert.True(salesOrder.Visible);
                Assert.False(shipment.Visible);

                display.DoSearch(3, "not a number");

                // Both panels are expected hidden, so the sales order view shown before does not
                // survive the search.
                Assert.False(salesOrder.Visible);
                Assert.False(shipment.Visible);
            }
        }
    }
}
