// SelectWorkOrders, used by ShipmentDetails' Select Work Orders: the work orders a shipment can take, those already on
// it checked; the checked ones are the selection.
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class SelectWorkOrders : Form
    {
        /// <summary>
        /// Each row's Tag holds its WorkOrder, so GetSelectedWOs returns the same objects that were
        /// listed.
        /// </summary>
        private ListView lvWorkOrders;
        private Button btnOK;
        private Button btnCancel;

        public SelectWorkOrders()
        {
            Text = "Select Work Orders";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(480, 360);
            lvWorkOrders = new ListView { Name = "lvWorkOrders", View = System.Windows.Forms.View.Details, CheckBoxes = true, FullRowSelect = true, Left = 8, Top = 8, Width = 464, Height = 310 };
            lvWorkOrders.Columns.Add("WO #", 140);
            lvWorkOrders.Columns.Add("Qty", 60);
            lvWorkOrders.Columns.Add("Plan Ship Date", 120);
            // OK closes with OK whatever is checked; an empty selection gives an empty list.
            btnOK = new Button { Name = "btnOK", Text = "OK", Left = 316, Top = 328, Width = 75, DialogResult = DialogResult.OK };
            btnCancel = new Button { Name = "btnCancel", Text = "Cancel", Left = 397, Top = 328, Width = 75, DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { lvWorkOrders, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>Lists the work orders on no shipment; those whose ID is among selectedWorkOrderIDs start checked.</summary>
        public void Initialize(clsApplicationObject appObject, BaseDataAccess dataAccess, SchedulerConfiguration config, ArrayList selectedWorkOrderIDs, ArrayList lineItemIDs)
        {
            // Redraw is suspended while the list fills. The list is cleared first, so another call
            // replaces its rows.
            lvWorkOrders.BeginUpdate();
            lvWorkOrders.Items.Clear();
            foreach (WorkOrder order in dataAccess.GetWorkOrdersToShip())
            {
                ListViewItem item = lvWorkOrders.Items.Add(order.WorkOrderNumber);
                item.SubItems.Add(order.WorkOrderQty.ToString());
                // DateTime.MinValue marks a work order with no plan ship date, and it shows as
                // blank.
                item.SubItems.Add(order.PlanShipDate == System.DateTime.MinValue ? string.Empty : order.PlanShipDate.ToShortDateString());
                item.Tag = order;
                // ArrayList.Contains compares with Equals, so an ID in the list only matches if it
                // is boxed as the same type as WorkOrderID.
                item.Checked = selectedWorkOrderIDs.Contains(order.WorkOrderID);
            }
            lvWorkOrders.EndUpdate();
        }

        /// <summary>The checked work orders.</summary>
        public WorkOrderList GetSelectedWOs()
        {
            WorkOrderList orders = new WorkOrderList();
            // CheckedItems follows list order, so the result keeps the order the data access gave.
            foreach (ListViewItem item in lvWorkOrders.CheckedItems)
            {
                orders.Add((WorkOrder)item.Tag);
            }
            return orders;
        }
    }
}
