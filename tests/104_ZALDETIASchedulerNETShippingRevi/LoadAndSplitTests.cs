using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Xml;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.ShippingRevised;

namespace Suite.Tests
{
    public class LoadAndSplitTests
    {
        // Closes the warnings and error reports the screens show modally, as a user would.
        private static Timer CloseDialogs()
        {
            Timer closer = new Timer { Interval = 200 };
            closer.Tick += (s, e) => { foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) open.Close(); };
            closer.Start();
            return closer;
        }

        // A group that is loaded by quantity: more than the group holds is refused and the dialog stays open; the
        // group's quantity is taken.
        [Fact]
        public void LoadingMoreThanTheGroupHoldsIsRefused()
        {
            var group = new WorkOrderGroup { Quantity = 5, QuantityLoaded = 2 };
            group.WorkOrders.Add(new WorkOrder { ConfiguratorType = ConfiguratorTypes.ManualLineType, WorkOrderQty = 5 });
            using (Timer closer = CloseDialogs())
            using (var form = new AddQuantityLoaded())
            {
                form.Initialize(group);
                form.Show();
                var quantity = (TextBox)form.Controls.Find("txtQtyLoaded", true)[0];
                var ok = (Button)form.Controls.Find("btnOK", true)[0];
                Assert.Equal("2", quantity.Text);

                quantity.Text = "6";
                ok.PerformClick();
                Assert.Equal(DialogResult.None, form.DialogResult);

                quantity.Text = "5";
                ok.PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(5, form.QuantityLoaded);
            }
        }

        // A split work order's assemblies: those on no shipment start checked to go to a new one, the others show the
        // shipment they are on; a split with a checked assembly that has no shipment chosen is refused.
        [Fact]
        public void SplittingAWorkOrderListsItsAssembliesAndNeedsAShipmentForEach()
        {
            var order = new WorkOrder { WorkOrderID = 4, WorkOrderNumber = "1001 1of1", SplitFlag = true, Assemblies = new ArrayList
            {
                new AssemblySequence { AssemblySequenceID = 41, SequenceNumber = 1, AssemblyName = "Frame", AddToNewShipment = true },
                new AssemblySequence { AssemblySequenceID = 42, SequenceNumber = 2, AssemblyName = "Sash", CurrentShipmentID = 12, CurrentShipmentNumber = "S-12", CurrentShipmentName = "Monday" }
            } };
            var orders = new WorkOrderList();
            orders.Add(order);
            using (Timer closer = CloseDialogs())
            using (var form = new SplitWorkOrderIntoAssemblies())
            {
                form.Show();
                form.Initialize(new SchedulerConfiguration(), orders, null);
                var grid = (DataGridView)form.Controls.Find("dgvAssemblies", true)[0];

                Assert.Equal(2, grid.Rows.Count);
                Assert.Equal("Frame", grid.Rows[0].Cells["chName"].Value);
                Assert.Equal(true, grid.Rows[0].Cells["chCheck"].Value);
                Assert.Null(grid.Rows[1].Cells["chCheck"].Value);
                Assert.Equal("S-12 - Monday", grid.Rows[1].Cells["chCurrentShipment"].Value);

                ((Button)form.Controls.Find("btnSplit", true)[0]).PerformClick();
                Assert.Equal(DialogResult.None, form.DialogResult);
                Assert.True(form.Visible);
            }
        }

        // Completing a shipment that holds a group not wholly loaded: the group is listed, the other open shipments are
        // offered to move it to, and moving it on back order is refused until a reason is picked.
        [Fact]
        public void CompletingAShipmentMovesTheUnloadedOrdersWithAReason()
        {
            var shipment = new ZALDETIA.SchedulerNET.Shipment { ID = 5, ShipmentNumber = 1005, Name = "North" };
            var group = new WorkOrderGroup { Quantity = 10, QuantityLoaded = 7 };
            group.WorkOrders.Add(new WorkOrder { WorkOrderNumber = "12345 A", QuoteNumber = "Q-9", BillName = "Ann", PONumber = "PO-1" });
            shipment.WorkOrderGroups.Add(group);
            var config = new SchedulerConfiguration { RequireBackOrderReason = true, DefaultRadioButtonCompleteShipment = (int)WorkOrderCompleteShipment.MoveUnLoadedToSelectedShipment };
            using (Timer closer = CloseDialogs())
            using (var form = new frmShipmentComplete(shipment, new ShippingData(), new clsApplicationObject(true) { User = new ZALDETIA.User.clsUser() }, config))
            {
                form.Show();
                var grid = (DataGridView)form.Controls.Find("dgvWO", true)[0];
                var targets = (ComboBox)form.Controls.Find("cbxMove", true)[0];
                var ok = (Button)form.Controls.Find("btnOK", true)[0];
                Assert.Equal(1, ((DataTable)grid.DataSource).Rows.Count);
                Assert.Equal("12345", ((DataTable)grid.DataSource).Rows[0]["WO #"]);
                Assert.Equal(1, targets.Items.Count);
                Assert.True(((RadioButton)form.Controls.Find("rbtnMoveWO", true)[0]).Checked);

                ok.PerformClick();
                Assert.Equal(DialogResult.None, form.DialogResult);

                ((ComboBox)form.Controls.Find("cbxReason", true)[0]).SelectedIndex = 0;
                ok.PerformClick();
                Assert.Equal(DialogResult.Yes, form.DialogResult);
                Assert.Equal((byte)WorkOrderCompleteShipment.MoveUnLoadedToSelectedShipment, form.StatusWorkOrders);
                Assert.Equal("6", form.ShipmentID);
            }
        }

        // Completing a shipment as a user without the right to mark all work orders loaded: that choice is not offered,
        // and the unloaded orders are removed from the shipment instead.
        [Fact]
        public void CompletingAShipmentWithoutTheRightDoesNotMarkAllLoaded()
        {
            var shipment = new ZALDETIA.SchedulerNET.Shipment { ID = 5, ShipmentNumber = 1005, Name = "North" };
            var group = new WorkOrderGroup { Quantity = 10, QuantityLoaded = 7 };
            group.WorkOrders.Add(new WorkOrder { WorkOrderNumber = "12345 A", QuoteNumber = "Q-9", BillName = "Ann", PONumber = "PO-1" });
            shipment.WorkOrderGroups.Add(group);
            using (Timer closer = CloseDialogs())
            using (var form = new frmShipmentComplete(shipment, new ShippingData(), new clsApplicationObject(true) { User = new ZALDETIA.User.clsUser() }, new SchedulerConfiguration()))
            {
                form.Show();
                Assert.False(((RadioButton)form.Controls.Find("rbtnRemove", true)[0]).Enabled);

                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
                Assert.Equal(DialogResult.Yes, form.DialogResult);
                Assert.Equal((byte)WorkOrderCompleteShipment.MoveUnLoadedToShipmentInList, form.StatusWorkOrders);
            }
        }

        // Packing work orders: the packaging types are offered and the one chosen gives its ID, name and weight; an empty
        // weight is not taken.
        [Fact]
        public void PackagingTakesTheTypeChosenAndNeedsAWeight()
        {
            using (Timer closer = CloseDialogs())
            using (var form = new PackagingType(null, new ShippingData()))
            {
                form.Show();
                var types = (ComboBox)form.Controls.Find("cbxPackagingType", true)[0];
                var weight = (TextBox)form.Controls.Find("txtWeight", true)[0];
                var ok = (Button)form.Controls.Find("btnOK", true)[0];
                Assert.Equal(2, types.Items.Count);

                types.SelectedIndex = 1;
                Assert.Equal("8", form.PackagingID);
                Assert.Equal("Crate", form.PackagingName);
                Assert.Equal(42.5, form.Weight);

                weight.Text = "";
                ok.PerformClick();
                Assert.NotEqual(DialogResult.OK, form.DialogResult);
                weight.Text = "40";
                ok.PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
            }
        }

        // Removing work orders from a shipment: each order of its groups is listed, the other shipments are offered, and
        // moving them reports the move with the shipment chosen.
        [Fact]
        public void RemovingWorkOrdersMovesThemToTheShipmentChosen()
        {
            var group = new WorkOrderGroup();
            group.WorkOrders.Add(new WorkOrder { WorkOrderNumber = "1001 1of2", ShippingName = "Ann" });
            group.WorkOrders.Add(new WorkOrder { WorkOrderNumber = "1001 2of2", ShippingName = "Ann" });
            var data = new ShippingData();
            data.Initialize(new SchedulerConfiguration(), null);
            using (var form = new RemoveWorkOrders())
            {
                form.Initialize(data, new WorkOrderGroupList { group }, "5", "North", 0);
                form.Show();
                var grid = (DataGridView)form.Controls.Find("dgvWO", true)[0];
                var targets = (ComboBox)form.Controls.Find("cbxMove", true)[0];
                Assert.Equal("1001 2of2", grid.Rows[1].Cells["WO"].Value);
                Assert.Equal(1, targets.Items.Count);

                ((RadioButton)form.Controls.Find("rbtnMove", true)[0]).PerformClick();
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
                Assert.Equal(DialogResult.Yes, form.DialogResult);
                Assert.Equal(2, form.StatusWorkOrders);
                Assert.Equal("6", form.ShipmentID);
            }
        }

        // A shipment's packing slip: its orders grouped by the customer they ship to, a group's orders of one line item
        // written once with the group's number and container code, their comments joined and the line's back orders.
        [Fact]
        public void APackingSlipGroupsTheShipmentsOrdersByCustomer()
        {
            var frames = new WorkOrderGroup { ID = Guid.NewGuid(), ContainerCode = "C-1", Quantity = 2, ShippedQuantity = 1, WorkOrderGroupNumber = "1001" };
            var doors = new WorkOrderGroup { ID = Guid.NewGuid(), ContainerCode = "C-2", Quantity = 1, WorkOrderGroupNumber = "1002" };
            var shipment = new ZALDETIA.SchedulerNET.Shipment { ID = 5, ShipmentNumber = 1005, Name = "North" };
            shipment.WorkOrderGroups.Add(frames);
            shipment.WorkOrderGroups.Add(doors);
            var data = new ShippingData();
            data.Initialize(new SchedulerConfiguration(), null);
            Guid window = Guid.NewGuid();
            data.Orders.Add(Order(frames, window, "Ann", "glass side up"));
            data.Orders.Add(Order(frames, window, "Ann", "top"));
            data.Orders.Add(Order(doors, Guid.NewGuid(), "Bob", ""));
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            using (Timer closer = CloseDialogs())
            {
                new Paperwork(data).GeneratePackingSlip(new ShipmentList { shipment }, file, Guid.Empty.ToString(), Paperwork.PaperWorkLocation.Top);
            }
            var slip = new XmlDocument();
            slip.Load(file);
            File.Delete(file);

            XmlNodeList customers = slip.SelectNodes("/PackingSlips/PackingSlip/Customers/Customer");
            Assert.Equal(2, customers.Count);
            XmlNode annsOrder = customers[0].SelectSingleNode("WorkOrders/WorkOrder");
            Assert.Equal(1, customers[0].SelectNodes("WorkOrders/WorkOrder").Count);
            Assert.Equal("1001", annsOrder.SelectSingleNode("WorkOrderNumber").InnerText);
            Assert.Equal("C-1", annsOrder.SelectSingleNode("ContainerCode").InnerText);
            Assert.Equal("glass side up" + Environment.NewLine + "top", annsOrder.SelectSingleNode("WorkOrderComment").InnerText);
            Assert.Equal("1", annsOrder.SelectSingleNode("QuantityBackOrdered").InnerText);
        }

        // A packing slip with no report view: each customer lists its own groups once, a group of two line items too,
        // with the group's number; the shipment's groups are left as they were.
        [Fact]
        public void APackingSlipListsEachGroupOnceUnderItsOwnCustomer()
        {
            var frames = new WorkOrderGroup { ID = Guid.NewGuid(), ContainerCode = "C-1", Quantity = 2, WorkOrderGroupNumber = "1001" };
            frames.WorkOrders.Add(new WorkOrder { WorkOrderNumber = "900 1of1", Comment = "" });
            var doors = new WorkOrderGroup { ID = Guid.NewGuid(), ContainerCode = "C-2", Quantity = 1, WorkOrderGroupNumber = "1002" };
            var shipment = new ZALDETIA.SchedulerNET.Shipment { ID = 5, ShipmentNumber = 1005, Name = "North" };
            shipment.WorkOrderGroups.Add(frames);
            shipment.WorkOrderGroups.Add(doors);
            var data = new ShippingData();
            data.Initialize(new SchedulerConfiguration(), null);
            data.Orders.Add(Order(frames, Guid.NewGuid(), "Ann", ""));
            data.Orders.Add(Order(frames, Guid.NewGuid(), "Ann", ""));
            data.Orders.Add(Order(doors, Guid.NewGuid(), "Bob", ""));
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            using (Timer closer = CloseDialogs())
            {
                new Paperwork(data).GeneratePackingSlip(new ShipmentList { shipment }, file, Guid.Empty.ToString(), Paperwork.PaperWorkLocation.Top);
            }
            var slip = new XmlDocument();
            slip.Load(file);
            File.Delete(file);

            XmlNodeList customers = slip.SelectNodes("/PackingSlips/PackingSlip/Customers/Customer");
            Assert.Equal(new[] { "1001" }, customers[0].SelectNodes("WorkOrders/WorkOrder/WorkOrderNumber").Cast<XmlNode>().Select(n => n.InnerText));
            Assert.Equal(new[] { "1002" }, customers[1].SelectNodes("WorkOrders/WorkOrder/WorkOrderNumber").Cast<XmlNode>().Select(n => n.InnerText));
            Assert.Equal(1, frames.WorkOrders.Count);
        }

        // A packing slip with a report view for two shipments: each shipment's slip lists only its own orders.
        [Fact]
        public void APackingSlipWithAReportViewListsOnlyTheShipmentsOwnOrders()
        {
            var frames = new WorkOrderGroup { ID = Guid.NewGuid(), WorkOrderGroupNumber = "1001" };
            var doors = new WorkOrderGroup { ID = Guid.NewGuid(), WorkOrderGroupNumber = "1002" };
            var north = new ZALDETIA.SchedulerNET.Shipment { ID = 5, ShipmentNumber = 1005, Name = "North" };
            var south = new ZALDETIA.SchedulerNET.Shipment { ID = 6, ShipmentNumber = 1006, Name = "South" };
            north.WorkOrderGroups.Add(frames);
            south.WorkOrderGroups.Add(doors);
            var data = new ShippingData();
            data.Initialize(new SchedulerConfiguration(), null);
            data.Orders.Add(Order(frames, Guid.NewGuid(), "Ann", ""));
            data.Orders.Add(Order(doors, Guid.NewGuid(), "Bob", ""));
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            using (Timer closer = CloseDialogs())
            {
                new Paperwork(data).GeneratePackingSlip(new ShipmentList { north, south }, file, Guid.NewGuid().ToString(), Paperwork.PaperWorkLocation.Top);
            }
            var slip = new XmlDocument();
            slip.Load(file);
            File.Delete(file);

            XmlNodeList slips = slip.SelectNodes("/PackingSlips/PackingSlip");
            Assert.Equal(2, slips.Count);
            Assert.Equal(new[] { "Ann" }, slips[0].SelectNodes("Customers/Customer/Name").Cast<XmlNode>().Select(n => n.InnerText));
            Assert.Equal(new[] { "Bob" }, slips[1].SelectNodes("Customers/Customer/Name").Cast<XmlNode>().Select(n => n.InnerText));
        }

        private static WorkOrder Order(WorkOrderGroup group, Guid lineItemID, string customer, string comment)
        {
            return new WorkOrder { WorkOrderGroupID = group.ID, ShippingName = customer, ShippingAddress1 = customer + " Street", ShippingCity = "Oslo",
                LineItemID = lineItemID, WorkOrderNumber = group.WorkOrderGroupNumber + " 1of1", Comment = comment };
        }

        private class ShippingData : BaseDataAccess
        {
            public override ShipmentList GetShipments(ZALDETIA.SchedulerNET.ShipmentStatus[] statuses)
            {
                return new ShipmentList
                {
                    new ZALDETIA.SchedulerNET.Shipment { ID = 5, ShipmentNumber = 1005, Name = "North" },
                    new ZALDETIA.SchedulerNET.Shipment { ID = 6, ShipmentNumber = 1006, Name = "South" }
                };
            }

            public override PackagingList GetAllPackagingType()
            {
                return new PackagingList { new Packaging { PackagingID = 7, Name = "Box", Weight = 3 }, new Packaging { PackagingID = 8, Name = "Crate", Weight = 42.5 } };
            }

            public readonly WorkOrderList Orders = new WorkOrderList();

            public override void GetOrdersForWorkOrderGroup(ZALDETIA.View.IView view, ArrayList workOrderGroupIDs, string condition, int type)
            {
                foreach (WorkOrder order in Orders)
                    if (workOrderGroupIDs.Contains(order.WorkOrderGroupID))
                        view.ViewItems.Add(new ZALDETIA.View.ViewItem { Tag = new ZALDETIA.View.WorkOrderViewTag { WorkOrder = order } });
            }

            public override double GetNumberOfBackOrdersForLineItemOnShipment(int shipmentID, Guid lineItemID)
            {
                return shipmentID == 5 && lineItemID == Orders[0].LineItemID ? 1 : 0;
            }

            public override ZALDETIA.View.IView GetView(string viewID)
            {
                return new ZALDETIA.View.ShippingView();
            }

            public override string GetContainerCodeForLineItem(Guid workOrderGroupID) { return ""; }
            public override string GetWorkOrderNumberForLineItem(string lineItemID) { return ""; }
            public override double GetTotalQuantityShipped(Guid lineItemID) { return 0; }
            public override bool IsWorkOrderSplit(string lineItemID) { return false; }

            public override DataSet LoadAllBackOrderReasons()
            {
                var ds = new DataSet();
                DataTable table = ds.Tables.Add("BackOrderReasons");
                table.Columns.Add("BackOrderReasonID", typeof(int));
                table.Columns.Add("Reason");
                table.Rows.Add(11, "Damaged");
                return ds;
            }
        }
}
}
