// The shipping screens' queries of BaseDataAccess: missing from the first commit; written from their callers (104's
// back order reason form, its remove-work-orders and shipment-complete forms, the trailer lists and packaging types, the
// shipment details and its work order selection, the packing slips), on the tables and
// columns they read (a truck's columns are its properties).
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
        /// a condition, when given, narrows the work orders (WO) further.</summary>
        public virtual void GetOrdersForWorkOrderGroup(IView view, ArrayList workOrderGroupIDs, string condition, int type)
        {
            if (workOrderGroupIDs.Count == 0)
            {
                return;
            }
            ArrayList values = new ArrayList();
            string groups = Parameters("@Group", workOrderGroupIDs, values);
            FillOrders(view, Query("SELECT WO.*, WOWOG.WorkOrderGroupID FROM dbo.WorkOrders WO " +
                "INNER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID WHERE WOWOG.WorkOrderGroupID IN (" + groups + ")" +
                (type == 2 ? " AND EXISTS (SELECT 1 FROM dbo.AssemblySequence ASQ WHERE ASQ.WorkOrderGroupID = WOWOG.WorkOrderGroupID)" : string.Empty) +
                (string.IsNullOrEmpty(condition) ? string.Empty : " AND (" + condition + ")") + " ORDER BY WO.WorkOrderNumber", values.ToArray()));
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
            string where = "(" + (workOrderIDs.Count > 0 ? "WO.WorkOrderID IN (" + Parameters("@WorkOrder", workOrderIDs, values) + ")" : "1 = 0") +
                " OR " + (lineItemIDs.Count > 0 ? "WO.LineItemID IN (" + Parameters("@LineItem", lineItemIDs, values) + ")" : "1 = 0") + ")";
            if (existWorkOrders != null && existWorkOrders.Count > 0)
            {
                where += " AND WO.WorkOrderID NOT IN (" + Parameters("@Exist", existWorkOrders, values) + ")";
            }
            FillOrders(view, Query("SELECT WO.*, WOWOG.WorkOrderGroupID FROM dbo.WorkOrders WO " +
                "LEFT OUTER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID WHERE " + where + " ORDER BY WO.WorkOrderNumber", values.ToArray()));
        }

        /// <summary>One parameter a value ("@Name0, @Name1, ..."), their names and values added to the list.</summary>
        private static string Parameters(string name, ArrayList items, ArrayList values)
        {
            string[] names = new string[items.Count];
            for (int i = 0; i < items.Count; i++)
            {
                names[i] = name + i;
                values.Add(names[i]);
                values.Add(items[i]);
            }
            return string.Join(", ", names);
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
            try
            {
                header.LoadXml(quoteHeader);
            }
            catch (System.Xml.XmlException)
            {
                return string.Empty;
            }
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

        /// <summary>A line item's extra data XML as elements a packing slip's work order holds: without its declaration, or,
        /// when it is no XML, as one escaped ExtraData element; nothing for none.</summary>
        public virtual string ReformatExtraData(string extraData)
        {
            if (string.IsNullOrEmpty(extraData))
            {
                return string.Empty;
            }
            System.Xml.XmlDocument document = new System.Xml.XmlDocument();
            try
            {
                document.LoadXml(extraData);
                return document.DocumentElement.OuterXml;
            }
            catch (System.Xml.XmlException)
            {
                return "<ExtraData>" + System.Security.SecurityElement.Escape(extraData) + "</ExtraData>";
            }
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
}
