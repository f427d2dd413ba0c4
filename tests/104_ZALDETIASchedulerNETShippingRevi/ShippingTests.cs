/*
 * Exercises three shipping forms on their own, each shown so that its controls respond. The
 * trailer panel saves a truck's details onto a shipment, the loaded-quantity dialog offers choices
 * and returns a result, and the back order reason picker is fed by a small fake data access that
 * returns two reasons.
 */
using System.Data;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.ShippingRevised;

namespace Suite.Tests
{
    public class ShippingTests
    {
        // A shipment whose trailer is one of the trucks: saving the trailer panel loads the truck's type and capacity
        // onto the shipment.
        [Fact]
        public void ShipmentTakesItsTrucksTypeAndCapacity()
        {
            var truck = new Truck { ID = 7, Name = "Trailer 7", Type = "53 ft", Capacity = 42000, BranchName = "Main" };
            // TrailerType and TrailerCapacity start empty and zero, so the values checked after
            // SaveInput can only have come from the truck.
            var shipment = new ZALDETIA.SchedulerNET.Shipment { TruckObj = truck, TrailerType = "", TrailerCapacity = 0 };
            using (var form = new Form())
            {
                var panel = new ShipmentTrailer();
                form.Controls.Add(panel);
                form.Show();
                panel.Initialize(shipment, true, null);

                Assert.True(panel.SaveInput());
                Assert.Same(truck, shipment.TruckObj);
                Assert.Equal("53 ft", shipment.TrailerType);
                Assert.Equal(42000, shipment.TrailerCapacity);
            }
        }

        // Loading part of a group: the choices are nothing, each unloaded order's quantity and all of them together;
        // the total chosen is the quantity loaded.
        [Fact]
        public void LoadQuantityOffersTheUnloadedOrders()
        {
            // Worked choices: the loaded order of 4 is skipped, leaving 2 and 3. The list is 0,
            // then each unloaded quantity in order, then their sum, 5.
            var group = new WorkOrderGroup();
            group.WorkOrders.Add(new WorkOrder { ConfiguratorType = ConfiguratorTypes.WindowAndDoor, WorkOrderQty = 2 });
            group.WorkOrders.Add(new WorkOrder { ConfiguratorType = ConfiguratorTypes.WindowAndDoor, WorkOrderQty = 4, IsLoaded = true });
            group.WorkOrders.Add(new WorkOrder { ConfiguratorType = ConfiguratorTypes.WindowAndDoor, WorkOrderQty = 3 });
            using (var form = new AddQuantityLoaded())
            {
                form.Initialize(group);
                form.Show();
                var choices = (ComboBox)form.Controls.Find("cbxLoadQty", true)[0];
                // The items are compared as boxed doubles, so the combo must hold numbers, not
                // their text.
                Assert.Equal(new object[] { 0.0, 2.0, 3.0, 5.0 }, new object[] { choices.Items[0], choices.Items[1], choices.Items[2], choices.Items[3] });

                choices.SelectedIndex = 3;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                // Choosing index 3, the sum, gives a QuantityLoaded of 5 once OK is pressed.
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(5, form.QuantityLoaded);
            }
        }

        // The back order's reasons, as the data access answers them; the one picked is the form's reason.
        [Fact]
        public void BackOrderTakesTheReasonPicked()
        {
            using (var form = new FormBackOrderReason())
            {
                form.Initialize(new ReasonsDataAccess());
                form.Show();
                var reasons = (ComboBox)form.Controls.Find("cbxReason", true)[0];
                Assert.Equal(2, reasons.Items.Count);
                // Before any pick, the reason ID reads 0.
                Assert.Equal(0, form.BackOrderReasonID);

                reasons.SelectedIndex = 1;
                ((TextBox)form.Controls.Find("txtComment", true)[0]).Text = "glass broke";

                // The ID and comment are read straight from the controls, with no OK press; index
                // 1 is the row with ID 12.
                Assert.Equal(12, form.BackOrderReasonID);
                Assert.Equal("glass broke", form.BackOrderComment);
            }
        }

        private class ReasonsDataAccess : BaseDataAccess
        {
            /// <summary>
            /// Returns one table named BackOrderReasons, with an int BackOrderReasonID column and a
            /// text Reason column, holding rows 11 and 12 in that order.
            /// </summary>
            public override DataSet LoadAllBackOrderReasons()
            {
                var ds = new DataSet();
                DataTable table = ds.Tables.Add("BackOrderReasons");
                table.Columns.Add("BackOrderReasonID", typeof(int));
                table.Columns.Add("Reason");
                table.Rows.Add(11, "Damaged");
                table.Rows.Add(12, "Missing glass");
                return ds;
            }
        }
    }
}
