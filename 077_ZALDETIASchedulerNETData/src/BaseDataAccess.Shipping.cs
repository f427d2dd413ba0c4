// The shipping screens' queries of BaseDataAccess (used by 104's back order reason form, its remove-work-orders and
// shipment-complete forms, the trailer lists and packaging types, the shipment details and its work order selection, the
// packing slips), on the tables and columns they read (a truck's columns are its properties).
// Virtual: a host (or a test) can answer them from its own data.
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>The reasons a work order can go on back order: table BackOrderReasons (BackOrderReasonID, Reason).</summary>
        public virtual DataSet LoadAllBackOrderReasons()
        {
            DataSet result = new DataSet();
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand("SELECT BackOrderReasonID, Reason FROM BackOrderReasons ORDER BY Reason", conn))
            {
                new SqlDataAdapter(cmd).Fill(result, "BackOrderReasons");
            }
            return result;
        }

        /// <summary>The trucks (trailers) not deleted, of a branch; an empty branch gives every branch's.</summary>
        public virtual TruckList GetAllTrucks(string branchID)
        {
            TruckList trucks = new TruckList();
            DataTable table = Query("SELECT T.ID, T.Name, T.VinNumber, T.PlateNumber, T.Size, T.Type, T.Capacity, T.AreaCapacity, T.BranchID, B.Name AS BranchName " +
                "FROM dbo.Trucks T LEFT OUTER JOIN dbo.Branches B ON B.BranchID = T.BranchID " +
                "WHERE T.IsDeleted = 0 AND (@BranchID = '' OR CAST(T.BranchID AS VARCHAR(20)) = @BranchID) ORDER BY T.Name", "@BranchID", branchID ?? string.Empty);
            foreach (DataRow row in table.Rows)
            {
                trucks.Add(new Truck
                {
                    ID = Get(row, "ID", 0), Name = Get(row, "Name", string.Empty), VinNumber = Get(row, "VinNumber", string.Empty),
                    PlateNumber = Get(row, "PlateNumber", string.Empty), Size = Get(row, "Size", string.Empty), Type = Get(row, "Type", string.Empty),
                    Capacity = Get(row, "Capacity", 0.0), AreaCapacity = Get(row, "AreaCapacity", 0m), BranchID = Get(row, "BranchID", 0),
                    BranchName = Get(row, "BranchName", string.Empty)
                });
            }
            return trucks;
        }

        /// <summary>Saves a truck (trailer): a new one (ID 0) is added and takes its new ID, another is updated.</summary>
        public virtual void AddSmartTruck(Truck truck)
        {
            object[] values = { "@Name", truck.Name, "@VinNumber", truck.VinNumber, "@PlateNumber", truck.PlateNumber, "@Size", truck.Size,
                "@Type", truck.Type, "@Capacity", truck.Capacity, "@AreaCapacity", truck.AreaCapacity, "@BranchID", truck.BranchID, "@ID", truck.ID };
            if (truck.ID == 0)
            {
                DataTable added = Query("INSERT INTO dbo.Trucks (Name, VinNumber, PlateNumber, Size, Type, Capacity, AreaCapacity, BranchID, IsDeleted) " +
                    "VALUES (@Name, @VinNumber, @PlateNumber, @Size, @Type, @Capacity, @AreaCapacity, @BranchID, 0); SELECT CAST(SCOPE_IDENTITY() AS INT) AS ID", values);
                truck.ID = Get(added.Rows[0], "ID", 0);
            }
            else
            {
                Query("UPDATE dbo.Trucks SET Name = @Name, VinNumber = @VinNumber, PlateNumber = @PlateNumber, Size = @Size, Type = @Type, " +
                    "Capacity = @Capacity, AreaCapacity = @AreaCapacity, BranchID = @BranchID WHERE ID = @ID", values);
            }
        }

        /// <summary>Deletes a truck: it is marked deleted (the shipments that used it keep it).</summary>
        public virtual void DeleteTruck(Truck truck)
        {
            Query("UPDATE dbo.Trucks SET IsDeleted = 1 WHERE ID = @ID", "@ID", truck.ID);
            truck.IsDeleted = true;
        }

        /// <summary>The shipments in one of the given states (the targets work orders can be moved to), by number.</summary>
        public virtual ShipmentList GetShipments(ShipmentStatus[] statuses)
        {
            ShipmentList shipments = new ShipmentList();
            System.Collections.Generic.List<object> values = new System.Collections.Generic.List<object>();
            System.Collections.Generic.List<string> names = new System.Collections.Generic.List<string>();
            for (int i = 0; i < statuses.Length; i++)
            {
                names.Add("@Status" + i);
                values.Add("@Status" + i);
                values.Add((int)statuses[i]);
            }
            if (names.Count == 0)
            {
                return shipments;
            }
            DataTable table = Query("SELECT ShipmentID, ShipmentName, Status, Notes, ShipDate, LoadDate FROM dbo.Shipments " +
                "WHERE Status IN (" + string.Join(", ", names) + ") ORDER BY ShipmentID", values.ToArray());
            foreach (DataRow row in table.Rows)
            {
                shipments.Add(new Shipment
                {
                    ID = Get(row, "ShipmentID", 0), ShipmentNumber = Get(row, "ShipmentID", 0), Name = Get(row, "ShipmentName", string.Empty),
                    Status = (ShipmentStatus)Get(row, "Status", 0), Notes = Get(row, "Notes", string.Empty),
                    ShipDate = Get(row, "ShipDate", System.DateTime.MinValue), LoadDate = Get(row, "LoadDate", System.DateTime.MinValue)
                });
            }
            return shipments;
        }

        /// <summary>The shipping zones, by name: table ShippingZones (ShippingZoneID, Name, Notes, IntegrationID).</summary>
        public virtual ShippingZoneList GetShippingZones()
        {
            ShippingZoneList zones = new ShippingZoneList();
            foreach (DataRow row in Query("SELECT ShippingZoneID, Name, Notes, IntegrationID FROM dbo.ShippingZones ORDER BY Name").Rows)
            {
                zones.Add(new ShippingZone { ShippingZoneID = Get(row, "ShippingZoneID", System.Guid.Empty), Name = Get(row, "Name", string.Empty),
                    Notes = Get(row, "Notes", string.Empty), IntegrationID = Get(row, "IntegrationID", string.Empty) });
            }
            return zones;
        }

        /// <summary>The shipping methods, by name: table ShippingMethods (ShippingMethodID, Name, TrackingNumberType, TruckingMethodType).</summary>
        public virtual ShippingMethodList GetShippingMethods()
        {
            ShippingMethodList methods = new ShippingMethodList();
            foreach (DataRow row in Query("SELECT ShippingMethodID, Name, TrackingNumberType, TruckingMethodType FROM dbo.ShippingMethods ORDER BY Name").Rows)
            {
                methods.Add(new ShippingMethod { ShippingMethodID = Get(row, "ShippingMethodID", System.Guid.Empty), Name = Get(row, "Name", string.Empty),
                    TrackingNumberType = (ShippingInfoTypes)Get(row, "TrackingNumberType", 0), TruckingMethodType = (ShippingInfoTypes)Get(row, "TruckingMethodType", 0) });
            }
            return methods;
        }

        /// <summary>Whether a shipment of that name exists.</summary>
        public virtual bool CheckShipmentName(string name)
        {
            return Query("SELECT ShipmentID FROM dbo.Shipments WHERE ShipmentName = @Name", "@Name", name).Rows.Count > 0;
        }

        /// <summary>Every branch, by name (an internal shipment's receiving location): NameInt items under the FENMERO schema
        /// (a NameIntList), NameGUID items otherwise (a NameGUIDList).</summary>
        public virtual IList GetAllBranches()
        {
            DataTable table = Query("SELECT BranchID, Name FROM dbo.Branches ORDER BY Name");
            if (SchedulerConfiguration.UseFENMEROSchema)
            {
                NameIntList ints = new NameIntList();
                foreach (DataRow row in table.Rows)
                {
                    ints.Add(new NameInt { ID = Get(row, "BranchID", 0), Name = Get(row, "Name", string.Empty) });
                }
                return ints;
            }
            NameGUIDList guids = new NameGUIDList();
            foreach (DataRow row in table.Rows)
            {
                guids.Add(new NameGUID { ID = new System.Guid(Get(row, "BranchID", System.Guid.Empty.ToString())), Name = Get(row, "Name", string.Empty) });
            }
            return guids;
        }

        /// <summary>The work orders on no shipment yet (the ones a shipment can take), by work order number.</summary>
        public virtual WorkOrderList GetWorkOrdersToShip()
        {
            WorkOrderList orders = new WorkOrderList();
            DataTable table = Query("SELECT WO.WorkOrderID, WO.WorkOrderNumber, WO.WorkOrderQty, WO.PlanShipDate, WO.ShippingMethodID FROM dbo.WorkOrders WO " +
                "WHERE NOT EXISTS (SELECT 1 FROM dbo.WorkOrdersToWorkOrderGroups WOWOG INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID " +
                "WHERE WOWOG.WorkOrderID = WO.WorkOrderID AND WOG.ShipmentID IS NOT NULL) ORDER BY WO.WorkOrderNumber");
            foreach (DataRow row in table.Rows)
            {
                orders.Add(new WorkOrder { WorkOrderID = Get(row, "WorkOrderID", 0), WorkOrderNumber = Get(row, "WorkOrderNumber", string.Empty),
                    WorkOrderQty = Get(row, "WorkOrderQty", 0.0), PlanShipDate = Get(row, "PlanShipDate", System.DateTime.MinValue),
                    ShippingMethod2ID = Get(row, "ShippingMethodID", System.Guid.Empty) });
            }
            return orders;
        }

        /// <summary>A scheduler report (SchedulerActiveReports) by its ID, with its layout when withDefinition; an empty one when none has it.</summary>
        public virtual SchedulerActiveReport GetSchedulerActiveReport(string reportID, bool withDefinition)
        {
            SchedulerActiveReport report = new SchedulerActiveReport();
            DataTable table = Query("SELECT ID, Name, Description, RecordSetPattern" + (withDefinition ? ", Definition" : string.Empty) +
                " FROM dbo.SchedulerActiveReports WHERE CAST(ID AS VARCHAR(50)) = @ID", "@ID", reportID);
            if (table.Rows.Count > 0)
            {
                DataRow row = table.Rows[0];
                report.ID = Get(row, "ID", string.Empty);
                report.Name = Get(row, "Name", string.Empty);
                report.Description = Get(row, "Description", string.Empty);
                report.RecordSetPattern = Get(row, "RecordSetPattern", string.Empty);
                report.Definition = Get(row, "Definition", string.Empty);
            }
            return report;
        }

        /// <summary>Every scheduler report with its layout, as ZALDETIA.CommonLibrary.ActiveReport items (the sub-reports a report can load).</summary>
        public virtual ArrayList GetAllActiveReports()
        {
            ArrayList reports = new ArrayList();
            foreach (DataRow row in Query("SELECT ID, Name, Description, Definition, RecordSetPattern, SubReport FROM dbo.SchedulerActiveReports ORDER BY Name").Rows)
            {
                reports.Add(new ZALDETIA.CommonLibrary.ActiveReport { ID = Get(row, "ID", string.Empty), Name = Get(row, "Name", string.Empty),
                    Description = Get(row, "Description", string.Empty), Definition = Get(row, "Definition", string.Empty),
                    RecordSetPattern = Get(row, "RecordSetPattern", string.Empty), SubReport = Get(row, "SubReport", false) });
            }
            return reports;
        }

        // The packing slips' queries (104's Paperwork). A work order's columns are its properties, as a truck's are.

        /// <summary>The orders of the work order groups, into the view: each row a WorkOrderViewTag with its work order and
        /// the values of the view's fields (by their backend names). Type 2 takes only the groups with split assemblies;
        /// its callers give no condition.</summary>
        public virtual void GetOrdersForWorkOrderGroup(IView view, ArrayList workOrderGroupIDs, string condition, int type)
        {
            if (workOrderGroupIDs.Count == 0)
            {
                return;
            }
            ArrayList values = new ArrayList();
            string groups = InList("@Group", workOrderGroupIDs, values);
            FillOrders(view, Query("SELECT WO.*, WOWOG.WorkOrderGroupID FROM dbo.WorkOrders WO " +
                "INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID WHERE WOWOG.WorkOrderGroupID IN (" + groups + ")" +
                (type == 2 ? " AND EXISTS (SELECT 1 FROM dbo.AssemblySequence ASQ WHERE ASQ.WorkOrderGroupID = WOWOG.WorkOrderGroupID)" : string.Empty) +
                " ORDER BY WO.WorkOrderNumber", values.ToArray()));
        }

        /// <summary>The orders the filters name (split work orders by ID, others by line item), less the work orders
        /// already listed (IDs), into the view as GetOrdersForWorkOrderGroup fills it.</summary>
        public virtual void GetOrdersWithStatus(IView view, System.Collections.Generic.List<int> status, FilterList filterList, byte workOrderPrint, ArrayList existWorkOrders, OrderFilterList orders)
        {
            ArrayList workOrderIDs = new ArrayList(), lineItemIDs = new ArrayList(), values = new ArrayList();
            foreach (OrderFilter order in orders)
            {
                if (order.SplitFlag)
                {
                    workOrderIDs.Add(System.Convert.ToInt32(order.ItemID));
                }
                else
                {
                    lineItemIDs.Add(new System.Guid(order.ItemID));
                }
            }
            string where = "(" + (workOrderIDs.Count > 0 ? "WO.WorkOrderID IN (" + InList("@WorkOrder", workOrderIDs, values) + ")" : "1 = 0") +
                " OR " + (lineItemIDs.Count > 0 ? "WO.LineItemID IN (" + InList("@LineItem", lineItemIDs, values) + ")" : "1 = 0") + ")";
            if (existWorkOrders != null && existWorkOrders.Count > 0)
            {
                where += " AND WO.WorkOrderID NOT IN (" + InList("@Exist", existWorkOrders, values) + ")";
            }
            FillOrders(view, Query("SELECT WO.*, WOWOG.WorkOrderGroupID FROM dbo.WorkOrders WO " +
                "LEFT OUTER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID WHERE " + where + " ORDER BY WO.WorkOrderNumber", values.ToArray()));
        }

        private static void FillOrders(IView view, DataTable table)
        {
            foreach (DataRow row in table.Rows)
            {
                WorkOrder order = new WorkOrder();
                foreach (DataColumn column in table.Columns)
                {
                    System.Reflection.PropertyInfo property = typeof(WorkOrder).GetProperty(column.ColumnName);
                    if (property != null && property.CanWrite && !row.IsNull(column))
                    {
                        System.Type type = System.Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
                        property.SetValue(order, type.IsEnum ? System.Enum.ToObject(type, row[column]) : type == typeof(System.Guid) ? new System.Guid(row[column].ToString())
                            : System.Convert.ChangeType(row[column], type, System.Globalization.CultureInfo.InvariantCulture), null);
                    }
                }
                ViewItem item = new ViewItem { Tag = new WorkOrderViewTag { WorkOrder = order, ID = order.WorkOrderID.ToString(), WorkOrderID = order.WorkOrderID.ToString(), Number = order.WorkOrderNumber } };
                foreach (ViewField field in view.Fields)
                {
                    bool bound = !string.IsNullOrEmpty(field.BackendName) && table.Columns.Contains(field.BackendName) && !row.IsNull(field.BackendName);
                    item.Fields.Add(new ViewValue { Value = bound ? System.Convert.ToString(row[field.BackendName]) : string.Empty });
                }
                view.ViewItems.Add(item);
            }
        }

        /// <summary>A value of the quote's header XML: the text of its first element of that name, else the value of its
        /// first attribute of that name (names compared ignoring case); empty when the header has neither.</summary>
        public virtual string GetQuoteHeaderFieldValueByXML(string quoteHeader, string field)
        {
            if (string.IsNullOrEmpty(quoteHeader) || string.IsNullOrEmpty(field))
            {
                return string.Empty;
            }
            System.Xml.XmlDocument header = new System.Xml.XmlDocument();
            header.LoadXml(quoteHeader);
            string attribute = null;
            foreach (System.Xml.XmlElement element in header.GetElementsByTagName("*"))
            {
                if (string.Equals(element.LocalName, field, System.StringComparison.OrdinalIgnoreCase))
                {
                    return element.InnerText;
                }
                foreach (System.Xml.XmlAttribute candidate in element.Attributes)
                {
                    if (attribute == null && string.Equals(candidate.LocalName, field, System.StringComparison.OrdinalIgnoreCase))
                    {
                        attribute = candidate.Value;
                    }
                }
            }
            return attribute ?? string.Empty;
        }

        /// <summary>A line item's extra data XML as elements a packing slip's work order holds: without its declaration;
        /// nothing for none.</summary>
        public virtual string ReformatExtraData(string extraData)
        {
            if (string.IsNullOrEmpty(extraData))
            {
                return string.Empty;
            }
            System.Xml.XmlDocument document = new System.Xml.XmlDocument();
            document.LoadXml(extraData);
            return document.DocumentElement.OuterXml;
        }

        /// <summary>The container code of a work order group (WorkOrderGroups.ContainerCode).</summary>
        public virtual string GetContainerCodeForLineItem(System.Guid workOrderGroupID)
        {
            DataTable table = Query("SELECT ContainerCode FROM dbo.WorkOrderGroups WHERE WorkOrderGroupID = @ID", "@ID", workOrderGroupID);
            return table.Rows.Count > 0 ? Get(table.Rows[0], "ContainerCode", string.Empty) : string.Empty;
        }

        /// <summary>The work order number of a line item (of its first unit record when it is split).</summary>
        public virtual string GetWorkOrderNumberForLineItem(string lineItemID)
        {
            DataTable table = Query("SELECT TOP 1 WorkOrderNumber FROM dbo.WorkOrders WHERE LineItemID = @ID ORDER BY WorkOrderIndex", "@ID", new System.Guid(lineItemID));
            return table.Rows.Count > 0 ? Get(table.Rows[0], "WorkOrderNumber", string.Empty) : string.Empty;
        }

        /// <summary>What a line item's groups have shipped so far.</summary>
        public virtual double GetTotalQuantityShipped(System.Guid lineItemID)
        {
            DataTable table = Query("SELECT ISNULL(SUM(ShippedQuantity), 0) AS Shipped FROM dbo.WorkOrderGroups WHERE LineItemID = @ID", "@ID", lineItemID);
            return Get(table.Rows[0], "Shipped", 0.0);
        }

        /// <summary>How many of a line item's work orders on the shipment are back ordered.</summary>
        public virtual double GetNumberOfBackOrdersForLineItemOnShipment(int shipmentID, System.Guid lineItemID)
        {
            DataTable table = Query("SELECT COUNT(*) AS BackOrders FROM dbo.WorkOrders WO INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID " +
                "INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID WHERE WOG.ShipmentID = @ShipmentID AND WO.LineItemID = @LineItemID AND WO.BackOrdered = 1",
                "@ShipmentID", shipmentID, "@LineItemID", lineItemID);
            return Get(table.Rows[0], "BackOrders", 0.0);
        }

        /// <summary>A branch's name and address (Name, Address1, Address2, City, State, Zip, Phone, Fax).</summary>
        public virtual DataTable GetBranch(int branchID)
        {
            return Query("SELECT Name, Address1, Address2, City, State, Zip, Phone, Fax FROM dbo.Branches WHERE BranchID = @ID", "@ID", branchID);
        }

        /// <summary>The assembly sequences of a work order group, in sequence.</summary>
        public virtual System.Collections.Generic.List<AssemblySequence> GetAssemblySequencesByWorkOrderGroupID(System.Guid workOrderGroupID)
        {
            System.Collections.Generic.List<AssemblySequence> sequences = new System.Collections.Generic.List<AssemblySequence>();
            foreach (DataRow row in Query("SELECT ASQ.AssemblySequenceID, ASQ.SequenceNumber, ASQ.IsLoaded, A.Name AS AssemblyName, A.Description AS AssemblyDescription, WO.WorkOrderNumber " +
                "FROM dbo.AssemblySequence ASQ LEFT OUTER JOIN dbo.Assemblies A ON A.AssemblyID = ASQ.AssemblyID LEFT OUTER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = ASQ.WorkOrderID " +
                "WHERE ASQ.WorkOrderGroupID = @ID ORDER BY ASQ.SequenceNumber", "@ID", workOrderGroupID).Rows)
            {
                sequences.Add(new AssemblySequence { AssemblySequenceID = Get(row, "AssemblySequenceID", 0), SequenceNumber = Get(row, "SequenceNumber", 0),
                    IsLoaded = Get(row, "IsLoaded", false), AssemblyName = Get(row, "AssemblyName", string.Empty),
                    AssemblyDescription = Get(row, "AssemblyDescription", string.Empty), WorkOrderNumber = Get(row, "WorkOrderNumber", string.Empty) });
            }
            return sequences;
        }

        /// <summary>The packaging types a work order can be shipped in: table PackagingTypes (PackagingID, Name, Weight).</summary>
        public virtual PackagingList GetAllPackagingType()
        {
            PackagingList list = new PackagingList();
            foreach (DataRow row in Query("SELECT PackagingID, Name, Weight FROM dbo.PackagingTypes ORDER BY Name").Rows)
            {
                list.Add(new Packaging { PackagingID = Get(row, "PackagingID", 0), Name = Get(row, "Name", string.Empty), Weight = Get(row, "Weight", 0.0) });
            }
            return list;
        }
}

    // The shipping module's main screens' queries (104's BaseShippingControl, AdvancedShippingControl,
    // AddEditShipmentControl and the forms they open): a shipment's row of dbo.Shipments (its number is its ID), its
    // work order groups (dbo.WorkOrderGroups) and their work orders (dbo.WorkOrdersToWorkOrderGroups, which holds each
    // order's load and printed flags in its group).
    public partial class BaseDataAccess
    {
        private const string ShipmentColumns = "S.ShipmentID, S.ShipmentName, S.Status, S.Notes, S.CreationDate, S.ShipDate, S.LoadDate, S.ReturnDate, " +
            "S.ShippingMethodID, S.ShippingZoneID, S.TrackingNumber, S.TruckingID, S.BranchID, S.ReceivingBranchID, S.InternalShipmentStatus, S.IsFinishPlanning";

        private const string GroupColumns = "WOG.WorkOrderGroupID, WOG.ShipmentID, WOG.LineItemID, WOG.Quantity, WOG.QuantityLoaded, WOG.DropNumber, WOG.Ordering, " +
            "WOG.Notes, WOG.PackagingName, WOG.PackagingWeight, S.ShipmentName, S.Status AS ShipmentStatus, " +
            "(SELECT TOP 1 Q.ClientID FROM dbo.LineItems LI INNER JOIN dbo.Quotes Q ON Q.QuoteID = LI.QuoteID WHERE LI.LineItemID = WOG.LineItemID) AS ClientID, " +
            "(SELECT MIN(CAST(ISNULL(X.ManifestPrinted, 0) AS INT)) FROM dbo.WorkOrdersToWorkOrderGroups X WHERE X.WorkOrderGroupID = WOG.WorkOrderGroupID) AS ManifestPrinted, " +
            "(SELECT MIN(CAST(ISNULL(X.PackingSlipPrinted, 0) AS INT)) FROM dbo.WorkOrdersToWorkOrderGroups X WHERE X.WorkOrderGroupID = WOG.WorkOrderGroupID) AS PackingSlipPrinted " +
            "FROM dbo.WorkOrderGroups WOG LEFT OUTER JOIN dbo.Shipments S ON S.ShipmentID = WOG.ShipmentID";

        private static Shipment ReadShipment(DataRow row)
        {
            Shipment shipment = new Shipment();
            shipment.ID = Get(row, "ShipmentID", 0);
            shipment.ShipmentNumber = shipment.ID;
            shipment.Name = Get(row, "ShipmentName", string.Empty);
            shipment.Status = (ShipmentStatus)Get(row, "Status", 0);
            shipment.Notes = Get(row, "Notes", string.Empty);
            shipment.CreationDate = Get(row, "CreationDate", System.DateTime.MinValue);
            shipment.ShipDate = Get(row, "ShipDate", System.DateTime.MinValue);
            shipment.LoadDate = Get(row, "LoadDate", System.DateTime.MinValue);
            shipment.ReturnDate = Get(row, "ReturnDate", System.DateTime.MinValue);
            shipment.ShippingMethodID = row.Table.Columns.Contains("ShippingMethodID") && !row.IsNull("ShippingMethodID") ? (System.Guid)row["ShippingMethodID"] : System.Guid.Empty;
            shipment.ShippingZoneID = row.Table.Columns.Contains("ShippingZoneID") && !row.IsNull("ShippingZoneID") ? (System.Guid)row["ShippingZoneID"] : System.Guid.Empty;
            shipment.TrackingNumber = Get(row, "TrackingNumber", string.Empty);
            shipment.TruckingID = Get(row, "TruckingID", 0);
            shipment.BranchID = Get(row, "BranchID", 0);
            shipment.ReceivingBranchID = Get(row, "ReceivingBranchID", 0);
            shipment.InternalShipmentStatus = (InternalShipmentStatus)Get(row, "InternalShipmentStatus", 0);
            shipment.IsFinishPlanning = Get(row, "IsFinishPlanning", false);
            return shipment;
        }

        private static WorkOrderGroup ReadGroup(DataRow row)
        {
            WorkOrderGroup group = new WorkOrderGroup();
            group.ID = (System.Guid)row["WorkOrderGroupID"];
            group.ShipmentID = Get(row, "ShipmentID", 0);
            group.ShipmentNumber = group.ShipmentID;
            group.ShipmentName = Get(row, "ShipmentName", string.Empty);
            group.ShipmentStatus = Get(row, "ShipmentStatus", 0);
            group.LineItemID = row.IsNull("LineItemID") ? System.Guid.Empty : (System.Guid)row["LineItemID"];
            group.Quantity = Get(row, "Quantity", 0.0);
            group.QuantityLoaded = Get(row, "QuantityLoaded", 0.0);
            group.DropNumber = Get(row, "DropNumber", 0);
            group.Ordering = Get(row, "Ordering", 0);
            group.Notes = Get(row, "Notes", string.Empty);
            group.PackagingName = Get(row, "PackagingName", string.Empty);
            group.PackagingWeight = Get(row, "PackagingWeight", 0.0);
            group.ClientID = row.Table.Columns.Contains("ClientID") && !row.IsNull("ClientID") ? (System.Guid)row["ClientID"] : System.Guid.Empty;
            group.ManifestPrinted = Get(row, "ManifestPrinted", 0) == 1;
            group.PackingSlipPrinted = Get(row, "PackingSlipPrinted", 0) == 1;
            return group;
        }

        /// <summary>The shipments (with their groups, and the groups' work orders when withWorkOrders) a condition on S picks.</summary>
        private ShipmentList ReadShipments(string where, bool withWorkOrders, params object[] nameValues)
        {
            ShipmentList shipments = new ShipmentList();
            foreach (DataRow row in Query("SELECT " + ShipmentColumns + " FROM dbo.Shipments S WHERE " + where + " ORDER BY S.ShipmentID", nameValues).Rows)
            {
                Shipment shipment = ReadShipment(row);
                foreach (DataRow groupRow in Query("SELECT " + GroupColumns + " WHERE WOG.ShipmentID = @ID ORDER BY WOG.Ordering", "@ID", shipment.ID).Rows)
                {
                    WorkOrderGroup group = ReadGroup(groupRow);
                    if (withWorkOrders)
                        group.WorkOrders.AddRange(GetWorkOrdersForWorkOrderGroup(group.ID));
                    shipment.WorkOrderGroups.Add(group);
                }
                shipments.Add(shipment);
            }
            return shipments;
        }

        /// <summary>The values of a caller's quoted list ("'a','b',"), as parameters of the list.</summary>
        private static string ListParameters(string name, string quotedList, ArrayList values)
        {
            ArrayList items = new ArrayList();
            foreach (string item in (quotedList ?? string.Empty).Split(','))
                if (item.Trim().Trim('\'').Length > 0)
                    items.Add(item.Trim().Trim('\''));
            return InList(name, items, values);
        }

        /// <summary>A shipment with its groups (and their work orders when withWorkOrders); null when there is none.</summary>
        public virtual Shipment GetShipment(int shipmentID, IView view, bool withWorkOrders)
        {
            ShipmentList shipments = ReadShipments("S.ShipmentID = @ShipmentID", withWorkOrders, "@ShipmentID", shipmentID);
            return shipments.Count == 0 ? null : shipments[0];
        }

        /// <summary>The shipments of the IDs, with their groups.</summary>
        public virtual ShipmentList GetShipments(ArrayList shipmentIDs, IView view, bool withWorkOrders)
        {
            ArrayList values = new ArrayList();
            return shipmentIDs.Count == 0 ? new ShipmentList() : ReadShipments("S.ShipmentID IN (" + InList("@Shipment", shipmentIDs, values) + ")", withWorkOrders, values.ToArray());
        }

        /// <summary>The shipments of the IDs, with their groups and the groups' work orders (a sign-off sheet lists them).</summary>
        public virtual ShipmentList GetShipmentsAndWorkOrderIDs(ArrayList shipmentIDs)
        {
            return GetShipments(shipmentIDs, null, true);
        }

        /// <summary>The shipments the caller's condition on the work orders (WO, WOWOG) picks; their groups only withWorkOrders.</summary>
        public virtual ShipmentList GetShipmentWhereClause(string where, bool withWorkOrders)
        {
            ShipmentList shipments = new ShipmentList();
            foreach (DataRow row in Query("SELECT " + ShipmentColumns + " FROM dbo.Shipments S WHERE S.ShipmentID IN (SELECT WOG.ShipmentID FROM dbo.WorkOrderGroups WOG " +
                "INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderGroupID = WOG.WorkOrderGroupID INNER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = WOWOG.WorkOrderID " +
                "WHERE " + where + ") ORDER BY S.ShipmentID").Rows)
            {
                Shipment shipment = ReadShipment(row);
                if (withWorkOrders)
                    GetWOGroups(shipment, null, true, false, null, null, null);
                shipments.Add(shipment);
            }
            return shipments;
        }

        /// <summary>Fills the shipment with the groups of the list (all its groups when not selectedOnly), each with its work
        /// orders of the line item or work order lists (all its work orders with allWorkOrders, or when both are empty).</summary>
        public virtual void GetWOGroups(Shipment shipment, IView view, bool allWorkOrders, bool selectedOnly, string workOrderGroupIDs, string lineItemIDs, string workOrderIDs)
        {
            ArrayList values = new ArrayList();
            values.Add("@ShipmentID");
            values.Add(shipment.ID);
            string where = "WOG.ShipmentID = @ShipmentID" + (selectedOnly ? " AND WOG.WorkOrderGroupID IN (" + ListParameters("@Group", workOrderGroupIDs, values) + ")" : string.Empty);
            string lineItems = ListParameters("@LineItem", lineItemIDs, values), orders = ListParameters("@WorkOrder", workOrderIDs, values);
            shipment.WorkOrderGroups.Clear();
            foreach (DataRow row in Query("SELECT " + GroupColumns + " WHERE " + where + " ORDER BY WOG.Ordering", values.ToArray()).Rows)
            {
                WorkOrderGroup group = ReadGroup(row);
                foreach (WorkOrder order in GetWorkOrdersForWorkOrderGroup(group.ID))
                    if (allWorkOrders || (lineItems == "NULL" && orders == "NULL") || (lineItemIDs ?? string.Empty).Contains(order.LineItemID.ToString()) ||
                        System.Array.IndexOf((workOrderIDs ?? string.Empty).Replace("'", string.Empty).Split(','), order.WorkOrderID.ToString()) >= 0)
                        group.WorkOrders.Add(order);
                shipment.WorkOrderGroups.Add(group);
            }
        }

        /// <summary>The shipments of the statuses (and, with inTransit, the internal ones in transit) that the list's filters
        /// pick: number, name (part of it), load date (MinValue: any), shipping branch ("0" or the empty GUID: any).</summary>
        public virtual ShipmentList GetShipments(ShipmentStatus[] statuses, string shipmentNumber, string shipmentName, System.DateTime loadDate, string shippingBranchID, bool inTransit)
        {
            ArrayList values = new ArrayList(), status = new ArrayList();
            foreach (ShipmentStatus item in statuses)
                status.Add((int)item);
            string where = "(" + (status.Count == 0 ? "1 = 1" : "S.Status IN (" + InList("@Status", status, values) + ")") +
                (inTransit ? " OR S.InternalShipmentStatus = " + (int)InternalShipmentStatus.InTransit : string.Empty) + ")";
            int number;
            if (int.TryParse(shipmentNumber, out number))
            {
                where += " AND S.ShipmentID = @Number";
                values.Add("@Number");
                values.Add(number);
            }
            if (!string.IsNullOrEmpty(shipmentName))
            {
                where += " AND S.ShipmentName LIKE @Name";
                values.Add("@Name");
                values.Add("%" + shipmentName + "%");
            }
            if (loadDate != System.DateTime.MinValue)
            {
                where += " AND CAST(S.LoadDate AS DATE) = @LoadDate";
                values.Add("@LoadDate");
                values.Add(loadDate.Date);
            }
            int branch;
            if (int.TryParse(shippingBranchID, out branch) && branch != 0)
            {
                where += " AND S.BranchID = @Branch";
                values.Add("@Branch");
                values.Add(branch);
            }
            return ReadShipments(where, false, values.ToArray());
        }

        /// <summary>The shipments of every status that the list's filters pick, as GetShipments.</summary>
        public virtual ShipmentList GetAllShipments(string shipmentNumber, string shipmentName, System.DateTime loadDate, string shippingBranchID, bool inTransit)
        {
            return GetShipments(new ShipmentStatus[0], shipmentNumber, shipmentName, loadDate, shippingBranchID, inTransit);
        }

        /// <summary>The next shipment's number: one past the highest.</summary>
        public virtual int GetNextShipmentNumber()
        {
            return System.Convert.ToInt32(Query("SELECT ISNULL(MAX(ShipmentID), 0) + 1 AS NextNumber FROM dbo.Shipments").Rows[0][0]);
        }

        /// <summary>Saves a shipment and its groups: a new one (ID 0) is added under its number, another is updated.</summary>
        public virtual void AddSmartShipment(Shipment shipment)
        {
            object[] values = { "@ID", shipment.ID == 0 ? shipment.ShipmentNumber : shipment.ID, "@Name", shipment.Name, "@Status", (int)shipment.Status, "@Notes", shipment.Notes,
                "@CreationDate", Date(shipment.CreationDate), "@ShipDate", Date(shipment.ShipDate), "@LoadDate", Date(shipment.LoadDate), "@ReturnDate", Date(shipment.ReturnDate),
                "@MethodID", shipment.ShippingMethodID, "@ZoneID", shipment.ShippingZoneID, "@TrackingNumber", shipment.TrackingNumber, "@TruckingID", shipment.TruckingID,
                "@BranchID", shipment.BranchID, "@ReceivingBranchID", shipment.ReceivingBranchID, "@Internal", (int)shipment.InternalShipmentStatus, "@Planned", shipment.IsFinishPlanning };
            Query((shipment.ID == 0 ? "INSERT INTO dbo.Shipments (ShipmentID, ShipmentName, Status, Notes, CreationDate, ShipDate, LoadDate, ReturnDate, " +
                "ShippingMethodID, ShippingZoneID, TrackingNumber, TruckingID, BranchID, ReceivingBranchID, InternalShipmentStatus, IsFinishPlanning) VALUES (@ID, @Name, @Status, @Notes, " +
                "@CreationDate, @ShipDate, @LoadDate, @ReturnDate, @MethodID, @ZoneID, @TrackingNumber, @TruckingID, @BranchID, @ReceivingBranchID, @Internal, @Planned)"
                : "UPDATE dbo.Shipments SET ShipmentName = @Name, Status = @Status, Notes = @Notes, ShipDate = @ShipDate, LoadDate = @LoadDate, ReturnDate = @ReturnDate, " +
                "ShippingMethodID = @MethodID, ShippingZoneID = @ZoneID, TrackingNumber = @TrackingNumber, TruckingID = @TruckingID, BranchID = @BranchID, " +
                "ReceivingBranchID = @ReceivingBranchID, InternalShipmentStatus = @Internal, IsFinishPlanning = @Planned WHERE ShipmentID = @ID"), values);
            if (shipment.ID == 0)
                shipment.ID = shipment.ShipmentNumber;
            foreach (WorkOrderGroup group in shipment.WorkOrderGroups)
            {
                group.ShipmentID = shipment.ID;
                AddSmartWOGroup(group);
            }
        }

        private static object Date(System.DateTime date)
        {
            return date == System.DateTime.MinValue ? null : (object)date;
        }

        /// <summary>Saves a work order group and its work orders' membership: a group not stored yet is added.</summary>
        public virtual void AddSmartWOGroup(WorkOrderGroup group)
        {
            if (group.ID == System.Guid.Empty)
                group.ID = System.Guid.NewGuid();
            object shipmentID = group.ShipmentID == 0 ? null : (object)group.ShipmentID;
            Query("IF EXISTS (SELECT 1 FROM dbo.WorkOrderGroups WHERE WorkOrderGroupID = @ID) UPDATE dbo.WorkOrderGroups SET ShipmentID = @ShipmentID, Quantity = @Quantity, " +
                "QuantityLoaded = @Loaded, DropNumber = @Drop, Ordering = @Ordering, Notes = @Notes WHERE WorkOrderGroupID = @ID ELSE INSERT INTO dbo.WorkOrderGroups " +
                "(WorkOrderGroupID, ShipmentID, LineItemID, Quantity, QuantityLoaded, DropNumber, Ordering, Notes) VALUES (@ID, @ShipmentID, @LineItemID, @Quantity, @Loaded, @Drop, @Ordering, @Notes)",
                "@ID", group.ID, "@ShipmentID", shipmentID, "@LineItemID", group.LineItemID == System.Guid.Empty ? null : (object)group.LineItemID, "@Quantity", group.Quantity,
                "@Loaded", group.QuantityLoaded, "@Drop", group.DropNumber, "@Ordering", group.Ordering, "@Notes", group.Notes);
            foreach (WorkOrder order in group.WorkOrders)
                Query("IF NOT EXISTS (SELECT 1 FROM dbo.WorkOrdersToWorkOrderGroups WHERE WorkOrderGroupID = @ID AND WorkOrderID = @WorkOrderID) " +
                    "INSERT INTO dbo.WorkOrdersToWorkOrderGroups (WorkOrderGroupID, WorkOrderID, IsLoaded, ManifestPrinted, PackingSlipPrinted) VALUES (@ID, @WorkOrderID, 0, 0, 0)",
                    "@ID", group.ID, "@WorkOrderID", order.WorkOrderID);
            group.StatusUpdate = false;
        }

        /// <summary>Adds the work orders to the shipment: those of a line item already grouped on it join that group, the
        /// others one new group a line item (with the order's client and drop number); the shipment is then stored.</summary>
        public virtual void AddWorkOrders(ref Shipment shipment, WorkOrderList workOrders)
        {
            foreach (WorkOrder order in workOrders)
            {
                WorkOrderGroup group = null;
                foreach (WorkOrderGroup existing in shipment.WorkOrderGroups)
                    if (existing.LineItemID == order.LineItemID)
                        group = existing;
                if (group == null)
                {
                    group = new WorkOrderGroup { LineItemID = order.LineItemID, ClientID = order.ClientID, DropNumber = order.DropNumber, Ordering = shipment.WorkOrderGroups.Count };
                    shipment.WorkOrderGroups.Add(group);
                }
                bool listed = false;
                foreach (WorkOrder member in group.WorkOrders)
                    listed |= member.WorkOrderID == order.WorkOrderID;
                if (!listed)
                {
                    group.WorkOrders.Add(order);
                    group.Quantity += order.SplitFlag ? order.WorkOrderQty : order.Quantity;
                }
            }
            AddSmartShipment(shipment);
        }

        /// <summary>Takes the work orders out of the other groups they are in (the shipment is about to take them).</summary>
        public virtual void RemoveWorkOrderFromExistWorkOrderGroup(Shipment shipment, WorkOrderList workOrders)
        {
            using (SqlConnection conn = GetFENMEROConn())
                foreach (WorkOrder order in workOrders)
                    Execute(conn, "DELETE WOWOG FROM dbo.WorkOrdersToWorkOrderGroups WOWOG INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID " +
                        "WHERE WOWOG.WorkOrderID = @WorkOrderID AND (WOG.ShipmentID IS NULL OR WOG.ShipmentID <> @ShipmentID)", "@WorkOrderID", order.WorkOrderID, "@ShipmentID", shipment.ID);
        }

        /// <summary>Takes the groups off their shipment (they become unassigned).</summary>
        public virtual void RemoveWOGroupFromShipmentRevised(WorkOrderGroupList groups)
        {
            MoveWOGroupToDiffShipmentRevised(groups, 0);
        }

        /// <summary>Moves the groups to the shipment (0: to none).</summary>
        public virtual void MoveWOGroupToDiffShipmentRevised(WorkOrderGroupList groups, int shipmentID)
        {
            using (SqlConnection conn = GetFENMEROConn())
                foreach (WorkOrderGroup group in groups)
                {
                    Execute(conn, "UPDATE dbo.WorkOrderGroups SET ShipmentID = @ShipmentID WHERE WorkOrderGroupID = @ID", "@ShipmentID", shipmentID == 0 ? null : (object)shipmentID, "@ID", group.ID);
                    group.ShipmentID = shipmentID;
                }
        }

        /// <summary>Deletes a shipment; its groups stay, on no shipment (with deleteGroups, they go too).</summary>
        public virtual void DeleteShipment(Shipment shipment, bool deleteGroups)
        {
            Query((deleteGroups ? "DELETE WOWOG FROM dbo.WorkOrdersToWorkOrderGroups WOWOG INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID WHERE WOG.ShipmentID = @ID; " +
                "DELETE FROM dbo.WorkOrderGroups WHERE ShipmentID = @ID; " : "UPDATE dbo.WorkOrderGroups SET ShipmentID = NULL WHERE ShipmentID = @ID; ") +
                "DELETE FROM dbo.Shipments WHERE ShipmentID = @ID", "@ID", shipment.ID);
        }

        /// <summary>Sets a shipment's status.</summary>
        public virtual void UpdateShipmentStatus(int shipmentID, ShipmentStatus status)
        {
            Query("UPDATE dbo.Shipments SET Status = @Status WHERE ShipmentID = @ID", "@Status", (int)status, "@ID", shipmentID);
        }

        /// <summary>Works out a shipment's status from its groups' loads and stores it: not loaded when nothing is loaded, loaded
        /// when every group is, else partially loaded; a shipped one stays shipped. Gives the status (-1 for no shipment).</summary>
        public virtual int UpdateShipmentStatus(SqlConnection conn, int shipmentID)
        {
            DataTable table = Query("SELECT S.Status, COUNT(WOG.WorkOrderGroupID) AS Groups, SUM(CASE WHEN WOG.QuantityLoaded > 0 THEN 1 ELSE 0 END) AS Started, " +
                "SUM(CASE WHEN WOG.QuantityLoaded >= WOG.Quantity THEN 1 ELSE 0 END) AS Loaded FROM dbo.Shipments S LEFT OUTER JOIN dbo.WorkOrderGroups WOG ON WOG.ShipmentID = S.ShipmentID " +
                "WHERE S.ShipmentID = @ID GROUP BY S.Status", "@ID", shipmentID);
            if (table.Rows.Count == 0)
                return -1;
            ShipmentStatus status = (ShipmentStatus)Get(table.Rows[0], "Status", 0);
            if (status != ShipmentStatus.Shipped && status != ShipmentStatus.PartialShipped)
            {
                int groups = Get(table.Rows[0], "Groups", 0), started = Get(table.Rows[0], "Started", 0), loaded = Get(table.Rows[0], "Loaded", 0);
                status = groups > 0 && loaded == groups ? ShipmentStatus.Loaded : started > 0 ? ShipmentStatus.PartiallyLoaded : ShipmentStatus.NotLoaded;
                UpdateShipmentStatus(shipmentID, status);
            }
            return (int)status;
        }

        /// <summary>Sets an internal shipment's transfer status.</summary>
        public virtual void UpdateInternalShipmentStatus(int shipmentID, InternalShipmentStatus status)
        {
            Query("UPDATE dbo.Shipments SET InternalShipmentStatus = @Status WHERE ShipmentID = @ID", "@Status", (int)status, "@ID", shipmentID);
        }

        /// <summary>The shipment's work orders take its receiving branch's name as their location.</summary>
        public virtual void UpdateWorkOrderLocationsOnShipment(int shipmentID)
        {
            Query("UPDATE WO SET Location = B.Name FROM dbo.WorkOrders WO INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID " +
                "INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID INNER JOIN dbo.Shipments S ON S.ShipmentID = WOG.ShipmentID " +
                "INNER JOIN dbo.Branches B ON B.BranchID = S.ReceivingBranchID WHERE S.ShipmentID = @ID", "@ID", shipmentID);
        }

        /// <summary>
        /// Completes a shipment: it is shipped today, its loaded work orders shipped. The unloaded ones stay on it
        /// (unloadedAction 0), are taken off it (1: back ordered, with the reason), or move to the target shipment (2).
        /// </summary>
        public virtual void MarkShipmentCompleted(string lockID, string userID, string machineID, int shipmentID, bool completed, short unloadedAction,
            string targetShipmentID, int backOrderReasonID, string backOrderComment, bool isInternal)
        {
            using (SqlConnection conn = GetFENMEROConn())
            {
                Execute(conn, "UPDATE dbo.Shipments SET Status = @Status, ShipDate = GETDATE() WHERE ShipmentID = @ID", "@Status", (int)ShipmentStatus.Shipped, "@ID", shipmentID);
                Execute(conn, "UPDATE WO SET ScheduledStatus = @Shipped, ShipDate = GETDATE() FROM dbo.WorkOrders WO INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID " +
                    "INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID WHERE WOG.ShipmentID = @ID AND WOWOG.IsLoaded = 1",
                    "@Shipped", (int)ScheduledStatus.Shipped, "@ID", shipmentID);
                if (unloadedAction == 0)
                    return;
                int target;
                object targetID = unloadedAction == 2 && int.TryParse(targetShipmentID, out target) && target != 0 ? (object)target : null;
                if (backOrderReasonID > 0)
                    Execute(conn, "UPDATE WO SET BackOrderReasonID = @Reason, BackOrderComment = @Comment FROM dbo.WorkOrders WO INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID " +
                        "INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID WHERE WOG.ShipmentID = @ID AND ISNULL(WOWOG.IsLoaded, 0) = 0",
                        "@Reason", backOrderReasonID, "@Comment", backOrderComment, "@ID", shipmentID);
                Execute(conn, "UPDATE dbo.WorkOrderGroups SET ShipmentID = @Target WHERE ShipmentID = @ID AND ISNULL(QuantityLoaded, 0) = 0", "@Target", targetID, "@ID", shipmentID);
            }
        }

        /// <summary>Records the back order reason (and comment) of the work orders dropped from a shipment.</summary>
        public virtual void AddBackOrderReasonToWorkOrders(WorkOrderList workOrders, int backOrderReasonID, string comment, int shipmentID)
        {
            using (SqlConnection conn = GetFENMEROConn())
                foreach (WorkOrder order in workOrders)
                    Execute(conn, "INSERT INTO dbo.WorkOrderBackOrders (WorkOrderID, ShipmentID, BackOrderReasonID, Comment, DateEntered) VALUES (@WorkOrderID, @ShipmentID, @Reason, @Comment, GETDATE())",
                        "@WorkOrderID", order.WorkOrderID, "@ShipmentID", shipmentID, "@Reason", backOrderReasonID, "@Comment", comment);
        }

        /// <summary>Adds a line to a work order's history.</summary>
        public virtual void AddWorkOrdersHistory(int workOrderID, string action, string description)
        {
            Query("INSERT INTO dbo.WorkOrderHistory (WorkOrderID, Action, Description, DateEntered) VALUES (@ID, @Action, @Description, GETDATE())",
                "@ID", workOrderID, "@Action", action, "@Description", description);
        }

        /// <summary>Sets whether the work orders are confirmed.</summary>
        public virtual void UpdateWorkOrderConfirmations(System.Collections.Generic.List<string> workOrderIDs, bool confirmed)
        {
            using (SqlConnection conn = GetFENMEROConn())
                foreach (string id in workOrderIDs)
                    Execute(conn, "UPDATE dbo.WorkOrders SET Confirmed = @Confirmed WHERE WorkOrderID = @ID", "@Confirmed", confirmed, "@ID", System.Convert.ToInt32(id));
        }

        /// <summary>A group's work orders, with their load and printed flags in it.</summary>
        public virtual WorkOrderList GetWorkOrdersForWorkOrderGroup(System.Guid workOrderGroupID)
        {
            WorkOrderList orders = new WorkOrderList();
            foreach (DataRow row in Query("SELECT WO.*, WOWOG.WorkOrderGroupID, WOWOG.IsLoaded, WOWOG.ManifestPrinted, WOWOG.PackingSlipPrinted FROM dbo.WorkOrders WO " +
                "INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID WHERE WOWOG.WorkOrderGroupID = @ID ORDER BY WO.WorkOrderNumber", "@ID", workOrderGroupID).Rows)
            {
                WorkOrder order = ReadWorkOrder(row);
                order.WorkOrderGroupID = workOrderGroupID;
                order.IsLoaded = Get(row, "IsLoaded", false);
                order.WOManifestPrinted = Get(row, "ManifestPrinted", false) ? 1 : 0;
                order.WOPackingSlipPrinted = Get(row, "PackingSlipPrinted", false) ? 1 : 0;
                order.DropNumber = Get(row, "DropNumber", 0);
                order.Location = Get(row, "Location", string.Empty);
                orders.Add(order);
            }
            return orders;
        }

        /// <summary>A group's work orders as a shipment's completion (and its confirmation) reads them: GetWorkOrdersForWorkOrderGroup.</summary>
        public virtual WorkOrderList GetWorkOrdersForShippingConform(System.Guid workOrderGroupID)
        {
            return GetWorkOrdersForWorkOrderGroup(workOrderGroupID);
        }

        /// <summary>Stores whether a work order is loaded in its group; loaded comes back as stored.</summary>
        public virtual void UpdateWOLoadStatus(WorkOrder workOrder, ref bool loaded)
        {
            Query("UPDATE dbo.WorkOrdersToWorkOrderGroups SET IsLoaded = @Loaded WHERE WorkOrderID = @ID" + (workOrder.WorkOrderGroupID == System.Guid.Empty ? string.Empty : " AND WorkOrderGroupID = @Group"),
                "@Loaded", loaded, "@ID", workOrder.WorkOrderID, "@Group", workOrder.WorkOrderGroupID);
        }

        /// <summary>Stores the loaded quantity of a group with no work orders (a line loaded by quantity) on its shipment; loaded
        /// comes back true when some of it is loaded.</summary>
        public virtual void UpdateWOLoadStatus(System.Guid workOrderGroupID, string lineItemID, ref bool loaded, string shipmentNumber, int quantityLoaded)
        {
            loaded = loaded && quantityLoaded > 0;
            Query("UPDATE dbo.WorkOrderGroups SET QuantityLoaded = @Quantity WHERE WorkOrderGroupID = @ID AND CAST(LineItemID AS VARCHAR(50)) = @LineItemID AND CAST(ShipmentID AS VARCHAR(20)) = @Shipment",
                "@Quantity", quantityLoaded, "@ID", workOrderGroupID, "@LineItemID", lineItemID, "@Shipment", shipmentNumber);
        }

        /// <summary>Stores a group's loaded quantity.</summary>
        public virtual void UpdateWOGroupQtyLoaded(System.Guid workOrderGroupID, double quantityLoaded)
        {
            Query("UPDATE dbo.WorkOrderGroups SET QuantityLoaded = @Quantity WHERE WorkOrderGroupID = @ID", "@Quantity", quantityLoaded, "@ID", workOrderGroupID);
        }

        /// <summary>Stores a group's drop number.</summary>
        public virtual void UpdateWODropNumber(System.Guid workOrderGroupID, int dropNumber)
        {
            Query("UPDATE dbo.WorkOrderGroups SET DropNumber = @Drop WHERE WorkOrderGroupID = @ID", "@Drop", dropNumber, "@ID", workOrderGroupID);
        }

        /// <summary>Stores a work order's drop number (the line item's split work order).</summary>
        public virtual void UpdateWODropNumber(string lineItemID, int workOrderID, int dropNumber)
        {
            Query("UPDATE dbo.WorkOrders SET DropNumber = @Drop WHERE WorkOrderID = @ID AND CAST(LineItemID AS VARCHAR(50)) = @LineItemID", "@Drop", dropNumber, "@ID", workOrderID, "@LineItemID", lineItemID);
        }

        /// <summary>Stores a work order's packaging, its weight and the order's weights.</summary>
        public virtual void UpdatePackagingWorkOrders(WorkOrder workOrder)
        {
            Query("UPDATE dbo.WorkOrders SET PackagingID = @PackagingID, PackagingWeight = @Weight, TotalWeight = @TotalWeight WHERE WorkOrderID = @ID",
                "@PackagingID", workOrder.PackagingID, "@Weight", workOrder.PackagingWeight, "@TotalWeight", workOrder.TotalWeight, "@ID", workOrder.WorkOrderID);
        }

        /// <summary>Stores a group's packaging and its weight.</summary>
        public virtual void UpdatePackagingWorkOrders(System.Guid workOrderGroupID, string packagingID, double weight)
        {
            Query("UPDATE dbo.WorkOrderGroups SET PackagingName = (SELECT Name FROM dbo.PackagingTypes WHERE CAST(PackagingID AS VARCHAR(50)) = @PackagingID), " +
                "PackagingWeight = @Weight WHERE WorkOrderGroupID = @ID", "@PackagingID", packagingID, "@Weight", weight, "@ID", workOrderGroupID);
        }

        /// <summary>Sets the printed flags (the caller's SET, such as "PackingSlipPrinted=1") of the work orders in their groups
        /// that the caller's condition on WO and WOWOG picks.</summary>
        public virtual void UpdatePackingSlipPrintedforWorkOrders(string where, string set)
        {
            Query("UPDATE WOWOG SET " + set + " FROM dbo.WorkOrdersToWorkOrderGroups WOWOG INNER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = WOWOG.WorkOrderID WHERE " + where);
        }

        /// <summary>Stores a work order's manifest and packing slip printed flags in its group.</summary>
        public virtual void UpdateManifestPackingSlipPrintedforWorkOrders(WorkOrder workOrder)
        {
            Query("UPDATE dbo.WorkOrdersToWorkOrderGroups SET ManifestPrinted = @Manifest, PackingSlipPrinted = @PackingSlip WHERE WorkOrderID = @ID",
                "@Manifest", workOrder.WOManifestPrinted, "@PackingSlip", workOrder.WOPackingSlipPrinted, "@ID", workOrder.WorkOrderID);
        }

        /// <summary>A branch's name; empty when there is none.</summary>
        public virtual string GetBranchName(int branchID)
        {
            DataTable table = Query("SELECT Name FROM dbo.Branches WHERE BranchID = @ID", "@ID", branchID);
            return table.Rows.Count == 0 ? string.Empty : Get(table.Rows[0], "Name", string.Empty);
        }

        /// <summary>The parent branch of the branch of that name; 0 when there is none.</summary>
        public virtual int GetParentBranchIDByBranchName(string branchName)
        {
            DataTable table = Query("SELECT ParentBranchID FROM dbo.Branches WHERE Name = @Name", "@Name", branchName);
            return table.Rows.Count == 0 ? 0 : Get(table.Rows[0], "ParentBranchID", 0);
        }

        /// <summary>The parent branch of the quote's branch; 0 when there is none.</summary>
        public virtual int GetParentBranchIDByQuoteID(string quoteID)
        {
            DataTable table = Query("SELECT B.ParentBranchID FROM dbo.Quotes Q INNER JOIN dbo.Branches B ON B.BranchID = Q.BranchID WHERE CAST(Q.QuoteID AS VARCHAR(50)) = @ID", "@ID", quoteID);
            return table.Rows.Count == 0 ? 0 : Get(table.Rows[0], "ParentBranchID", 0);
        }

        /// <summary>The multi-site machine of a multi-site ID, and the one serving a branch; empty when none.</summary>
        public virtual string GetMultiSiteMachineIDByMultiSiteID(string multiSiteID)
        {
            DataTable table = Query("SELECT MachineID FROM dbo.MultiSites WHERE CAST(MultiSiteID AS VARCHAR(50)) = @ID", "@ID", multiSiteID);
            return table.Rows.Count == 0 ? string.Empty : System.Convert.ToString(table.Rows[0][0]);
        }

        public virtual string GetMultiSiteMachineIDByBranchID(int branchID)
        {
            DataTable table = Query("SELECT M.MachineID FROM dbo.MultiSites M INNER JOIN dbo.Branches B ON B.MultiSiteID = M.MultiSiteID WHERE B.BranchID = @ID", "@ID", branchID);
            return table.Rows.Count == 0 ? string.Empty : System.Convert.ToString(table.Rows[0][0]);
        }

        /// <summary>The work orders of a shipment, with their quotes (QuoteID, QuoteNumber).</summary>
        public virtual DataTable GetShipmentWorkOrders(Shipment shipment)
        {
            return Query("SELECT WO.WorkOrderID, WO.WorkOrderNumber, Q.QuoteID, Q.QuoteNumber FROM dbo.WorkOrders WO INNER JOIN dbo.LineItems LI ON LI.LineItemID = WO.LineItemID " +
                "INNER JOIN dbo.Quotes Q ON Q.QuoteID = LI.QuoteID INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID " +
                "INNER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID WHERE WOG.ShipmentID = @ID", "@ID", shipment.ID);
        }

        /// <summary>A quote's ship date communication as report data: the quote and its work orders with their ship dates.</summary>
        public virtual string GetShipDateCommunicationXML(System.Guid quoteID, bool planned)
        {
            DataTable table = Query("SELECT Q.QuoteNumber, WO.WorkOrderNumber, WO." + (planned ? "PlanShipDate" : "ShipDate") + " AS ShipDate FROM dbo.Quotes Q " +
                "INNER JOIN dbo.LineItems LI ON LI.QuoteID = Q.QuoteID INNER JOIN dbo.WorkOrders WO ON WO.LineItemID = LI.LineItemID WHERE Q.QuoteID = @ID ORDER BY WO.WorkOrderNumber", "@ID", quoteID);
            table.TableName = "WorkOrder";
            DataSet data = new DataSet("ShipDateCommunication");
            data.Tables.Add(table);
            return data.GetXml();
        }

        /// <summary>The default reports of a type (those the product gives).</summary>
        public virtual ArrayList GetAllScheduleDefaultActiveReports(string userID, SchedulerActiveReportTypes type)
        {
            return Reports("ReportType = @Type AND IsDefaultForType = 1", "@Type", (int)type);
        }

        /// <summary>The user's reports of a type (given to no user, or to this one), and every sub-report with withSubReports.</summary>
        public virtual ArrayList GetAllScheduleActiveReports(bool withSubReports, string userID, SchedulerActiveReportTypes type)
        {
            return Reports("(ReportType = @Type AND ISNULL(IsDefaultForType, 0) = 0 AND (UserID IS NULL OR CAST(UserID AS VARCHAR(50)) = @UserID)) OR (@Sub = 1 AND SubReport = 1)",
                "@Type", (int)type, "@UserID", userID, "@Sub", withSubReports);
        }

        private ArrayList Reports(string where, params object[] nameValues)
        {
            ArrayList reports = new ArrayList();
            foreach (DataRow row in Query("SELECT ID, Name, Description, Definition, RecordSetPattern, SubReport, ReportType, IsDefaultForType FROM dbo.SchedulerActiveReports WHERE " + where + " ORDER BY Name", nameValues).Rows)
                reports.Add(new SchedulerActiveReport { ID = Get(row, "ID", string.Empty), Name = Get(row, "Name", string.Empty), Description = Get(row, "Description", string.Empty),
                    Definition = Get(row, "Definition", string.Empty), RecordSetPattern = Get(row, "RecordSetPattern", string.Empty), SubReport = Get(row, "SubReport", false),
                    ReportType = (SchedulerActiveReportTypes)Get(row, "ReportType", 0), IsDefaultForType = Get(row, "IsDefaultForType", false) });
            return reports;
        }

        /// <summary>The views of a type the user may use.</summary>
        public virtual ArrayList GetAllViews(ViewTypes viewType, string userID)
        {
            ArrayList views = new ArrayList();
            foreach (IView view in GetAllViews(userID, false))
                if (view.ViewType == viewType)
                    views.Add(view);
            return views;
        }

        /// <summary>Stores a view's definition (its fields, their filters and its sort, as GetSerialization writes them).</summary>
        public virtual void UpdateView(IView view)
        {
            SchedulerQuery("UPDATE SchedulerViews SET Definition = @Definition WHERE CAST(ViewID AS VARCHAR(50)) = @ID", "@Definition", view.GetSerialization(), "@ID", view.ID);
        }

        /// <summary>
        /// Sets the view's ServerViewName to the shipping rows it lists (a derived table the list reads with SELECT * FROM):
        /// each work order with its quote, line item, group and shipment; with Assigned only those on a shipment, with
        /// Unassigned only those on none.
        /// </summary>
        public virtual void CreateShippingView(IView view, ShipmentViewStatus status, bool dealerView, bool packingSlip)
        {
            string where = status == ShipmentViewStatus.Assigned ? " WHERE WOG.ShipmentID IS NOT NULL" : status == ShipmentViewStatus.Unassigned ? " WHERE WOG.ShipmentID IS NULL" : string.Empty;
            view.ServerViewName = "(SELECT WO.WorkOrderID, WO.WorkOrderNumber, WO.LineItemID, WO.Quantity AS WOQuantity, WO.WorkOrderIndex AS WOIndex, WO.SplitFlag, " +
                "WO.ScheduledStatus AS ManufacturingStatus, WO.PlanShipDate, WO.DateCompleted, WO.LoadDate AS WOLoadDate, WO.TrackingNumber, WO.Location, WO.DropNumber, " +
                "WO.WindowCount AS WOWindowCount, WO.TotalArea, WO.TotalWeight, WO.Invoiced, CASE WHEN WO.BackOrderReasonID IS NULL THEN 'No' ELSE 'Yes' END AS BackOrdered, " +
                "CASE WHEN EXISTS (SELECT 1 FROM dbo.AssemblySequence ASQ WHERE ASQ.WorkOrderGroupID = WOG.WorkOrderGroupID) THEN '1' ELSE '0' END AS HasSplitAssembly, " +
                "WO.ShippingMethodID AS WOShippingMethodID, SM.Name AS WOShippingMethod, WO.ShippingZoneID AS WOShippingZoneID, SZ.Name AS WOShippingZone, " +
                "LI.Quantity AS LILIQuantity, LI.LineNumber AS LILineNumber, LI.WindowCount AS LIWindowCount, LI.ConfiguratorType, LI.TaxExempt AS LITaxExempt, " +
                "LI.DealerTaxExempt AS LIDealerTaxExempt, LIM.LineNumber AS LIMLineNumber, LIM.ReturnLIM AS LIMReturnLIM, LIM.SourceLineItemMaster AS LIMSourceLineItemMaster, " +
                "Q.QuoteID, Q.QuoteNumber, Q.QuoteHeader, Q.ClientID, C.IntegrationID, C.BillName, Q.TotalWindowCount, WOWOG.WorkOrderGroupID, WOG.ShipmentID AS ShipmentNumber " +
                "FROM dbo.WorkOrders WO INNER JOIN dbo.LineItems LI ON LI.LineItemID = WO.LineItemID LEFT OUTER JOIN dbo.LineItemMasters LIM ON LIM.LineItemMasterID = LI.LineItemMasterID " +
                "INNER JOIN dbo.Quotes Q ON Q.QuoteID = LI.QuoteID LEFT OUTER JOIN dbo.Clients C ON C.ClientID = Q.ClientID " +
                "LEFT OUTER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID LEFT OUTER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID " +
                "LEFT OUTER JOIN dbo.ShippingMethods SM ON SM.ShippingMethodID = WO.ShippingMethodID LEFT OUTER JOIN dbo.ShippingZones SZ ON SZ.ShippingZoneID = WO.ShippingZoneID" + where + ") ShippingRows";
        }

        /// <summary>The shipping list's condition: the status searched for and the search pane's filters (their text quoted safely).</summary>
        public virtual string GetShippingViewFilter(IView view, FilterList filters, StatusSearch status)
        {
            System.Collections.Generic.List<string> conditions = new System.Collections.Generic.List<string>();
            if (status != null && status.Status.Count > 0)
                conditions.Add("ManufacturingStatus IN (" + string.Join(", ", status.Status.ConvertAll(delegate (int item) { return item.ToString(); }).ToArray()) + ")");
            if (filters != null)
                foreach (Filter filter in filters)
                {
                    string column = filter.Type == FilterType.SalesOrderNumber || filter.Type == FilterType.QuoteNumber ? "QuoteNumber"
                        : filter.Type == FilterType.WorkOrderNumber ? "WorkOrderNumber" : filter.Type == FilterType.Customer ? "BillName"
                        : filter.Type == FilterType.ShipmentNumber ? "ShipmentNumber" : null;
                    if (column != null)
                        conditions.Add("CAST(" + column + " AS VARCHAR(100)) LIKE '%" + ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(System.Convert.ToString(filter.Value)).Replace("[", "[[]").Replace("%", "[%]") + "%'");
                }
            return string.Join(" AND ", conditions.ToArray());
        }

        /// <summary>The rows of the shipping list the condition picks.</summary>
        public virtual int GetShippingViewRowCount(string serverViewName, string filters)
        {
            return System.Convert.ToInt32(Query("SELECT COUNT(*) FROM " + serverViewName + (string.IsNullOrEmpty(filters) ? string.Empty : " WHERE " + filters)).Rows[0][0]);
        }

        /// <summary>The names of a reader's columns.</summary>
        public virtual System.Collections.Generic.List<string> GetColumnsFromSqlDataReader(SqlDataReader reader)
        {
            System.Collections.Generic.List<string> columns = new System.Collections.Generic.List<string>();
            for (int i = 0; i < reader.FieldCount; i++)
                columns.Add(reader.GetName(i));
            return columns;
        }
    }
}
