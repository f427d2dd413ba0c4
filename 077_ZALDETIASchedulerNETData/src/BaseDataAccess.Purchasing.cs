// The purchase order queries of BaseDataAccess (used by 199's purchase order window and its editor, the special part
// search). Tables and columns as the checkout's purchasing SQL names them (PurchaseOrders, PurchasedPartsGroups,
// PurchasedParts, PartSequences, PartInstructions, Vendors, VendorPartLocations); every value goes in as a parameter.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Purchasing;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>Runs a special part search the special part search window built from its own fields.</summary>
        public DataSet SearchForSpecialOrderPart(string query)
        {
            // Hands the caller's query text straight to SearchForPart and returns its DataSet
            // unchanged.
            return SearchForPart(query);
        }

        /// <summary>
        /// Maps one PurchaseOrders row to a PurchaseOrder for LoadPurchaseOrder and
        /// GetPurchaseOrdersForVendorShipmentID. Only PurchaseOrderID is converted directly, so
        /// that column must be present and non-null. Every other column goes through Get with a
        /// fallback (0, empty text, DateTime.MinValue, or true for IsStock).
        /// </summary>
        private static PurchaseOrder PurchaseOrderFrom(DataRow row)
        {
            PurchaseOrder po = new PurchaseOrder();
            po.PurchaseOrderID = Convert.ToInt32(row["PurchaseOrderID"]);
            po.PurchaseOrderNumber = Get(row, "PurchaseOrderNumber", 0);
            po.VendorID = Get(row, "VendorID", 0);
            po.ShippingAddressID = Get(row, "ShippingAddressID", 0);
            po.Comment = Get(row, "Comment", string.Empty);
            // DateTime.MinValue stands for "no date" here. SavePurchaseOrder turns MinValue back
            // into a database null, so both sides must keep the same sentinel.
            po.ExpectedDate = Get(row, "ExpectedDate", DateTime.MinValue);
            po.PurchaseDate = Get(row, "PurchaseDate", DateTime.MinValue);
            // IsStock falls back to true, so a row without that value reads as a stock order.
            // LoadPurchaseOrder derives each group's Type from this flag.
            po.IsStock = Get(row, "IsStock", true);
            po.VendorShipmentID = Get(row, "VendorShipmentID", 0);
            return po;
        }

        /// <summary>A purchase order, with its part groups and their parts when asked; null when there is none of that ID.</summary>
        public PurchaseOrder LoadPurchaseOrder(int purchaseOrderID, bool withParts)
        {
            // The order is looked up by its key, and only the first row returned is read.
            DataTable table = Query("SELECT * FROM dbo.PurchaseOrders WHERE PurchaseOrderID = @PurchaseOrderID", "@PurchaseOrderID", purchaseOrderID);
            if (table.Rows.Count == 0)
                return null;
            PurchaseOrder po = PurchaseOrderFrom(table.Rows[0]);
            if (withParts)
            {
                // Groups come back sorted by PartOrder, the numbering SavePurchaseOrder gives them
                // (0, 1, 2…). The LEFT JOIN keeps groups that have no item master; their Code and
                // ItemMasterDescription then fall back to empty text.
                foreach (DataRow row in Query("SELECT PPG.*, IM.Code, IM.Description AS ItemMasterDescription FROM dbo.PurchasedPartsGroups PPG LEFT OUTER JOIN dbo.ItemMasters IM ON IM.ID = PPG.ItemMasterID WHERE PPG.PurchaseOrderID = @PurchaseOrderID ORDER BY PPG.PartOrder",
                    "@PurchaseOrderID", purchaseOrderID).Rows)
                {
                    PurchasedPartsGroup group = new PurchasedPartsGroup();
                    // The table's key column is spelled PurchasedPartsGroupsID, with a plural
                    // Groups, while the property is singular. The part query below and
                    // SavePurchaseOrder use the same column spelling.
                    group.PurchasedPartsGroupID = Convert.ToInt32(row["PurchasedPartsGroupsID"]);
                    group.PurchaseOrderID = purchaseOrderID;
                    group.ItemMasterID = Get(row, "ItemMasterID", 0);
                    group.PartID = Get(row, "PartID", 0);
                    group.PartCode = Get(row, "Code", string.Empty);
                    group.Description = Get(row, "Description", string.Empty);
                    group.ItemMasterDescription = Get(row, "ItemMasterDescription", string.Empty);
                    group.VendorPartNumber = Get(row, "VendorPartNumber", string.Empty);
                    group.PurchaseUoM = Get(row, "PurchaseUoM", string.Empty);
                    group.BaseCost = Get(row, "BaseCost", 0.0);
                    group.PartOrder = Get(row, "PartOrder", 0);
                    // A group's type is not stored per row. It follows the order's IsStock flag,
                    // so all groups of one order share a type.
                    group.Type = po.IsStock ? PurchaseOrderType.Stock : PurchaseOrderType.SpecialOrder;
                    // This runs one extra query for each group. For example, an order with 5
                    // groups costs 1 + 1 + 5 = 7 round trips. The parts query has no ORDER BY.
                    foreach (DataRow partRow in Query("SELECT * FROM dbo.PurchasedParts WHERE PurchasedPartsGroupsID = @GroupID", "@GroupID", group.PurchasedPartsGroupID).Rows)
                    {
                        PurchasedPart part = new PurchasedPart();
                        part.PurchasedPartID = Convert.ToInt32(partRow["PurchasedPartID"]);
                        part.PartSequenceID = Get(partRow, "PartSequenceID", 0);
                        part.Quantity = Get(partRow, "Quantity", 0.0);
                        part.QuantityReceived = Get(partRow, "QuantityReceived", 0.0);
                        part.ExpectedReceiveDate = Get(partRow, "ExpectedReceiveDate", DateTime.MinValue);
                        group.PurchasedParts.Add(part);
                    }
                    po.PurchasedPartsGroups.Add(group);
                }
            }
            return po;
        }

        /// <summary>The purchase orders (without their parts) on one vendor shipment.</summary>
        public List<PurchaseOrder> GetPurchaseOrdersForVendorShipmentID(int vendorShipmentID)
        {
            List<PurchaseOrder> list = new List<PurchaseOrder>();
            // Each order is built by PurchaseOrderFrom alone, so none of these orders has its part
            // groups loaded. The list is sorted by order number.
            foreach (DataRow row in Query("SELECT * FROM dbo.PurchaseOrders WHERE VendorShipmentID = @VendorShipmentID ORDER BY PurchaseOrderNumber", "@VendorShipmentID", vendorShipmentID).Rows)
                list.Add(PurchaseOrderFrom(row));
            return list;
        }

        /// <summary>A special part (a part sequence of an ordered line) as one part group to buy from a vendor.</summary>
        public PurchasedPartsGroup GetPurchasedPartsGroupFromPartSequenceID(int partSequenceID, int vendorID)
        {
            // The subquery yields at most one vendor part number for this vendor and the part's
            // item master, and null when the vendor has none. Parts is an INNER JOIN, so a
            // sequence whose part row is missing returns no row. WorkOrders is a LEFT JOIN, so a
            // sequence without a work order still returns a row.
            DataTable table = Query("SELECT PS.PartSequenceID, PS.PartID, PS.SequenceNumber, PS.Quantity, P.Code, P.Description, WO.WorkOrderNumber, " +
                "(SELECT TOP 1 VPL.VendorPartNumber FROM dbo.VendorPartLocations VPL WHERE VPL.VendorID = @VendorID AND VPL.ItemMasterID = P.ItemMasterID) AS VendorPartNumber " +
                "FROM dbo.PartSequences PS INNER JOIN dbo.Parts P ON P.PartID = PS.PartID LEFT OUTER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = PS.WorkOrderID WHERE PS.PartSequenceID = @PartSequenceID",
                "@VendorID", vendorID, "@PartSequenceID", partSequenceID);
            PurchasedPartsGroup group = new PurchasedPartsGroup();
            group.Type = PurchaseOrderType.SpecialOrder;
            // With no matching sequence, the method still returns a non-null group typed
            // SpecialOrder with no parts. This differs from LoadPurchaseOrder, which returns null.
            if (table.Rows.Count == 0)
                return group;
            DataRow row = table.Rows[0];
            group.PartID = Get(row, "PartID", 0);
            group.PartCode = Get(row, "Code", string.Empty);
            // The part's description is copied into both PartDescription and Description. Later
            // edits to Description leave PartDescription as it was read.
            group.PartDescription = group.Description = Get(row, "Description", string.Empty);
            group.VendorPartNumber = Get(row, "VendorPartNumber", string.Empty);
            group.WorkOrderNumber = Get(row, "WorkOrderNumber", string.Empty);
            // The group gets exactly one part, with a quantity that falls back to 1.0. Its
            // PurchasedPartID stays unset until SavePurchaseOrder inserts it.
            PurchasedPart part = new PurchasedPart();
            part.PartSequenceID = partSequenceID;
            part.PartSequenceNumber = Get(row, "SequenceNumber", string.Empty);
            part.Quantity = Get(row, "Quantity", 1.0);
            group.PurchasedParts.Add(part);
            return group;
        }

        /// <summary>A part's instructions, by instruction name.</summary>
        public Dictionary<string, string> GetPartInstructionsForPart(int partID)
        {
            Dictionary<string, string> instructions = new Dictionary<string, string>();
            foreach (DataRow row in Query("SELECT Name, Value FROM dbo.PartInstructions WHERE PartID = @PartID", "@PartID", partID).Rows)
                instructions[Convert.ToString(row["Name"])] = Convert.ToString(row["Value"]);
            return instructions;
        }

        /// <summary>The vendors that supply every one of the items (all vendors when no item is given).</summary>
        public List<POVendor> GetVendorsForItemMasters(List<int> itemMasterIDs)
        {
            List<POVendor> vendors = new List<POVendor>();
            Dictionary<int, int> counts = new Dictionary<int, int>();
            Dictionary<int, string> names = new Dictionary<int, string>();
            // An empty list applies no filter and returns every vendor sorted by name. A null list
            // throws at Count.
            if (itemMasterIDs.Count == 0)
            {
                foreach (DataRow row in Query("SELECT VendorID, Name FROM dbo.Vendors ORDER BY Name").Rows)
                    vendors.Add(new POVendor { VendorID = Convert.ToInt32(row["VendorID"]), Name = Convert.ToString(row["Name"]) });
                return vendors;
            }
            // The HashSet makes an item that appears twice in the list be queried only once.
            // Because of DISTINCT, a vendor is counted at most once per item. A count equal to the
            // number of distinct items therefore means the vendor supplies all of them.
            foreach (int itemMasterID in new HashSet<int>(itemMasterIDs))
                foreach (DataRow row in Query("SELECT DISTINCT V.VendorID, V.Name FROM dbo.VendorPartLocations VPL INNER JOIN dbo.Vendors V ON V.VendorID = VPL.VendorID WHERE VPL.ItemMasterID = @ItemMasterID",
                    "@ItemMasterID", itemMasterID).Rows)
                {
                    int id = Convert.ToInt32(row["VendorID"]);
                    counts[id] = counts.ContainsKey(id) ? counts[id] + 1 : 1;
                    names[id] = Convert.ToString(row["Name"]);
                }
            // Example: items {7, 7, 9} give needed = 2. A vendor on both 7 and 9 reaches 2 and is
            // kept. A vendor only on 9 has 1 and is dropped.
            int needed = new HashSet<int>(itemMasterIDs).Count;
            foreach (KeyValuePair<int, int> count in counts)
                if (count.Value == needed)
                    vendors.Add(new POVendor { VendorID = count.Key, Name = names[count.Key] });
            // Dictionary order is not defined, so the kept vendors are sorted by name with the
            // current culture.
            vendors.Sort((a, b) => string.Compare(a.Name, b.Name, StringComparison.CurrentCulture));
            return vendors;
        }

        /// <summary>
        /// Writes a purchase order with its part groups and parts in one transaction: a new order (ID 0) gets the next
        /// order number and its new ID; the groups of an existing order are written again. Returns the order's ID.
        /// </summary>
        public int SavePurchaseOrder(PurchaseOrder po)
        {
            // Every statement runs on this one connection and transaction. If anything throws
            // before Commit, disposing the uncommitted SqlTransaction rolls it back, so neither
            // the header nor any group or part remains.
            using (SqlConnection conn = GetFENMEROConn())
            using (SqlTransaction tx = conn.BeginTransaction())
            {
                // The helper reads values as flat name/value pairs (name at even index, value
                // after it). It sends null as DBNull, so optional columns are stored as NULL. Each
                // command is bound to tx, which SqlClient requires while the connection has a
                // pending transaction.
                Func<string, object[], object> scalar = (sql, values) =>
                {
                    using (SqlCommand cmd = new SqlCommand(sql, conn, tx))
                    {
                        for (int i = 0; i < values.Length; i += 2)
                            cmd.Parameters.AddWithValue((string)values[i], values[i + 1] ?? DBNull.Value);
                        return cmd.ExecuteScalar();
                    }
                };
                // These header pairs serve both the insert and the update. An ExpectedDate of
                // MinValue becomes null and so NULL. The insert does not use @PurchaseOrderID; the
                // extra parameter is simply unused there.
                object[] header = { "@VendorID", po.VendorID, "@ShippingAddressID", po.ShippingAddressID, "@Comment", po.Comment,
                    "@ExpectedDate", po.ExpectedDate == DateTime.MinValue ? (object)null : po.ExpectedDate, "@IsStock", po.IsStock, "@PurchaseOrderID", po.PurchaseOrderID };
                if (po.PurchaseOrderID == 0)
                {
                    // The order number is MAX + 1, computed in the same statement. The UPDLOCK
                    // hint keeps the rows it reads update-locked until the transaction ends. An
                    // empty table gives 1; a highest number of 1041 gives 1042. PurchaseDate comes
                    // from the server's GETDATE, not from po, and SCOPE_IDENTITY returns the new
                    // row's ID.
                    po.PurchaseOrderID = Convert.ToInt32(scalar("INSERT INTO dbo.PurchaseOrders (PurchaseOrderNumber, VendorID, ShippingAddressID, Comment, ExpectedDate, PurchaseDate, IsStock) " +
                        "VALUES ((SELECT ISNULL(MAX(PurchaseOrderNumber), 0) + 1 FROM dbo.PurchaseOrders WITH (UPDLOCK)), @VendorID, @ShippingAddressID, @Comment, @ExpectedDate, GETDATE(), @IsStock); " +
                        "SELECT CAST(SCOPE_IDENTITY() AS INT)", header));
                    // The number was computed on the server, so it is read back to set it on the
                    // object.
                    po.PurchaseOrderNumber = Convert.ToInt32(scalar("SELECT PurchaseOrderNumber FROM dbo.PurchaseOrders WHERE PurchaseOrderID = @PurchaseOrderID", new object[] { "@PurchaseOrderID", po.PurchaseOrderID }));
                }
                else
                {
                    // For an existing order, the header is updated first. Then its parts are
                    // deleted before its groups, since parts point at groups, and the loop below
                    // rewrites both. Group and part IDs therefore change on each save.
                    // PurchaseDate and VendorShipmentID are not in the SET list and keep their
                    // stored values.
                    scalar("UPDATE dbo.PurchaseOrders SET VendorID = @VendorID, ShippingAddressID = @ShippingAddressID, Comment = @Comment, ExpectedDate = @ExpectedDate, IsStock = @IsStock WHERE PurchaseOrderID = @PurchaseOrderID; " +
                        "DELETE PP FROM dbo.PurchasedParts PP INNER JOIN dbo.PurchasedPartsGroups PPG ON PPG.PurchasedPartsGroupsID = PP.PurchasedPartsGroupsID WHERE PPG.PurchaseOrderID = @PurchaseOrderID; " +
                        "DELETE FROM dbo.PurchasedPartsGroups WHERE PurchaseOrderID = @PurchaseOrderID", header);
                }
                // PartOrder is renumbered from 0 in list order, ignoring each group's own
                // PartOrder. The post-increment gives the first group 0, the next 1, and so on.
                int order = 0;
                foreach (PurchasedPartsGroup group in po.PurchasedPartsGroups)
                {
                    group.PurchaseOrderID = po.PurchaseOrderID;
                    // Zero ItemMasterID or PartID values are sent as null (NULL). The new group ID
                    // is written back onto the object so the parts below, and the caller, can use
                    // it.
                    group.PurchasedPartsGroupID = Convert.ToInt32(scalar("INSERT INTO dbo.PurchasedPartsGroups (PurchaseOrderID, ItemMasterID, PartID, Description, VendorPartNumber, PurchaseUoM, BaseCost, PartOrder) " +
                        "VALUES (@PurchaseOrderID, @ItemMasterID, @PartID, @Description, @VendorPartNumber, @PurchaseUoM, @BaseCost, @PartOrder); SELECT CAST(SCOPE_IDENTITY() AS INT)",
                        new object[] { "@PurchaseOrderID", po.PurchaseOrderID, "@ItemMasterID", group.ItemMasterID == 0 ? (object)null : group.ItemMasterID, "@PartID", group.PartID == 0 ? (object)null : group.PartID,
                            "@Description", group.Description, "@VendorPartNumber", group.VendorPartNumber, "@PurchaseUoM", group.PurchaseUoM, "@BaseCost", group.BaseCost, "@PartOrder", order++ }));
                    // Each part is inserted under its group's new ID, and its new ID is set on the
                    // object. A zero PartSequenceID or a MinValue date becomes NULL.
                    foreach (PurchasedPart part in group.PurchasedParts)
                        part.PurchasedPartID = Convert.ToInt32(scalar("INSERT INTO dbo.PurchasedParts (PurchasedPartsGroupsID, PartSequenceID, Quantity, QuantityReceived, ExpectedReceiveDate) " +
                            "VALUES (@GroupID, @PartSequenceID, @Quantity, @QuantityReceived, @ExpectedReceiveDate); SELECT CAST(SCOPE_IDENTITY() AS INT)",
                            new object[] { "@GroupID", group.PurchasedPartsGroupID, "@PartSequenceID", part.PartSequenceID == 0 ? (object)null : part.PartSequenceID, "@Quantity", part.Quantity,
                                "@QuantityReceived", part.QuantityReceived, "@ExpectedReceiveDate", part.ExpectedReceiveDate == DateTime.MinValue ? (object)null : part.ExpectedReceiveDate }));
                }
                // The commit happens only after the header and every group and part are written.
                // The method returns the new or existing order ID.
                tx.Commit();
                return po.PurchaseOrderID;
            }
        }

        /// <summary>The user's default parent branch (0 when none is set).</summary>
        public int GetUserParentBranchDefault(Guid userID)
        {
            // TOP 1 keeps the read to one row even if several default rows exist. No default row
            // gives 0.
            DataTable table = Query("SELECT TOP 1 BranchID FROM dbo.UsersToParentBranches WHERE UserID = @UserID AND IsDefault = 1", "@UserID", userID);
            return table.Rows.Count > 0 ? Convert.ToInt32(table.Rows[0]["BranchID"]) : 0;
        }

        /// <summary>The parent branches the user works for (one table, columns BranchID and Name).</summary>
        public virtual DataSet GetUserParentBranches(Guid userID)
        {
            DataSet result = new DataSet();
            // Wraps the single table from Query in a new DataSet, so callers see one table with
            // BranchID and Name.
            result.Tables.Add(Query("SELECT UPB.BranchID, B.Name FROM dbo.UsersToParentBranches UPB " +
                "INNER JOIN dbo.Branches B ON B.BranchID = UPB.BranchID WHERE UPB.UserID = @UserID", "@UserID", userID));
            return result;
        }

        /// <summary>
        /// The purchase orders matching a search: by order number, vendor, ship-to branch, the sales order (quote) number
        /// of the lines its parts are bought for, and the order and expected date ranges; unset fields don't filter.
        /// </summary>
        public POLimitedInfoList SearchForPONumber(POSearchData search)
        {
            // Each filter switches off on its empty value: '' for the two numbers, 0 for the IDs,
            // NULL for the dates. The order number is compared as text, so "1042" matches only
            // 1042, not 10420. Both date ranges include their ends. The sales order test uses
            // EXISTS, so an order with several matching parts still appears once.
            string sql = "SELECT DISTINCT PO.PurchaseOrderID, PO.PurchaseOrderNumber, PO.IsStock, PO.ExpectedDate, PO.PurchaseDate, PO.Comment, V.Name AS Vendor, B.Name AS Branch " +
                "FROM dbo.PurchaseOrders PO LEFT OUTER JOIN dbo.Vendors V ON V.VendorID = PO.VendorID LEFT OUTER JOIN dbo.Branches B ON B.BranchID = PO.ShippingAddressID " +
                "WHERE (@PONumber = '' OR CAST(PO.PurchaseOrderNumber AS VARCHAR(20)) = @PONumber) AND (@VendorID = 0 OR PO.VendorID = @VendorID) " +
                "AND (@BranchID = 0 OR PO.ShippingAddressID = @BranchID) " +
                "AND (@StartDate IS NULL OR PO.PurchaseDate >= @StartDate) AND (@EndDate IS NULL OR PO.PurchaseDate <= @EndDate) " +
                "AND (@ExpectedStartDate IS NULL OR PO.ExpectedDate >= @ExpectedStartDate) AND (@ExpectedEndDate IS NULL OR PO.ExpectedDate <= @ExpectedEndDate) " +
                "AND (@SONumber = '' OR EXISTS (SELECT 1 FROM dbo.PurchasedPartsGroups PPG INNER JOIN dbo.PurchasedParts PP ON PP.PurchasedPartsGroupsID = PPG.PurchasedPartsGroupsID " +
                "INNER JOIN dbo.PartSequences PS ON PS.PartSequenceID = PP.PartSequenceID INNER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = PS.WorkOrderID " +
                "INNER JOIN dbo.Quotes Q ON Q.QuoteID = WO.QuoteID WHERE PPG.PurchaseOrderID = PO.PurchaseOrderID AND Q.QuoteNumber = @SONumber)) ORDER BY PO.PurchaseOrderNumber";
            // Turns the unset DateTime.MinValue into null, so that bound takes the IS NULL branch
            // of the SQL.
            Func<DateTime, object> date = d => d == DateTime.MinValue ? (object)null : d;
            POLimitedInfoList list = new POLimitedInfoList();
            // Null PONumber or SONumber are sent as empty text, which the SQL's '' tests treat as
            // no filter.
            foreach (DataRow row in Query(sql, "@PONumber", search.PONumber ?? string.Empty, "@VendorID", search.VendorID, "@BranchID", search.BranchID,
                "@StartDate", date(search.StartDate), "@EndDate", date(search.EndDate), "@ExpectedStartDate", date(search.ExpectedStartDate),
                "@ExpectedEndDate", date(search.ExpectedEndDate), "@SONumber", search.SONumber ?? string.Empty).Rows)
            {
                POLimitedInfo info = new POLimitedInfo();
                info.ID = Convert.ToInt32(row["PurchaseOrderID"]);
                info.PONumber = Convert.ToString(row["PurchaseOrderNumber"]);
                info.IsStock = Get(row, "IsStock", true);
                info.Type = info.IsStock ? PurchaseOrderType.Stock : PurchaseOrderType.SpecialOrder;
                info.ExpectedDate = Get(row, "ExpectedDate", DateTime.MinValue);
                info.PurchaseDate = Get(row, "PurchaseDate", DateTime.MinValue);
                info.ViewComment = Get(row, "Comment", string.Empty);
                info.Vendor = Get(row, "Vendor", string.Empty);
                info.Branch = Get(row, "Branch", string.Empty);
                // SONumber is copied from the search, not from the row, so every result carries
                // the searched value, which may be null or empty.
                info.SONumber = search.SONumber;
                list.Add(info);
            }
            return list;
        }
    }
}
