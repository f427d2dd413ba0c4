// The work order manager's queries of BaseDataAccess (used by 189's WorkOrderManager: splitting a line item's work
// order into unit records, and the status, date, ship method and inventory changes made from the scheduler). The
// scheduler's WorkOrders table holds one row a work order (a split line item's unit records among them, each with its
// index); SplitWorkOrders keeps the unit records a line item was ever split into, so a split can be made again;
// ProductionRuns/ProductionRunItems hold the released runs. The line items (BOM XML, send to manufacturing, product
// code) are the quoting client's database's, the item masters (manufactured type: 1 make to order) the FENMERO
// database's. Every value goes in as a parameter.
// Virtual: a host (or a test) can answer them from its own data.
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        private const string WorkOrderColumns = "WorkOrderID, WorkOrderNumber, LineItemID, Quantity, WorkOrderQty, WorkOrderIndex, SplitFlag, " +
            "ScheduledStatus, PlanShipDate, ShipDate, LoadDate, DateCompleted, StartByDate, ShippingMethodID";

        private static DataTable Fill(SqlConnection conn, string sql, params object[] nameValues)
        {
            using (SqlCommand cmd = new SqlCommand(sql, conn))
            {
                for (int i = 0; i < nameValues.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)nameValues[i], nameValues[i + 1] ?? DBNull.Value);
                DataTable table = new DataTable();
                new SqlDataAdapter(cmd).Fill(table);
                return table;
            }
        }

        private DataTable LineItemQuery(string sql, params object[] nameValues)
        {
            using (SqlConnection conn = new SqlConnection(SchedulerConfiguration.CenterpointConnectionString))
            {
                conn.Open();
                return Fill(conn, sql, nameValues);
            }
        }

        private static WorkOrder ReadWorkOrder(DataRow row)
        {
            WorkOrder order = new WorkOrder();
            order.WorkOrderID = Get(row, "WorkOrderID", 0);
            order.WorkOrderNumber = Get(row, "WorkOrderNumber", string.Empty);
            order.LineItemID = row.IsNull("LineItemID") ? Guid.Empty : (Guid)row["LineItemID"];
            order.Quantity = Get(row, "Quantity", 0.0);
            order.WorkOrderQty = Get(row, "WorkOrderQty", 0.0);
            order.WorkOrderIndex = Get(row, "WorkOrderIndex", 0.0);
            order.SplitFlag = Get(row, "SplitFlag", false);
            order.CurrentScheduledStatus = (ScheduledStatus)Get(row, "ScheduledStatus", 0);
            order.PlanShipDate = Get(row, "PlanShipDate", DateTime.MinValue);
            order.ShipDate = Get(row, "ShipDate", DateTime.MinValue);
            order.LoadDate = Get(row, "LoadDate", DateTime.MinValue);
            order.CompletedDate = Get(row, "DateCompleted", DateTime.MinValue);
            order.StartByDate = Get(row, "StartByDate", DateTime.MinValue);
            order.ShippingMethod2ID = row.IsNull("ShippingMethodID") ? Guid.Empty : (Guid)row["ShippingMethodID"];
            return order;
        }

        private void SetWorkOrderColumn(WorkOrderList orders, string column, object value)
        {
            using (SqlConnection conn = GetSchedulerConn())
                foreach (WorkOrder order in orders)
                    Execute(conn, "UPDATE WorkOrders SET " + column + " = @Value WHERE WorkOrderID = @ID", "@Value", value, "@ID", order.WorkOrderID);
        }

        /// <summary>The line item's BOM XML (the compressed one when the client's database has its latest schema); empty when it has none.</summary>
        public virtual string GetBOMForLineItem(string lineItemID)
        {
            string bom = GetLineItemFieldValue(lineItemID, SchedulerConfiguration.SwitchToLatestCenterpointDBSchemaVersion ? "BOMXmlComp" : "BOMXml");
            return bom == "None" ? string.Empty : bom;
        }

        /// <summary>A column of the line item as text; "None" when the line item has no value there.</summary>
        public virtual string GetLineItemFieldValue(string lineItemID, string fieldName)
        {
            DataTable table = LineItemQuery("SELECT [" + fieldName.Replace("]", "]]") + "] FROM LineItems WHERE CAST(LineItemID AS VARCHAR(50)) = @ID", "@ID", lineItemID);
            if (table.Rows.Count == 0 || table.Rows[0].IsNull(0) || Convert.ToString(table.Rows[0][0]).Length == 0)
                return "None";
            return Convert.ToString(table.Rows[0][0]);
        }

        /// <summary>Whether the line item's item is made to order (its item master's manufactured type 1).</summary>
        public virtual bool IsItemMTO(string lineItemID)
        {
            DataTable line = LineItemQuery("SELECT ProductCode FROM LineItems WHERE CAST(LineItemID AS VARCHAR(50)) = @ID", "@ID", lineItemID);
            if (line.Rows.Count == 0 || line.Rows[0].IsNull(0))
                return false;
            return Query("SELECT 1 FROM dbo.ItemMasters WHERE Code = @Code AND ManufacturedType = 1", "@Code", line.Rows[0][0]).Rows.Count > 0;
        }

        /// <summary>Whether an internal requisition's line item is sent to manufacturing.</summary>
        public virtual bool IsInternalRequisitionSendToManufacturing(string lineItemID)
        {
            DataTable table = LineItemQuery("SELECT SendToManufacturing FROM LineItems WHERE CAST(LineItemID AS VARCHAR(50)) = @ID", "@ID", lineItemID);
            return table.Rows.Count > 0 && !table.Rows[0].IsNull(0) && Convert.ToBoolean(table.Rows[0][0]);
        }

        /// <summary>Whether the line item's work order is flagged as split.</summary>
        public virtual bool IsWorkOrderSplit(string lineItemID)
        {
            return SchedulerQuery("SELECT 1 FROM WorkOrders WHERE CAST(LineItemID AS VARCHAR(50)) = @ID AND SplitFlag = 1", "@ID", lineItemID).Rows.Count > 0;
        }

        /// <summary>Whether unit records of the line item are stored from an earlier split.</summary>
        public virtual bool IsWorkOrderSplitExist(string lineItemID)
        {
            return SchedulerQuery("SELECT 1 FROM SplitWorkOrders WHERE CAST(LineItemID AS VARCHAR(50)) = @ID", "@ID", lineItemID).Rows.Count > 0;
        }

        public virtual void UpdateSplitFlag(string lineItemID, bool split)
        {
            SchedulerExecute("UPDATE WorkOrders SET SplitFlag = @Split WHERE CAST(LineItemID AS VARCHAR(50)) = @ID", "@Split", split, "@ID", lineItemID);
        }

        public virtual void AddSplitWorkOrder(WorkOrder order)
        {
            AddSplitWorkOrder(order, false);
        }

        public virtual void AddSplitWorkOrder(WorkOrder order, bool trackingOnly)
        {
            using (SqlConnection conn = GetSchedulerConn())
                AddSplitWorkOrder(order, trackingOnly, conn);
        }

        /// <summary>
        /// Writes a unit record of a split (its work order row, and the stored record of the split when it is new). An
        /// order without an ID yet (0 or less) gets the next one, set on the order.
        /// </summary>
        public virtual void AddSplitWorkOrder(WorkOrder order, bool trackingOnly, SqlConnection oConn)
        {
            if (order.WorkOrderID <= 0)
                order.WorkOrderID = Convert.ToInt32(Fill(oConn, "SELECT ISNULL(MAX(WorkOrderID), 0) + 1 FROM WorkOrders").Rows[0][0]);
            Execute(oConn, "INSERT INTO WorkOrders (WorkOrderID, WorkOrderNumber, LineItemID, Quantity, WorkOrderQty, WorkOrderIndex, SplitFlag, TrackingOnly, " +
                "ScheduledStatus, PlanShipDate, StartByDate, ShippingMethodID) VALUES (@ID, @Number, @LineItemID, @Quantity, @Qty, @Index, 1, @TrackingOnly, " +
                "@Status, @PlanShipDate, @StartByDate, @ShippingMethodID)",
                "@ID", order.WorkOrderID, "@Number", order.WorkOrderNumber, "@LineItemID", order.LineItemID, "@Quantity", order.Quantity,
                "@Qty", order.WorkOrderQty, "@Index", order.WorkOrderIndex, "@TrackingOnly", trackingOnly, "@Status", (int)order.CurrentScheduledStatus,
                "@PlanShipDate", order.PlanShipDate == DateTime.MinValue ? null : (object)order.PlanShipDate,
                "@StartByDate", order.StartByDate == DateTime.MinValue ? null : (object)order.StartByDate, "@ShippingMethodID", order.ShippingMethod2ID);
            Execute(oConn, "IF NOT EXISTS (SELECT 1 FROM SplitWorkOrders WHERE WorkOrderID = @ID) INSERT INTO SplitWorkOrders (WorkOrderID, LineItemID, " +
                "WorkOrderNumber, WorkOrderQty, WorkOrderIndex) VALUES (@ID, @LineItemID, @Number, @Qty, @Index)",
                "@ID", order.WorkOrderID, "@LineItemID", order.LineItemID, "@Number", order.WorkOrderNumber, "@Qty", order.WorkOrderQty, "@Index", order.WorkOrderIndex);
        }

        /// <summary>Whether a work order is only tracked (scanned), not scheduled.</summary>
        public virtual void UpdateTrackingOnly(int workOrderID, bool trackingOnly)
        {
            using (SqlConnection conn = GetSchedulerConn())
                UpdateTrackingOnly(workOrderID, trackingOnly, conn);
        }

        public virtual void UpdateTrackingOnly(int workOrderID, bool trackingOnly, SqlConnection oConn)
        {
            Execute(oConn, "UPDATE WorkOrders SET TrackingOnly = @TrackingOnly WHERE WorkOrderID = @ID", "@TrackingOnly", trackingOnly, "@ID", workOrderID);
        }

        /// <summary>The tracking-only flag of the line item's own (unsplit) work order.</summary>
        public virtual void UpdateTrackingOnly2(string lineItemID, bool trackingOnly)
        {
            SchedulerExecute("UPDATE WorkOrders SET TrackingOnly = @TrackingOnly WHERE CAST(LineItemID AS VARCHAR(50)) = @ID AND ISNULL(WorkOrderIndex, 0) = 0",
                "@TrackingOnly", trackingOnly, "@ID", lineItemID);
        }

        /// <summary>The unit records (WorkOrderInfo) stored for the line item, in index order.</summary>
        public virtual ArrayList GetWorkOrderIDs(string lineItemID)
        {
            ArrayList list = new ArrayList();
            foreach (DataRow row in SchedulerQuery("SELECT WorkOrderID, WorkOrderNumber, WorkOrderQty, WorkOrderIndex FROM SplitWorkOrders " +
                "WHERE CAST(LineItemID AS VARCHAR(50)) = @ID ORDER BY WorkOrderIndex", "@ID", lineItemID).Rows)
            {
                WorkOrderInfo info = new WorkOrderInfo();
                info.WorkOrderID = Get(row, "WorkOrderID", 0);
                info.WorkOrderNumber = Get(row, "WorkOrderNumber", string.Empty);
                info.WorkOrderQty = Get(row, "WorkOrderQty", 0.0);
                info.WorkOrderIndex = Get(row, "WorkOrderIndex", 0.0);
                list.Add(info);
            }
            return list;
        }

        /// <summary>The line item's unit records as work orders, in index order.</summary>
        public virtual WorkOrderList GetSplitWorkOrdersForTracking(string lineItemID)
        {
            WorkOrderList orders = new WorkOrderList();
            foreach (DataRow row in SchedulerQuery("SELECT " + WorkOrderColumns + " FROM WorkOrders WHERE CAST(LineItemID AS VARCHAR(50)) = @ID " +
                "AND WorkOrderIndex > 0 ORDER BY WorkOrderIndex", "@ID", lineItemID).Rows)
                orders.Add(ReadWorkOrder(row));
            return orders;
        }

        /// <summary>
        /// Splits the units (their numbers, 1 to the quantity) off a work order into a new one, which is returned; the
        /// order keeps the rest.
        /// </summary>
        public virtual WorkOrder SplitWorkOrders(ref WorkOrder order, ArrayList unitNumbers)
        {
            WorkOrder piece = order.CloneMe();
            piece.WorkOrderID = 0;
            piece.WorkOrderQty = unitNumbers.Count;
            piece.WorkOrderNumber = order.WorkOrderNumber + "-" + (order.WorkOrderQty - unitNumbers.Count + 1);
            order.WorkOrderQty -= unitNumbers.Count;
            using (SqlConnection conn = GetSchedulerConn())
            {
                Execute(conn, "UPDATE WorkOrders SET WorkOrderQty = @Qty WHERE WorkOrderID = @ID", "@Qty", order.WorkOrderQty, "@ID", order.WorkOrderID);
                AddSplitWorkOrder(piece, false, conn);
            }
            return piece;
        }

        public virtual void UpdateScheduledStatus(WorkOrder order, ScheduledStatus status)
        {
            WorkOrderList orders = new WorkOrderList();
            orders.Add(order);
            UpdateScheduledStatus(orders, status);
        }

        public virtual void UpdateScheduledStatus(WorkOrderList orders, ScheduledStatus status)
        {
            SetWorkOrderColumn(orders, "ScheduledStatus", (int)status);
            foreach (WorkOrder order in orders)
                order.CurrentScheduledStatus = status;
        }

        /// <summary>A unit record's status; with setTrackingNumber its tracking number, with setShipDate its ship date too.</summary>
        public virtual void UpdateScheduledStatusSplitWO(int workOrderID, ScheduledStatus status, bool setTrackingNumber, string trackingNumber,
            bool setShipDate, DateTime shipDate)
        {
            using (SqlConnection conn = GetSchedulerConn())
            {
                Execute(conn, "UPDATE WorkOrders SET ScheduledStatus = @Status WHERE WorkOrderID = @ID", "@Status", (int)status, "@ID", workOrderID);
                if (setTrackingNumber)
                    Execute(conn, "UPDATE WorkOrders SET TrackingNumber = @Value WHERE WorkOrderID = @ID", "@Value", trackingNumber, "@ID", workOrderID);
                if (setShipDate)
                    Execute(conn, "UPDATE WorkOrders SET ShipDate = @Value WHERE WorkOrderID = @ID", "@Value", shipDate, "@ID", workOrderID);
            }
        }

        /// <summary>
        /// Records a work order scanned complete at an operation (a move of the user at a computer) and sets it
        /// manufactured; the move's ID comes back.
        /// </summary>
        public virtual void ScanWorkOrderAsComplete(string operationID, string userID, string computerID, string workOrderNumber, string comment,
            ref string moveID, bool setComplete)
        {
            ScanWorkOrderAsComplete(operationID, userID, computerID, workOrderNumber, comment, ref moveID, setComplete,
                (int)ScheduledStatus.Complete, string.Empty, null, null, false);
        }

        /// <summary>The scan with the status it gives, the machine it was made at and, for a repair, the repaired flag.</summary>
        public virtual void ScanWorkOrderAsComplete(string operationID, string userID, string computerID, string workOrderNumber, string comment,
            ref string moveID, bool setComplete, int moveType, string machineID, string employeeID, string reasonCode, bool repaired)
        {
            moveID = Guid.NewGuid().ToString();
            using (SqlConnection conn = GetSchedulerConn())
            {
                Execute(conn, "INSERT INTO WorkOrderMoves (MoveID, WorkOrderNumber, OperationID, MachineID, UserID, ComputerID, EmployeeID, ReasonCode, " +
                    "MoveType, Comment, MoveDate) VALUES (@MoveID, @Number, @OperationID, @MachineID, @UserID, @ComputerID, @EmployeeID, @ReasonCode, @MoveType, @Comment, GETDATE())",
                    "@MoveID", moveID, "@Number", workOrderNumber, "@OperationID", operationID, "@MachineID", machineID, "@UserID", userID,
                    "@ComputerID", computerID, "@EmployeeID", employeeID, "@ReasonCode", reasonCode, "@MoveType", moveType, "@Comment", comment);
                if (setComplete)
                    Execute(conn, "UPDATE WorkOrders SET ScheduledStatus = @Status, DateCompleted = GETDATE() WHERE WorkOrderNumber = @Number",
                        "@Status", (int)(repaired ? ScheduledStatus.Repaired : ScheduledStatus.Complete), "@Number", workOrderNumber);
            }
        }

        /// <summary>A work order's location and tracking number as entered (null leaves one as it is).</summary>
        public virtual void SetWorkOrderShippingDetails(WorkOrder order, string location, string trackingNumber)
        {
            SchedulerExecute("UPDATE WorkOrders SET Location = ISNULL(@Location, Location), TrackingNumber = ISNULL(@TrackingNumber, TrackingNumber) WHERE WorkOrderID = @ID",
                "@Location", location, "@TrackingNumber", trackingNumber, "@ID", order.WorkOrderID);
        }

        public virtual ShippingMethod GetShippingMethod(Guid shippingMethodID)
        {
            ShippingMethod method = new ShippingMethod();
            DataTable table = SchedulerQuery("SELECT ShippingMethodID, Name, TrackingNumberType, TruckingMethodType FROM ShippingMethods WHERE ShippingMethodID = @ID",
                "@ID", shippingMethodID);
            if (table.Rows.Count > 0)
            {
                method.ShippingMethodID = shippingMethodID;
                method.Name = Get(table.Rows[0], "Name", string.Empty);
                method.TrackingNumberType = (ShippingInfoTypes)Get(table.Rows[0], "TrackingNumberType", 0);
                method.TruckingMethodType = (ShippingInfoTypes)Get(table.Rows[0], "TruckingMethodType", 0);
            }
            return method;
        }

        /// <summary>Every shipping method, by name (the ship method change's choices).</summary>
        public virtual ArrayList GetAllShippingMethods()
        {
            ArrayList methods = new ArrayList();
            foreach (DataRow row in SchedulerQuery("SELECT ShippingMethodID FROM ShippingMethods ORDER BY Name").Rows)
                methods.Add(GetShippingMethod((Guid)row["ShippingMethodID"]));
            return methods;
        }

        public virtual void SetShipMethod(WorkOrderList orders, Guid shippingMethodID)
        {
            SetWorkOrderColumn(orders, "ShippingMethodID", shippingMethodID);
            foreach (WorkOrder order in orders)
                order.ShippingMethod2ID = shippingMethodID;
        }

        /// <summary>The orders whose stored plan ship date (with actual 1, the ship date) is not the new date.</summary>
        public virtual WorkOrderList GetWorkOrdersWithChangedShipDate(WorkOrderList orders, DateTime shipDate, int actual)
        {
            WorkOrderList changed = new WorkOrderList();
            foreach (WorkOrder order in orders)
            {
                DataTable table = SchedulerQuery("SELECT " + (actual == 1 ? "ShipDate" : "PlanShipDate") + " FROM WorkOrders WHERE WorkOrderID = @ID", "@ID", order.WorkOrderID);
                if (table.Rows.Count > 0 && (table.Rows[0].IsNull(0) || ((DateTime)table.Rows[0][0]).Date != shipDate.Date))
                    changed.Add(order);
            }
            return changed;
        }

        /// <summary>Queues the orders' new ship dates to be sent to their customers, with the notes.</summary>
        public virtual void SendWorkOrdersToShipDateComQueue(WorkOrderList orders, string notes)
        {
            using (SqlConnection conn = GetSchedulerConn())
                foreach (WorkOrder order in orders)
                    Execute(conn, "INSERT INTO ShipDateCommunicationQueue (WorkOrderID, Notes, DateQueued) VALUES (@ID, @Notes, GETDATE())",
                        "@ID", order.WorkOrderID, "@Notes", notes);
        }

        /// <summary>The orders' ship date (actual) or plan ship date, with the notes of the change.</summary>
        public virtual void SetShipDate(WorkOrderList orders, DateTime shipDate, bool actual, string notes)
        {
            using (SqlConnection conn = GetSchedulerConn())
                foreach (WorkOrder order in orders)
                    Execute(conn, "UPDATE WorkOrders SET " + (actual ? "ShipDate" : "PlanShipDate") + " = @Date, ShipDateNotes = @Notes WHERE WorkOrderID = @ID",
                        "@Date", shipDate, "@Notes", notes, "@ID", order.WorkOrderID);
        }

        public virtual void SetCompletionDate(WorkOrderList orders, DateTime completionDate)
        {
            SetWorkOrderColumn(orders, "DateCompleted", completionDate);
        }

        public virtual void SetLoadDate(WorkOrderList orders, DateTime loadDate)
        {
            SetWorkOrderColumn(orders, "LoadDate", loadDate);
        }

        public virtual void SetStartDate(WorkOrderList orders, DateTime startDate)
        {
            SetWorkOrderColumn(orders, "StartByDate", startDate);
            foreach (WorkOrder order in orders)
                order.StartByDate = startDate;
        }

        /// <summary>A date of the line item's own work order as a short date (0 plan ship, 1 load, 2 ship, 3 completed); empty when unset.</summary>
        public virtual string GetWorkOrderValue(string lineItemID, int value)
        {
            DataTable table = SchedulerQuery("SELECT PlanShipDate, LoadDate, ShipDate, DateCompleted FROM WorkOrders " +
                "WHERE CAST(LineItemID AS VARCHAR(50)) = @ID AND ISNULL(WorkOrderIndex, 0) = 0", "@ID", lineItemID);
            if (table.Rows.Count == 0 || table.Rows[0].IsNull(value))
                return string.Empty;
            return ((DateTime)table.Rows[0][value]).ToShortDateString();
        }

        /// <summary>The name of the released production run the line item is on; "None" when it is on none.</summary>
        public virtual string GetReleasedProductionRunForLineItem(string lineItemID)
        {
            DataTable table = SchedulerQuery("SELECT TOP 1 PR.Name FROM ProductionRuns PR INNER JOIN ProductionRunItems PRI ON PRI.ProductionRunID = PR.ProductionRunID " +
                "INNER JOIN WorkOrders WO ON WO.WorkOrderID = PRI.WorkOrderID WHERE PR.Released = 1 AND CAST(WO.LineItemID AS VARCHAR(50)) = @ID", "@ID", lineItemID);
            return table.Rows.Count == 0 ? "None" : Convert.ToString(table.Rows[0][0]);
        }

        public virtual void RemoveWorkOrderFromProductionRunByName(WorkOrder order, string productionRunName)
        {
            SchedulerExecute("DELETE PRI FROM ProductionRunItems PRI INNER JOIN ProductionRuns PR ON PR.ProductionRunID = PRI.ProductionRunID " +
                "WHERE PR.Name = @Name AND PRI.WorkOrderID = @ID", "@Name", productionRunName, "@ID", order.WorkOrderID);
        }

        /// <summary>The parts (code and quantity) of a line item's work order, from its BOM.</summary>
        public virtual PartList GetAllParts(string lineItemID, int workOrderID)
        {
            PartList parts = new PartList();
            foreach (DataRow row in SchedulerQuery("SELECT PartID, Code, Value FROM WorkOrderParts WHERE WorkOrderID = @ID AND CAST(LineItemID AS VARCHAR(50)) = @LineItemID",
                "@ID", workOrderID, "@LineItemID", lineItemID).Rows)
            {
                Part part = new Part();
                part.PartID = Get(row, "PartID", 0);
                part.Code = Get(row, "Code", string.Empty);
                part.Value = Get(row, "Value", 0.0);
                parts.Add(part);
            }
            return parts;
        }

        /// <summary>Relieves the inventory of a line item's parts (an InventoryContainer list as XML), through the inventory procedure.</summary>
        public virtual void RelieveInventory(string lineItemID, string partsXml)
        {
            InventoryProcedure("RelieveInventoryForLineItem", lineItemID, partsXml);
        }

        /// <summary>Allocates the inventory of a line item's parts (an InventoryContainer list as XML), through the inventory procedure.</summary>
        public virtual void AllocateInventory(string lineItemID, string partsXml)
        {
            InventoryProcedure("AllocateInventoryForLineItem", lineItemID, partsXml);
        }

        private void InventoryProcedure(string procedure, string lineItemID, string partsXml)
        {
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand(procedure, conn))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@LineItemID", lineItemID);
                cmd.Parameters.AddWithValue("@PartsXml", partsXml);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
