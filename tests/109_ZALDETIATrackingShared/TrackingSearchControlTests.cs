using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.TrackingShared;

namespace Suite.Tests
{
    public class TrackingSearchControlTests
    {
        // The tracking search bar lists only the enabled kinds, yet hands on the kind's own number (3 = shipment),
        // with the text trimmed; a blank text searches nothing.
        [Fact]
        public void SearchHandsOnTheChosenKindsNumberAndTheTrimmedText()
        {
            using (var control = new TrackingSearchControl())
            {
                control.Initialize(false, true, false, true);
                var combo = Find<ComboBox>(control);
                var text = Find<TextBox>(control);
                int option = -1; string searched = null; int calls = 0;
                control.Search += (o, s) => { option = o; searched = s; calls++; };

                combo.SelectedIndex = 1;
                text.Text = "  ";
                control.DoSearch();
                Assert.Equal(0, calls);

                text.Text = " SH1042 ";
                control.DoSearch();
                Assert.Equal(3, option);
                Assert.Equal("SH1042", searched);
            }
        }

        // The unlock dialog for two lines, the first with an invoiced work order and the last with a scheduled one:
        // the invoiced order on the earlier tab still forbids the unlock.
        [Fact]
        public void UnlockIsRefusedWhenAnEarlierLineHasAnInvoicedWorkOrder()
        {
            var lines = new List<LineItem> { new LineItem { LineItemMasterNumber = 1, LineNumber = 1 }, new LineItem { LineItemMasterNumber = 1, LineNumber = 2 } };
            var data = new List<DataSet> { WorkOrders(1, ScheduledStatus.Invoiced), WorkOrders(2, ScheduledStatus.Scheduled) };

            using (var dialog = new TrackingLineItemAssemblyStatusTree(lines, data, null))
            {
                Assert.False(dialog.CanUnlockLineItem);
            }
        }

        private static DataSet WorkOrders(int workOrderID, ScheduledStatus status)
        {
            var ds = new DataSet();
            DataTable orders = ds.Tables.Add();
            orders.Columns.Add("WorkOrderID", typeof(int));
            orders.Columns.Add("WorkOrderNumber");
            orders.Columns.Add("Description");
            orders.Columns.Add("Status", typeof(byte));
            orders.Rows.Add(workOrderID, "WO" + workOrderID, "Casement", (byte)status);
            ds.Tables.Add().Columns.Add("WorkOrderID", typeof(int));
            ds.Tables.Add().Columns.Add("WorkOrderID", typeof(int));
            return ds;
        }

        private static T Find<T>(Control parent) where T : Control
        {
            foreach (Control c in parent.Controls)
            {
                if (c is T t) return t;
                var inner = Find<T>(c);
                if (inner != null) return inner;
            }
            return null;
        }
    }
}
