/*
 * Drives the shipping editors as a user would. Each test shows a real form, fills controls found
 * by name, clicks buttons through PerformClick and then checks what reached a fake data access.
 * WinForms timers answer the modal dialogs that the editors open. A timer's Tick runs on the UI
 * thread inside the dialog's own message loop, so a test can check boxes and press OK while the
 * click that opened the dialog is still running. ShipmentData stands in for BaseDataAccess: it
 * records stored shipments, loaded orders and status recounts, and gives fixed answers for the
 * rest.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.ShippingRevised;
using Shipment = ZALDETIA.SchedulerNET.Shipment;

namespace Suite.Tests
{
    public class MainShippingTests
    {
        /// <summary>
        /// Returns a started timer that closes each open modal form every 200 ms; disposing it
        /// stops it. The open forms are copied with ToList before closing, because closing a form
        /// changes Application.OpenForms while the loop runs over it.
        /// </summary>
        private static Timer CloseDialogs()
        {
            Timer closer = new Timer { Interval = 200 };
            closer.Tick += (s, e) => { foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) open.Close(); };
            closer.Start();
            return closer;
        }

        // A new shipment: its editor takes the name typed and stores the shipment under the number it was given.
        [Fact]
        public void ANewShipmentIsStoredWithTheNameTyped()
        {
            var data = new ShipmentData();
            using (Timer closer = CloseDialogs())
            using (var form = new AddEditShipment())
            {
                form.Initialize(new clsApplicationObject(true) { User = new ZALDETIA.User.clsUser() }, data, new SchedulerConfiguration(),
                    new Shipment { ShipmentNumber = 7, CreationDate = DateTime.Now }, false);
                // Show rather than ShowDialog keeps control in the test. The form must still be
                // shown, since Button.PerformClick does nothing for a button that cannot be
                // selected, and a button on a hidden form cannot be.
                form.Show();
                ((TextBox)form.Controls.Find("txtShipmentName", true)[0]).Text = "Monday North";
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                // The fake's GetNextShipmentNumber answers 12, so a stored number of 7 shows that
                // the editor kept the number passed to Initialize.
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Single(data.Stored);
                Assert.Equal("Monday North", data.Stored[0].Name);
                Assert.Equal(7, data.Stored[0].ShipmentNumber);
            }
        }

        // Work orders picked for a shipment: each line item gets its group, a client already on a drop keeps it and a new
        // client takes the next drop; the shipment is stored with them.
        [Fact]
        public void WorkOrdersPickedForAShipmentAreGroupedAndDroppedByClient()
        {
            Guid ann = Guid.NewGuid(), bob = Guid.NewGuid(), frames = Guid.NewGuid();
            var data = new ShipmentData();
            // Orders 1 and 2 share one line item and client ann; order 3 has its own line item and
            // client bob.
            data.ToShip.Add(new WorkOrder { WorkOrderID = 1, WorkOrderNumber = "1001 1of2", LineItemID = frames, ClientID = ann, Quantity = 1 });
            data.ToShip.Add(new WorkOrder { WorkOrderID = 2, WorkOrderNumber = "1001 2of2", LineItemID = frames, ClientID = ann, Quantity = 1 });
            data.ToShip.Add(new WorkOrder { WorkOrderID = 3, WorkOrderNumber = "2001 1of1", LineItemID = Guid.NewGuid(), ClientID = bob, Quantity = 1 });
            var shipment = new Shipment { ID = 7, ShipmentNumber = 7, Name = "North" };
            // Ann's existing group is on drop 2 under a different line item, so her picked orders
            // cannot join it; they form a new group that reuses drop 2.
            shipment.WorkOrderGroups.Add(new WorkOrderGroup { LineItemID = Guid.NewGuid(), ClientID = ann, DropNumber = 2 });
            Timer picker = new Timer { Interval = 100 };
            // Runs while the work order picker is modal. Ticks before the picker exists return at
            // once; once it is open, every row is checked and OK is pressed, which closes it.
            picker.Tick += (s, e) =>
            {
                Form pick = Application.OpenForms.OfType<SelectWorkOrders>().FirstOrDefault();
                if (pick == null)
                    return;
                foreach (ListViewItem item in ((ListView)pick.Controls.Find("lvWorkOrders", true)[0]).Items)
                    item.Checked = true;
                ((Button)pick.Controls.Find("btnOK", true)[0]).PerformClick();
            };
            using (picker)
            using (var form = new AddEditShipment())
            {
                form.Initialize(new clsApplicationObject(true) { User = new ZALDETIA.User.clsUser() }, data, new SchedulerConfiguration(), shipment, true);
                form.Show();
                var tabs = (TabControl)form.Controls.Find("tabShipment", true)[0];
                // A button on a tab page that is not showing cannot be selected, so PerformClick
                // would ignore it; the shipment tab is brought forward before btnSelectWO is
                // clicked.
                tabs.SelectedTab = tabs.TabPages["tpShipment"];
                // The timer starts just before the click, because the click blocks in the picker's
                // modal loop until the timer presses its OK.
                picker.Start();
                ((Button)form.Controls.Find("btnSelectWO", true)[0]).PerformClick();

                Assert.Same(shipment, data.Stored.Last());
                // Worked count: ann's existing group, plus one new group for the frames line item,
                // plus one for bob's line item gives 3, in that order. The quantity 2.0 is the two
                // orders' Quantity of 1 each. Bob, on no drop yet, gets 3, one past the highest
                // drop 2.
                Assert.Equal(3, shipment.WorkOrderGroups.Count);
                WorkOrderGroup annsFrames = shipment.WorkOrderGroups[1], bobs = shipment.WorkOrderGroups[2];
                Assert.Equal(new[] { 1, 2 }, annsFrames.WorkOrders.Cast<WorkOrder>().Select(o => o.WorkOrderID));
                Assert.Equal(2.0, annsFrames.Quantity);
                Assert.Equal(2, annsFrames.DropNumber);
                Assert.Equal(3, bobs.DropNumber);
            }
        }

        // The work order search: the status picked and the text typed become the list's condition, the text quoted so a
        // name with an apostrophe is searched for as it is.
        [Fact]
        public void TheSearchPaneGivesTheStatusAndTheTextTyped()
        {
            // Index 0 is an All entry with no statuses; index 1 holds only the Shipped status,
            // which is what the IN list of the expected condition comes from.
            var statuses = new StatusSearchList { new StatusSearch("All"), new StatusSearch("Shipped") };
            statuses[1].Status.Add((int)ScheduledStatus.Shipped);
            string condition = null;
            using (var form = new Form())
            {
                var pane = new BaseSearchControl();
                form.Controls.Add(pane);
                form.Show();
                pane.Initialize(statuses, null, null);
                // The condition stays null unless the search button raises StartSearch, so a null
                // result would show that no search ran.
                pane.StartSearch += () => condition = new ShipmentData().GetShippingViewFilter(null, pane.Filters, pane.CurrentStatus);
                ((ComboBox)pane.Controls.Find("cboStatus", true)[0]).SelectedIndex = 1;
                pane.Controls.Find("txtCustomer", true)[0].Text = "O'Neil";
                ((Button)pane.Controls.Find("btnSearch", true)[0]).PerformClick();
            }

            // The typed O'Neil has its apostrophe doubled, the SQL way to put one inside a
            // literal. It is wrapped in % signs so LIKE matches it anywhere in BillName, and it is
            // joined to the status part with AND.
            Assert.Equal("ManufacturingStatus IN (3) AND CAST(BillName AS VARCHAR(100)) LIKE '%O''Neil%'", condition);
        }

        // A weekly shipment: the shipment of the week of the date picked, shipping and loading on the days chosen, under
        // the next shipment number.
        [Fact]
        public void AWeeklyShipmentShipsOnTheDaysChosen()
        {
            var data = new ShipmentData();
            using (var form = new AddWeeklyShipment())
            {
                form.Initialize(data, new SchedulerConfiguration());
                form.Show();
                ((DateTimePicker)form.Controls.Find("dtWeek", true)[0]).Value = new DateTime(2026, 12, 16);
                ((ComboBox)form.Controls.Find("cboShipDay", true)[0]).SelectedIndex = (int)DayOfWeek.Friday;
                ((ComboBox)form.Controls.Find("cboLoadDay", true)[0]).SelectedIndex = (int)DayOfWeek.Thursday;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                // The day combos were set by DayOfWeek value, so the test expects their items in
                // Sunday-first order. The picked day is a Wednesday, so the name must carry the
                // Sunday that starts its week, and the ship and load dates must be the Friday and
                // Thursday of that same week.
                Assert.Equal(DialogResult.OK, form.DialogResult);
            }
            Shipment weekly = data.Stored.Single();
            // 12 is the fake's GetNextShipmentNumber answer, so the weekly form must take its
            // number from the data access.
            Assert.Equal(12, weekly.ShipmentNumber);
            Assert.Equal(new DateTime(2026, 12, 18), weekly.ShipDate);
            Assert.Equal(new DateTime(2026, 12, 17), weekly.LoadDate);
            Assert.Equal("Week of " + new DateTime(2026, 12, 13).ToShortDateString(), weekly.Name);
        }

        // Loading a shipment's group from the shipment list's editor: the whole quantity chosen is stored on the group, each
        // of its work orders is marked loaded, and the shipment's status is worked out again.
        [Fact]
        public void LoadingAGroupMarksItsOrdersLoaded()
        {
            var data = new ShipmentData();
            var shipment = new Shipment { ID = 7, ShipmentNumber = 7, Name = "North" };
            // The group's Quantity of 5 is its two orders' WorkOrderQty, 2 plus 3.
            var group = new WorkOrderGroup { ID = Guid.NewGuid(), ShipmentID = 7, Quantity = 5, ConfiguratorTypes = ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor };
            group.WorkOrders.Add(new WorkOrder { WorkOrderID = 1, ConfiguratorType = ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, WorkOrderQty = 2 });
            group.WorkOrders.Add(new WorkOrder { WorkOrderID = 2, ConfiguratorType = ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, WorkOrderQty = 3 });
            shipment.WorkOrderGroups.Add(group);
            var user = new ZALDETIA.User.clsUser { SecurityXML = "<Security><MPShpLoadQty value='true'/></Security>" };
            Timer loader = new Timer { Interval = 100 };
            loader.Tick += (s, e) =>
            {
                Form load = Application.OpenForms.OfType<AddQuantityLoaded>().FirstOrDefault();
                if (load == null)
                    return;
                var choices = (ComboBox)load.Controls.Find("cbxLoadQty", true)[0];
                // The last choice is the total of all unloaded orders, as ShippingTests shows for
                // AddQuantityLoaded. No order is loaded yet here, so 2 plus 3 gives 5, the amount
                // later checked on the group.
                choices.SelectedIndex = choices.Items.Count - 1;
                ((Button)load.Controls.Find("btnOK", true)[0]).PerformClick();
            };
            using (loader)
            using (var form = new Form())
            {
                var editor = new AddEditShipmentControl { Dock = DockStyle.Fill };
                form.Controls.Add(editor);
                form.Show();
                // RefreshControls must fill lvWorkOrderGroups from the shipment for Items[0] to
                // exist. Selecting that row makes the group the target of the context menu item.
                editor.Initialize(new clsApplicationObject(true) { User = user }, data, new SchedulerConfiguration(), null, true, false);
                editor.RefreshControls(shipment, true, false, false, true);
                var list = (ListView)editor.Controls.Find("lvWorkOrderGroups", true)[0];
                list.Items[0].Selected = true;
                loader.Start();
                list.ContextMenuStrip.Items["miQtyLoaded"].PerformClick();

                Assert.Equal(5.0, data.QuantityLoaded[group.ID]);
                Assert.Equal(new[] { 1, 2 }, data.Loaded);
                Assert.Equal(new[] { 7 }, data.StatusWorkedOut);
            }
        }

        /// <summary>
        /// Fake data access. Only the calls these tests reach are overridden, each recording its
        /// input in a public field or giving a fixed answer; any other call falls through to
        /// BaseDataAccess.
        /// </summary>
        private class ShipmentData : BaseDataAccess
        {
            /// <summary>
            /// Holds the last quantity per work order group; the indexer replaces an earlier value
            /// for the same ID.
            /// </summary>
            public readonly System.Collections.Generic.Dictionary<Guid, double> QuantityLoaded = new System.Collections.Generic.Dictionary<Guid, double>();
            public readonly System.Collections.Generic.List<int> Loaded = new System.Collections.Generic.List<int>(), StatusWorkedOut = new System.Collections.Generic.List<int>();

            public override void UpdateWOGroupQtyLoaded(Guid workOrderGroupID, double quantityLoaded)
            {
                QuantityLoaded[workOrderGroupID] = quantityLoaded;
            }

            /// <summary>
            /// Records only calls with loaded set to true; the ref flag is left as it came in.
            /// </summary>
            public override void UpdateWOLoadStatus(WorkOrder workOrder, ref bool loaded)
            {
                if (loaded)
                    Loaded.Add(workOrder.WorkOrderID);
            }

            /// <summary>
            /// The connection is never used, so callers may pass null. The shipment ID is recorded,
            /// and the status answered is always Loaded.
            /// </summary>
            public override int UpdateShipmentStatus(System.Data.SqlClient.SqlConnection conn, int shipmentID)
            {
                StatusWorkedOut.Add(shipmentID);
                return (int)ZALDETIA.SchedulerNET.ShipmentStatus.Loaded;
            }

            /// <summary>
            /// Fixed at 12, the number the weekly shipment test expects and one that differs from
            /// the new-shipment test's 7.
            /// </summary>
            public override int GetNextShipmentNumber()
            {
                return 12;
            }

            public readonly WorkOrderList ToShip = new WorkOrderList();

            /// <summary>
            /// Hands back the same ToShip list on each call, so the work orders a test adds
            /// beforehand are the ones the editor gets.
            /// </summary>
            public override WorkOrderList GetWorkOrdersToShip()
            {
                return ToShip;
            }


            /// <summary>
            /// Holds every shipment passed to AddSmartShipment, in call order; the pick test reads
            /// the last one.
            /// </summary>
            public readonly ShipmentList Stored = new ShipmentList();

            public override void AddSmartShipment(Shipment shipment)
            {
                Stored.Add(shipment);
            }

            /// <summary>
            /// Empty lists, so no zone or shipping method is on offer to the editors.
            /// </summary>
            public override ShippingZoneList GetShippingZones()
            {
                return new ShippingZoneList();
            }

            public override ShippingMethodList GetShippingMethods()
            {
                return new ShippingMethodList();
            }

            public override bool CheckShipmentName(string name)
            {
                return false;
            }
        }
    }
}
