using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class WorkOrderManagerTests
    {
        // The scheduler's data, kept in memory: what the manager reads, and what it writes, in order.
        private class WorkOrderData : BaseDataAccess
        {
            public List<string> Log = new List<string>();
            public List<WorkOrder> Added = new List<WorkOrder>();
            public HashSet<string> SplitLines = new HashSet<string>();
            public Dictionary<string, ArrayList> StoredUnits = new Dictionary<string, ArrayList>();
            public Dictionary<string, string> ReleasedRuns = new Dictionary<string, string>();
            public Dictionary<string, string> Boms = new Dictionary<string, string>();
            public HashSet<string> MadeToOrder = new HashSet<string>();
            public Dictionary<int, DateTime> PlanShipDates = new Dictionary<int, DateTime>();
            public PartList Parts = new PartList();
            private int m_iNextID = 500;

            public override bool IsWorkOrderSplit(string lineItemID) { return SplitLines.Contains(lineItemID); }
            public override bool IsWorkOrderSplitExist(string lineItemID) { return StoredUnits.ContainsKey(lineItemID); }
            public override string GetBOMForLineItem(string lineItemID) { string bom; return Boms.TryGetValue(lineItemID, out bom) ? bom : string.Empty; }
            public override string GetLineItemFieldValue(string lineItemID, string fieldName) { string bom; return Boms.TryGetValue(lineItemID, out bom) ? bom : "None"; }
            public override bool IsItemMTO(string lineItemID) { return MadeToOrder.Contains(lineItemID); }
            public override void AddSplitWorkOrder(WorkOrder order, bool trackingOnly)
            {
                if (order.WorkOrderID <= 0)
                    order.WorkOrderID = m_iNextID++;
                Added.Add(order.CloneMe());
            }
            public override void AddSplitWorkOrder(WorkOrder order) { AddSplitWorkOrder(order, false); }
            public override void AddSplitWorkOrder(WorkOrder order, bool trackingOnly, System.Data.SqlClient.SqlConnection oConn) { AddSplitWorkOrder(order, trackingOnly); }
            public override void UpdateTrackingOnly(int workOrderID, bool trackingOnly) { Log.Add("tracking " + workOrderID + " " + trackingOnly); }
            public override void UpdateTrackingOnly(int workOrderID, bool trackingOnly, System.Data.SqlClient.SqlConnection oConn) { UpdateTrackingOnly(workOrderID, trackingOnly); }
            public override void UpdateTrackingOnly2(string lineItemID, bool trackingOnly) { Log.Add("line tracking " + trackingOnly); }
            public override void UpdateSplitFlag(string lineItemID, bool split) { Log.Add("split flag " + split); if (split) SplitLines.Add(lineItemID); }
            public override ArrayList GetWorkOrderIDs(string lineItemID) { return StoredUnits[lineItemID]; }
            public override WorkOrderList GetSplitWorkOrdersForTracking(string lineItemID)
            {
                WorkOrderList orders = new WorkOrderList();
                foreach (WorkOrder order in Added.Where(o => o.LineItemID.ToString() == lineItemID))
                    orders.Add(order);
                return orders;
            }
            public override string GetReleasedProductionRunForLineItem(string lineItemID) { string run; return ReleasedRuns.TryGetValue(lineItemID, out run) ? run : "None"; }
            public override void RemoveWorkOrderFromProductionRunByName(WorkOrder order, string productionRunName) { Log.Add("removed " + order.WorkOrderNumber + " from " + productionRunName); }
            public override void UpdateScheduledStatus(WorkOrder order, ScheduledStatus status) { Log.Add("status " + order.WorkOrderNumber + " " + status); }
            public override void UpdateScheduledStatus(WorkOrderList orders, ScheduledStatus status) { foreach (WorkOrder order in orders) UpdateScheduledStatus(order, status); }
            public override void ScanWorkOrderAsComplete(string operationID, string userID, string computerID, string workOrderNumber, string comment, ref string moveID, bool setComplete)
            {
                Log.Add("scanned " + workOrderNumber + " at " + operationID);
            }
            public override WorkOrderList GetWorkOrdersWithChangedShipDate(WorkOrderList orders, DateTime shipDate, int actual)
            {
                WorkOrderList changed = new WorkOrderList();
                foreach (WorkOrder order in orders)
                    if (PlanShipDates[order.WorkOrderID].Date != shipDate.Date)
                        changed.Add(order);
                return changed;
            }
            public override void SendWorkOrdersToShipDateComQueue(WorkOrderList orders, string notes)
            {
                foreach (WorkOrder order in orders)
                    Log.Add("queued " + order.WorkOrderNumber);
            }
            public override void SetShipDate(WorkOrderList orders, DateTime shipDate, bool actual, string notes)
            {
                foreach (WorkOrder order in orders)
                {
                    PlanShipDates[order.WorkOrderID] = shipDate;
                    Log.Add("ship date " + order.WorkOrderNumber + " " + shipDate.ToString("yyyy-MM-dd"));
                }
            }
            public override PartList GetAllParts(string lineItemID, int workOrderID) { return Parts; }
            public override void RelieveInventory(string lineItemID, string partsXml) { Log.Add("relieved " + partsXml); }
        }

        private static WorkOrderData Data(SchedulerConfiguration config)
        {
            WorkOrderData data = new WorkOrderData();
            data.Initialize(config, new clsUser { UserID = Guid.NewGuid() });
            return data;
        }

        // Answers the manager's modal dialogs as a user would: each dialog that opens is handed to the answer.
        private static Timer Answer(Action<Form> answer)
        {
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible).ToList())
                    answer(open);
            };
            timer.Start();
            return timer;
        }

        private static void Click(Form form, string text)
        {
            form.Controls.OfType<Button>().First(b => b.Text == text).PerformClick();
        }

        private static WorkOrder Order(int id, string number, Guid lineItemID, double quantity)
        {
            return new WorkOrder { WorkOrderID = id, WorkOrderNumber = number, LineItemID = lineItemID, Quantity = quantity, WorkOrderQty = quantity };
        }

        // A configured line item's work order is split into one record a unit, "WO100 2of3" with quantity 1, each with
        // its own ID and tracked; the line is flagged as split. A return order adds nothing.
        [Fact]
        public void ConfiguredWorkOrderIsSplitIntoOneRecordAUnit()
        {
            WorkOrderData data = Data(new SchedulerConfiguration());
            WorkOrderManager manager = new WorkOrderManager(data, new SchedulerConfiguration());
            Guid line = Guid.NewGuid();
            WorkOrderList orders = new WorkOrderList();
            orders.Add(Order(7, "WO100", line, 3));
            WorkOrder returned = Order(8, "WO101", Guid.NewGuid(), 2);
            returned.IsReturn = true;
            orders.Add(returned);

            bool refresh = false;
            WorkOrderList split = manager.SplitWorkOrders(orders, false, ref refresh);

            Assert.True(refresh);
            Assert.Equal(new[] { "WO100 1of3", "WO100 2of3", "WO100 3of3" }, split.Cast<WorkOrder>().Select(o => o.WorkOrderNumber));
            Assert.All(split.Cast<WorkOrder>(), o => Assert.Equal(1.0, o.WorkOrderQty));
            Assert.Equal(new[] { 1.0, 2.0, 3.0 }, split.Cast<WorkOrder>().Select(o => o.WorkOrderIndex));
            Assert.Equal(new[] { 500, 501, 502 }, split.Cast<WorkOrder>().Select(o => o.WorkOrderID));
            Assert.Equal(new[] { "tracking 500 False", "tracking 501 False", "tracking 502 False", "split flag True" }, data.Log);

            // Once split, the line item is not split again.
            Assert.Empty(manager.SplitWorkOrders(orders, false, ref refresh));
        }

        // A split started by hand asks first: Cancel writes nothing and asks for no reload.
        [Fact]
        public void ManualSplitCancelledWritesNothing()
        {
            WorkOrderData data = Data(new SchedulerConfiguration());
            WorkOrderManager manager = new WorkOrderManager(data, new SchedulerConfiguration());
            WorkOrderList orders = new WorkOrderList();
            orders.Add(Order(7, "WO100", Guid.NewGuid(), 3));
            using (Timer user = Answer(f => f.DialogResult = DialogResult.Cancel))
            {
                Assert.Empty(manager.SplitWorkOrders(orders, true));
            }
            Assert.Empty(data.Added);
            Assert.Empty(data.Log);
        }

        // A line item split before gets its stored unit records back, as they were saved.
        [Fact]
        public void StoredUnitRecordsAreAddedBackOnASecondSplit()
        {
            WorkOrderData data = Data(new SchedulerConfiguration());
            Guid line = Guid.NewGuid();
            data.StoredUnits[line.ToString()] = new ArrayList
            {
                new WorkOrderInfo { WorkOrderID = 21, WorkOrderNumber = "WO100 1of2", WorkOrderQty = 1, WorkOrderIndex = 1 },
                new WorkOrderInfo { WorkOrderID = 22, WorkOrderNumber = "WO100 2of2", WorkOrderQty = 1, WorkOrderIndex = 2 }
            };
            WorkOrderManager manager = new WorkOrderManager(data, new SchedulerConfiguration());

            WorkOrderList split = manager.SplitWorkOrder(Order(7, "WO100", line, 2));

            Assert.Equal(new[] { 21, 22 }, split.Cast<WorkOrder>().Select(o => o.WorkOrderID));
            Assert.Equal(new[] { "WO100 1of2", "WO100 2of2" }, split.Cast<WorkOrder>().Select(o => o.WorkOrderNumber));
            Assert.Equal(new[] { "line tracking False", "split flag True" }, data.Log);
        }

        // Without dialogs (the caller's own connection): an internal line with no BOM becomes one tracked record that
        // carries the whole quantity; a configured line one record a unit, and the line is not flagged.
        [Fact]
        public void SplitOnTheCallersConnectionKeepsAnInternalLineWhole()
        {
            WorkOrderData data = Data(new SchedulerConfiguration());
            WorkOrderManager manager = new WorkOrderManager(data, new SchedulerConfiguration());
            WorkOrder internalOrder = Order(7, "WO200", Guid.NewGuid(), 5);
            internalOrder.ConfiguratorType = ConfiguratorTypes.Internal;

            WorkOrderList whole = manager.SplitWorkOrderNotUpdateFlag(internalOrder, null);

            Assert.Equal("WO200 1of5", whole[0].WorkOrderNumber);
            Assert.Equal(5.0, whole[0].WorkOrderQty);
            Assert.Equal(new[] { "tracking 500 True", "line tracking False", "split flag True" }, data.Log);

            data.Log.Clear();
            Guid configuredLine = Guid.NewGuid();
            data.Boms[configuredLine.ToString()] = "<BOM/>";
            WorkOrderList units = manager.SplitWorkOrderNotUpdateFlag(Order(8, "WO201", configuredLine, 2), null);

            Assert.Equal(new[] { "WO201 1of2", "WO201 2of2" }, units.Cast<WorkOrder>().Select(o => o.WorkOrderNumber));
            Assert.DoesNotContain(data.Log, entry => entry.StartsWith("split flag"));
        }

        // A status chosen in the dialog is written for every order; an adjusted order stops the change before the
        // dialog; production complete is scanned for each order instead of written.
        [Fact]
        public void StatusChangeWritesTheChosenStatusAndScansCompletion()
        {
            WorkOrderData data = Data(new SchedulerConfiguration());
            WorkOrderManager manager = new WorkOrderManager(data, new SchedulerConfiguration());
            WorkOrderList orders = new WorkOrderList();
            orders.Add(Order(1, "WO1", Guid.NewGuid(), 1));
            orders.Add(Order(2, "WO2", Guid.NewGuid(), 1));
            ScheduledStatus chosen = ScheduledStatus.WaitingForParts;
            using (Timer user = Answer(f =>
            {
                if (f is FormChangeStatus)
                {
                    ((FormChangeStatus)f).Status = chosen;
                    Click(f, "OK");
                }
                else
                    f.Close();
            }))
            {
                Assert.True(manager.ChangeStatus(orders));
                Assert.Equal(new[] { "status WO1 " + chosen, "status WO2 " + chosen }, data.Log);

                data.Log.Clear();
                chosen = ScheduledStatus.Complete;
                Assert.False(manager.ChangeStatus(orders));
                Assert.Equal(new[] { "scanned WO1 at " + Guid.Empty, "scanned WO2 at " + Guid.Empty }, data.Log);

                data.Log.Clear();
                orders[1].CurrentScheduledStatus = ScheduledStatus.Adjusted;
                Assert.False(manager.ChangeStatus(orders));
                Assert.Empty(data.Log);
            }
        }

        // A new plan ship date: orders whose date changes are queued for the customer before the dates are written;
        // an order on a released schedule is taken off it when the user says so, and Cancel changes nothing.
        [Fact]
        public void PlanShipDateChangeQueuesChangedOrdersAndAsksAboutReleasedSchedules()
        {
            WorkOrderData data = Data(new SchedulerConfiguration());
            WorkOrderManager manager = new WorkOrderManager(data, new SchedulerConfiguration { SendShipDateCommunication = true });
            DateTime newDate = new DateTime(2024, 5, 10);
            WorkOrderList orders = new WorkOrderList();
            WorkOrder first = Order(1, "WO1", Guid.NewGuid(), 1);
            WorkOrder second = Order(2, "WO2", Guid.NewGuid(), 1);
            orders.Add(first);
            orders.Add(second);
            data.PlanShipDates[1] = newDate;
            data.PlanShipDates[2] = new DateTime(2024, 5, 1);
            data.ReleasedRuns[second.LineItemID.ToString()] = "Run 7";
            DialogResult onSchedule = DialogResult.Cancel;
            using (Timer user = Answer(f =>
            {
                if (f is FormChangeShipDate)
                {
                    ((FormChangeShipDate)f).SelectedDate = newDate;
                    Click(f, "OK");
                }
                else
                {
                    f.DialogResult = onSchedule;
                }
            }))
            {
                Assert.False(manager.ChangeShipDate(orders, false));
                Assert.Empty(data.Log);

                onSchedule = DialogResult.Yes;
                Assert.True(manager.ChangeShipDate(orders, false));
                Assert.Equal(new[] { "removed WO2 from Run 7", "status WO2 " + ScheduledStatus.NotScheduled, "queued WO2", "ship date WO1 2024-05-10", "ship date WO2 2024-05-10" }, data.Log);
                Assert.Equal(newDate, second.PlanShipDate);
            }
        }

        // With perpetual inventory, a work order's parts are relieved in one call, a container a part tagged with the
        // line item; without it, or without parts, nothing is relieved.
        [Fact]
        public void RelievingInventorySendsEveryPartOfTheOrder()
        {
            SchedulerConfiguration config = new SchedulerConfiguration { PerpetualInventory = true, SchedulerConnectionString = "Database=Sched", CenterpointConnectionString = "Database=CP" };
            WorkOrderData data = Data(config);
            WorkOrder order = Order(1, "WO1", Guid.NewGuid(), 1);
            WorkOrderManager manager = new WorkOrderManager(data, config);

            Assert.False(manager.RelieveInventory(order));

            data.Parts.Add(new ZALDETIA.SchedulerNET.Part { Code = "FRAME", Value = 2 });
            data.Parts.Add(new ZALDETIA.SchedulerNET.Part { Code = "SASH", Value = 1.5 });
            Assert.True(manager.RelieveInventory(order));
            string xml = data.Log.Single();
            Assert.Contains("ID=\"" + order.LineItemID + "\" Code=\"FRAME\" Quantity=\"2\"", xml);
            Assert.Contains("Code=\"SASH\" Quantity=\"1.5\"", xml);

            Assert.False(new WorkOrderManager(data, new SchedulerConfiguration()).RelieveInventory(order));
            Assert.Single(data.Log);
        }
    }
}
