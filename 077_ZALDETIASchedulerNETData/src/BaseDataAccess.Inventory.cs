// The inventory manager's queries of BaseDataAccess (used by 199's item search, label printing and internal
// requisitions, 006's part search). The tables and columns are the ones those callers' own SQL and 155's maintenance
// queries name (ItemMasters, ItemLocations, ItemGroups, ItemTypes, Branches, Containers/ContainersToItems,
// SubLocations/SubLocationsToItems, Vendors, VendorPartLocations, Quotes, LineItems, InternalRequisitionParts,
// InventoryTransactions); every value goes in as a parameter.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.InventoryManager;
using ZALDETIA.SchedulerNET.Containers;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>The quoting client's configuration, set by the screens that open the scheduler's forms.</summary>
        public ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration ApplicationConfig { get; set; }

        private DataTable Query(string sql, params object[] nameValues)
        {
            // Opens its own connection from GetFENMEROConn for this one query and disposes it,
            // with the command, when the table is filled. Results therefore never share a
            // transaction with a caller's work, unlike the methods below that take a
            // SqlConnection.
            using (SqlConnection conn = GetFENMEROConn())
            using (SqlCommand cmd = new SqlCommand(sql, conn))
            {
                // Uses the configured timeout only when it is positive. A value of 0 or -1 falls
                // back to 30 seconds, so a blank setting never means "wait forever".
                cmd.CommandTimeout = SchedulerConfiguration.CommandTimeOut > 0 ? SchedulerConfiguration.CommandTimeOut : 30;
                // Arguments come as alternating name and value, for example ("@ID", 5), which
                // gives one parameter @ID with value 5. A null value is sent as DBNull.Value,
                // because ADO.NET treats a parameter holding null as not supplied. An odd count of
                // arguments throws IndexOutOfRangeException when i + 1 is read.
                for (int i = 0; i < nameValues.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)nameValues[i], nameValues[i + 1] ?? DBNull.Value);
                DataTable table = new DataTable();
                // SqlDataAdapter.Fill opens the connection itself when it is closed and puts it
                // back in that state afterwards. The table gets one column per result column,
                // named as the SQL names it.
                new SqlDataAdapter(cmd).Fill(table);
                return table;
            }
        }

        /// <summary>
        /// Runs a statement on a connection the caller owns. ExecuteNonQuery needs that connection
        /// already open. No CommandTimeout is set here, so the SqlCommand default applies.
        /// Name/value pairs and nulls are handled the same way as in Query.
        /// </summary>
        private static void Execute(SqlConnection conn, string sql, params object[] nameValues)
        {
            using (SqlCommand cmd = new SqlCommand(sql, conn))
            {
                for (int i = 0; i < nameValues.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)nameValues[i], nameValues[i + 1] ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Reads one column with a fallback. The fallback is returned when the column is absent
        /// from the result or holds DBNull. T comes from the fallback's type, so Get(row, "Cost",
        /// 0.0) gives a double even for a decimal column, and Get(row, "ParentBranchID", 0) gives
        /// an int. A NULL ParentBranchID yields 0; a stored 7 yields 7. Values that cannot convert
        /// make Convert.ChangeType throw.
        /// </summary>
        private static T Get<T>(DataRow row, string column, T otherwise)
        {
            if (!row.Table.Columns.Contains(column) || row.IsNull(column))
                return otherwise;
            return (T)Convert.ChangeType(row[column], typeof(T));
        }

        /// <summary>
        /// Collects the first column of every row as text. Convert.ToString turns DBNull into an
        /// empty string, though the queries that call this already filter out NULL and empty
        /// values.
        /// </summary>
        private List<string> Strings(string sql)
        {
            List<string> list = new List<string>();
            foreach (DataRow row in Query(sql).Rows)
                list.Add(Convert.ToString(row[0]));
            return list;
        }

        /// <summary>Runs a search the item search built from its own fields.</summary>
        public DataSet SearchForPart(string query)
        {
            // Runs the text exactly as given, with no parameters, and wraps the single result
            // table in a new DataSet so the item search gets the shape it binds to.
            DataSet result = new DataSet();
            result.Tables.Add(Query(query));
            return result;
        }

        public List<InventoryItemType> GetItemTypesToList()
        {
            List<InventoryItemType> list = new List<InventoryItemType>();
            // ID and Name are read with Convert, not Get, so a NULL ID throws. Rows come back
            // sorted by name.
            foreach (DataRow row in Query("SELECT ID, Name FROM dbo.ItemTypes ORDER BY Name").Rows)
                list.Add(new InventoryItemType { ID = Convert.ToInt32(row["ID"]), Name = Convert.ToString(row["Name"]) });
            return list;
        }

        public List<InventoryItemGroup> GetAllInventoryItemGroupsInfo()
        {
            List<InventoryItemGroup> list = new List<InventoryItemGroup>();
            // Same pattern as the item types: GroupID is required and rows are ordered by name.
            foreach (DataRow row in Query("SELECT GroupID, Name FROM dbo.ItemGroups ORDER BY Name").Rows)
                list.Add(new InventoryItemGroup { GroupID = Convert.ToInt32(row["GroupID"]), Name = Convert.ToString(row["Name"]) });
            return list;
        }

        public List<string> GetCategories()
        {
            // DISTINCT plus the NULL and empty-string filter gives a sorted list with no blanks
            // and no repeats, drawn from whatever values the item masters currently hold.
            return Strings("SELECT DISTINCT Category FROM dbo.ItemMasters WHERE Category IS NOT NULL AND Category <> '' ORDER BY Category");
        }

        public List<string> GetInventoryClassificationNames()
        {
            // Class values come from the item masters themselves, so a class that no item uses
            // does not appear.
            return Strings("SELECT DISTINCT Class FROM dbo.ItemMasters WHERE Class IS NOT NULL AND Class <> '' ORDER BY Class");
        }

        public List<string> GetAvailablePlanners()
        {
            // Planners are likewise taken from the item masters, sorted, and reduced to distinct
            // non-blank names.
            return Strings("SELECT DISTINCT Planner FROM dbo.ItemMasters WHERE Planner IS NOT NULL AND Planner <> '' ORDER BY Planner");
        }

        public List<VendorLimitedInfo> GetAllVendorsLimitedInfo()
        {
            List<VendorLimitedInfo> list = new List<VendorLimitedInfo>();
            // VendorID maps to the ID property. A NULL VendorID would make Convert.ToInt32 throw.
            foreach (DataRow row in Query("SELECT VendorID, Name FROM dbo.Vendors ORDER BY Name").Rows)
                list.Add(new VendorLimitedInfo { ID = Convert.ToInt32(row["VendorID"]), Name = Convert.ToString(row["Name"]) });
            return list;
        }

        /// <summary>
        /// Turns branch rows into a BranchList. BranchID and Name are required. ParentBranchID
        /// falls back to 0 and IsActive to true when the column is missing or NULL, so a NULL
        /// IsActive counts as active.
        /// </summary>
        private BranchList Branches(DataTable table)
        {
            BranchList list = new BranchList();
            foreach (DataRow row in table.Rows)
            {
                Branch branch = new Branch();
                branch.ID = Convert.ToInt32(row["BranchID"]);
                // Name and BranchName receive the same text, so either property can be read by
                // callers.
                branch.Name = branch.BranchName = Convert.ToString(row["Name"]);
                branch.ParentBranchID = Get(row, "ParentBranchID", 0);
                branch.IsActive = Get(row, "IsActive", true);
                list.Add(branch);
            }
            return list;
        }

        /// <summary>The branches under one parent branch (all branches for 0).</summary>
        public BranchList GetAllLocation(int parentBranchID)
        {
            // When @ParentBranchID is 0 the first test is true and the parent filter is skipped.
            // So 0 returns every active branch, while 3 returns only active branches whose parent
            // is 3. Inactive branches are excluded either way.
            return Branches(Query("SELECT BranchID, Name, ParentBranchID, IsActive FROM dbo.Branches WHERE IsActive = 1 AND (@ParentBranchID = 0 OR ParentBranchID = @ParentBranchID) ORDER BY Name",
                "@ParentBranchID", parentBranchID));
        }

        /// <summary>The branches, inactive ones too when asked. Every branch is a Generic location; Both asks for the same list.</summary>
        public BranchList GetAllLocation(bool includeInactive, LocationType locationType)
        {
            // The bool goes in as a bit. True satisfies the first test, so inactive branches are
            // listed too; false keeps only IsActive = 1. Sorting is by name.
            return Branches(Query("SELECT BranchID, Name, ParentBranchID, IsActive FROM dbo.Branches WHERE (@IncludeInactive = 1 OR IsActive = 1) ORDER BY Name",
                "@IncludeInactive", includeInactive));
        }

        /// <summary>The parent branch of a container's branch (or of the branch itself when isBranch).</summary>
        public int GetParentBranchID(int id, bool isBranch)
        {
            // With isBranch the ID is a branch and its own ParentBranchID is read. Otherwise the
            // ID is a container, and its LocationID is joined to the branch that holds it.
            DataTable table = isBranch
                ? Query("SELECT ParentBranchID FROM dbo.Branches WHERE BranchID = @ID", "@ID", id)
                : Query("SELECT B.ParentBranchID FROM dbo.Containers C INNER JOIN dbo.Branches B ON B.BranchID = C.LocationID WHERE C.ContainerID = @ID", "@ID", id);
            // A missing row and a NULL parent both give 0. A caller cannot tell "no parent" from
            // "not found" by the result alone.
            return table.Rows.Count > 0 ? Get(table.Rows[0], "ParentBranchID", 0) : 0;
        }

        /// <summary>The containers at the branches under one parent branch (all containers for 0).</summary>
        public List<Container> GetAllContainersForParentBranch(int parentBranchID)
        {
            List<Container> list = new List<Container>();
            // A parent of 0 lists every container. The inner join leaves out containers whose
            // LocationID matches no branch. A NULL LocationID falls back to 0 through Get.
            foreach (DataRow row in Query("SELECT C.ContainerID, C.ContainerCode, C.LocationID FROM dbo.Containers C INNER JOIN dbo.Branches B ON B.BranchID = C.LocationID WHERE @ParentBranchID = 0 OR B.ParentBranchID = @ParentBranchID ORDER BY C.ContainerCode",
                "@ParentBranchID", parentBranchID).Rows)
                list.Add(new Container { ContainerID = Convert.ToInt32(row["ContainerID"]), ContainerCode = Convert.ToString(row["ContainerCode"]), LocationID = Get(row, "LocationID", 0) });
            return list;
        }

        /// <summary>A branch's sub locations, by name.</summary>
        public List<SubLocation> GetSubLocationsSorted(int locationID)
        {
            List<SubLocation> list = new List<SubLocation>();
            // ISNULL treats a NULL IsDeleted as not deleted, so only rows explicitly marked
            // deleted are left out. LocationID is filled from the argument, not from the row,
            // since every row matches it.
            foreach (DataRow row in Query("SELECT ID, LocationID, Name, Code FROM dbo.SubLocations WHERE LocationID = @LocationID AND ISNULL(IsDeleted, 0) = 0 ORDER BY Name",
                "@LocationID", locationID).Rows)
                list.Add(new SubLocation { ID = Convert.ToInt32(row["ID"]), LocationID = locationID, Name = Convert.ToString(row["Name"]), Code = Get(row, "Code", string.Empty) });
            return list;
        }

        /// <summary>The sub locations holding an item, in backflush order.</summary>
        public List<SubLocationForItem> GetSubLocationsForItem(int itemMasterID)
        {
            List<SubLocationForItem> list = new List<SubLocationForItem>();
            // Unlike GetSubLocationsSorted, deleted sub locations are not filtered out here;
            // IsDeleted is carried along so callers can decide. Rows are sorted by BackflushOrder,
            // so the list order is the order stock is taken from. Missing numbers fall back to 0.
            foreach (DataRow row in Query("SELECT SL.ID, SL.LocationID, SL.Name, SL.Code, SLI.Quantity, SLI.BackflushOrder, SLI.BackflushPriority, SL.IsDeleted FROM dbo.SubLocationsToItems SLI INNER JOIN dbo.SubLocations SL ON SL.ID = SLI.SubLocationID WHERE SLI.ItemMasterID = @ItemMasterID ORDER BY SLI.BackflushOrder",
                "@ItemMasterID", itemMasterID).Rows)
                list.Add(new SubLocationForItem
                {
                    ID = Convert.ToInt32(row["ID"]), LocationID = Get(row, "LocationID", 0), Name = Get(row, "Name", string.Empty), Code = Get(row, "Code", string.Empty),
                    Quantity = Get(row, "Quantity", 0.0), BackflushOrder = Get(row, "BackflushOrder", 0), BackflushPriority = Get(row, "BackflushPriority", 0), IsDeleted = Get(row, "IsDeleted", false)
                });
            return list;
        }

        /// <summary>
        /// Maps an ItemLocations row to an ItemLocation through Get. Any column not present in the
        /// SELECT keeps its fallback. The column names follow the table's own spelling
        /// (CommitedQuantity, ScrapQty, OrderedQuantity), not the property names.
        /// </summary>
        private static ItemLocation ItemLocationFrom(DataRow row)
        {
            return new ItemLocation
            {
                ItemMasterID = Get(row, "ItemMasterID", 0), BranchID = Get(row, "BranchID", 0), Branch = Get(row, "BranchName", string.Empty), ParentBranch = Get(row, "ParentBranchName", string.Empty),
                QuantityOnHand = Get(row, "OnHandQuantity", 0.0), AvailableQuantity = Get(row, "AvailableQuantity", 0.0), CommittedQuantity = Get(row, "CommitedQuantity", 0.0),
                WIPQuantity = Get(row, "WIPQuantity", 0.0), QuantityOnOrdered = Get(row, "OrderedQuantity", 0.0), ScrapQuantity = Get(row, "ScrapQty", 0.0),
                BinLocation = Get(row, "BinLocation", string.Empty), GLAccountNumber = Get(row, "GLAccountNumber", string.Empty), FixedReorderQuantity = Get(row, "FixedReorderQuantity", 0.0),
                MinimumReorderQuantity = Get(row, "MinimumReorderQuantity", 0.0), ReorderPoint = Get(row, "ReorderPoint", 0.0), UsagePerWeek = Get(row, "UsagePerWeek", 0.0), DefaultLocation = Get(row, "DefaultLocation", false)
            };
        }

        /// <summary>
        /// Selects every ItemLocations column plus the branch name and the parent branch name, and
        /// ends in a space so a WHERE clause can be appended. The inner join drops locations whose
        /// branch row is missing. The left join keeps branches without a parent, and those get an
        /// empty ParentBranch.
        /// </summary>
        private const string ItemLocationSelect = "SELECT IL.*, B.Name AS BranchName, PB.Name AS ParentBranchName FROM dbo.ItemLocations IL INNER JOIN dbo.Branches B ON B.BranchID = IL.BranchID LEFT OUTER JOIN dbo.Branches PB ON PB.BranchID = B.ParentBranchID ";

        /// <summary>An item's stock at one branch; an empty location (nothing on hand) when the item has none there.</summary>
        public ItemLocation GetItemLocationWithParentBranch(int itemMasterID, int branchID)
        {
            // Looks up the single row for this item at this branch.
            DataTable table = Query(ItemLocationSelect + "WHERE IL.ItemMasterID = @ItemMasterID AND IL.BranchID = @BranchID", "@ItemMasterID", itemMasterID, "@BranchID", branchID);
            // With no row, a new ItemLocation carries just the two IDs. Callers always get an
            // object, never null.
            return table.Rows.Count > 0 ? ItemLocationFrom(table.Rows[0]) : new ItemLocation { ItemMasterID = itemMasterID, BranchID = branchID };
        }

        /// <summary>An item master with its locations and vendor parts; null when there is none of that ID.</summary>
        public InventoryItem GetInventoryItem(int itemMasterID)
        {
            // The left join keeps items whose GroupID matches no group; their GroupName becomes
            // empty. Zero rows means no item of that ID.
            DataTable table = Query("SELECT IM.*, IG.Name AS GroupName FROM dbo.ItemMasters IM LEFT OUTER JOIN dbo.ItemGroups IG ON IG.GroupID = IM.GroupID WHERE IM.ID = @ID", "@ID", itemMasterID);
            if (table.Rows.Count == 0)
                return null;
            DataRow row = table.Rows[0];
            // Every column is read through Get, so NULLs become the stated fallbacks. The two
            // conversion factors fall back to 1.0, so multiplying by them leaves quantities
            // unchanged. Dates fall back to DateTime.MinValue and CostingNoLotTemporaryCost to
            // decimal.MinValue. The Description column fills both Description and
            // ItemMasterDescription.
            InventoryItem item = new InventoryItem
            {
                ItemID = itemMasterID, Code = Get(row, "Code", string.Empty), Description = Get(row, "Description", string.Empty), ItemMasterDescription = Get(row, "Description", string.Empty),
                PurchaseDescription1 = Get(row, "PurchaseDescription1", string.Empty), PurchaseDescription2 = Get(row, "PurchaseDescription2", string.Empty),
                GroupID = Get(row, "GroupID", 0), GroupName = Get(row, "GroupName", string.Empty), Category = Get(row, "Category", string.Empty), ItemType = Get(row, "ItemType", 0),
                Cost = Get(row, "Cost", 0.0), CostMethod = (CostMethods)Get(row, "CostMethod", 0), Resell = Get(row, "Resell", false), ResellPrice = Get(row, "ResellPrice", 0.0),
                ResellLeadTime = Get(row, "ResellLeadTime", 0), AllowDecimalInResellQty = Get(row, "QuantityCanHaveDecimal", false), Manufactured = Get(row, "Manufactured", false),
                Purchase = Get(row, "Purchase", false), SpecialOrder = Get(row, "SpecialOrder", false), InventoryMethod = Get(row, "InventoryMethod", 0), Perpetual = Get(row, "Perpetual", false),
                HasOwner = Get(row, "HasOwner", false), OwnerName = Get(row, "OwnerName", string.Empty), MultilevelBOM = Get(row, "MultiLevelBOM", string.Empty),
                PurchaseLeadTime = Get(row, "PurchaseLeadTime", 0.0), UnitOfStock = Get(row, "UOM", string.Empty), UnitOfResell = Get(row, "ResellUOM", string.Empty),
                RUOMConversionFactor = Get(row, "RUOMConvFactor", 1.0), UnitOfPurchase = Get(row, "PurchaseUOM", string.Empty), PUOMConversionFactor = Get(row, "PUOMConvFactor", 1.0),
                WasteFactor = Get(row, "WasteFactor", 0.0), Weight = Get(row, "Weight", 0.0), Length = Get(row, "Length", 0.0), Volume = Get(row, "Volume", 0.0),
                ExtraField1 = Get(row, "Field1", string.Empty), ExtraField2 = Get(row, "Field2", string.Empty), Planner = Get(row, "Planner", string.Empty), Class = Get(row, "Class", string.Empty),
                Taxable = Get(row, "Taxable", false), OnHandQuantity = Get(row, "OnHandQuantity", 0.0), OrderedQuantity = Get(row, "OrderedQuantity", 0.0),
                LotStockDepletionType = Get(row, "LotStockDepletionType", (byte)0), ObsoleteDate = Get(row, "ObsoleteDate", DateTime.MinValue), ReplacementItemMasterID = Get(row, "ReplacementItemMasterID", 0),
                CostingCutoffDate = Get(row, "CostingCutoffDate", DateTime.MinValue), CostingNoLotTemporaryCost = Get(row, "CostingNoLotTemporaryCost", decimal.MinValue)
            };
            // Records the purchase unit with its conversion factor under the unit's name,
            // overwriting any earlier entry for that name. Items with no purchase unit add
            // nothing.
            if (!string.IsNullOrEmpty(item.UnitOfPurchase))
                item.UnitsOfMeasure[item.UnitOfPurchase] = item.PUOMConversionFactor;
            // Adds the item's rows at every branch, each through the same mapping as
            // GetItemLocationWithParentBranch. This is the item's second query on its own
            // connection.
            foreach (DataRow location in Query(ItemLocationSelect + "WHERE IL.ItemMasterID = @ItemMasterID", "@ItemMasterID", itemMasterID).Rows)
                item.ItemLocations.Add(ItemLocationFrom(location));
            // The inner join with Vendors keeps only vendor parts whose vendor exists. A third
            // query fills VendorParts, and missing values fall back to 0 or empty.
            foreach (DataRow vp in Query("SELECT VPL.VendorID, V.Name AS VendorName, VPL.VendorPartNumber, VPL.VendorPartDescription, VPL.Cost FROM dbo.VendorPartLocations VPL INNER JOIN dbo.Vendors V ON V.VendorID = VPL.VendorID WHERE VPL.ItemMasterID = @ItemMasterID",
                "@ItemMasterID", itemMasterID).Rows)
                item.VendorParts.Add(new VendorPart { VendorID = Get(vp, "VendorID", 0), VendorName = Get(vp, "VendorName", string.Empty), VendorPartNumber = Get(vp, "VendorPartNumber", string.Empty), VendorPartDescription = Get(vp, "VendorPartDescription", string.Empty), Cost = Get(vp, "Cost", 0.0) });
            return item;
        }

        // Read by 122 (the part converter), which hands item IDs and codes on as text.
        /// <summary>An item master by its ID as text; null when the text is no ID or there is no such item.</summary>
        public InventoryItem GetInventoryItem(string itemMasterID)
        {
            int id;
            // TryParse screens the text first. "12" loads item 12, while "abc", an empty string or
            // null returns null without touching the database.
            return int.TryParse(itemMasterID, out id) ? GetInventoryItem(id) : null;
        }

        /// <summary>An item master by its part code; null when there is none.</summary>
        public InventoryItem GetInventoryItemByCode(string code)
        {
            // Finds the ID by code, then loads the full item through GetInventoryItem, which takes
            // four round trips in all. With no ORDER BY, duplicate codes leave the choice of row
            // to the server.
            DataTable table = Query("SELECT ID FROM dbo.ItemMasters WHERE Code = @Code", "@Code", code);
            return table.Rows.Count > 0 ? GetInventoryItem(Convert.ToInt32(table.Rows[0]["ID"])) : null;
        }

        /// <summary>
        /// Saves the change of an item's stock at one branch (the changed item against its copy from before the change) as
        /// one inventory transaction of the reason and document type given, by the user of that ID.
        /// </summary>
        public void SaveInventoryItemByReason(InventoryItem original, InventoryItem changed, string reason, int branchID, string userID,
            InventoryTransactionDocType documentType)
        {
            // Picks each copy's location at the branch. An item without one there is compared as a
            // fresh ItemLocation, so the adjustment is measured against that object's values.
            ItemLocation before = original.ItemLocations.Find(l => l.BranchID == branchID) ?? new ItemLocation();
            ItemLocation after = changed.ItemLocations.Find(l => l.BranchID == branchID) ?? new ItemLocation();
            // Both the connection and the transaction are disposed at the end. Disposing a
            // SqlTransaction that was never committed rolls it back, so an exception leaves no
            // partial change.
            using (SqlConnection conn = GetFENMEROConn())
            using (SqlTransaction transaction = conn.BeginTransaction())
            {
                // Only on-hand and available change; every other adjustment is 0. For example, 10
                // on hand before and 14 after gives +4. new Guid(userID) throws FormatException on
                // text that is not a GUID, before anything is written.
                UpdateItemLocationAndInventoryTransaction(changed.ItemID, branchID, after.QuantityOnHand - before.QuantityOnHand, 0, 0, 0, 0,
                    after.AvailableQuantity - before.AvailableQuantity, 0, reason, null, null, null, null, Guid.Empty, Guid.Empty, null, null, null,
                    new Guid(userID), null, documentType, TransactionSources.InventoryManager, conn, transaction, null, 0);
                // Commits the item, location and transaction-row changes together.
                transaction.Commit();
            }
        }

        /// <summary>
        /// One stock purchased-parts group per item (the item's purchase unit and cost, at the location named, when it has
        /// one there), for a purchase order to start from. Its one part orders what the item has on order (or, asked, what brings the location back to its reorder point).
        /// </summary>
        public List<PurchasedPartsGroup> CreatePurchasedPartsGroupsFromInventoryItem(List<InventoryItem> items, bool useReorderQuantity, string locationName)
        {
            List<PurchasedPartsGroup> groups = new List<PurchasedPartsGroup>();
            foreach (InventoryItem item in items)
            {
                // Builds one stock group per item, copying the item's code, descriptions, purchase
                // unit, conversion factor and cost. Nothing is read from the database.
                PurchasedPartsGroup group = new PurchasedPartsGroup();
                group.ItemMasterID = item.ItemID;
                group.PartCode = item.Code;
                group.PartDescription = item.Description;
                group.ItemMasterDescription = item.Description;
                group.PurchaseDescription = item.PurchaseDescription1;
                group.Description = item.Description;
                group.Type = PurchaseOrderType.Stock;
                group.PurchaseUoM = item.UnitOfPurchase;
                group.ConversionFactor = group.DefaultPurchaseConversionFactor = item.PUOMConversionFactor;
                group.BaseCost = item.Cost;
                // Matches the location by branch name with exact, case-sensitive string equality.
                // No match leaves location null.
                ItemLocation location = item.ItemLocations.Find(l => l.Branch == locationName);
                // With reorder asked for and a location found, the quantity is the shortfall below
                // the reorder point, raised to at least the minimum reorder quantity. Reorder
                // point 50, available 20 and minimum 40 gives max(30, 40) = 40. Otherwise the
                // item's OrderedQuantity is used.
                double quantity = useReorderQuantity && location != null ? Math.Max(location.ReorderPoint - location.AvailableQuantity, location.MinimumReorderQuantity) : item.OrderedQuantity;
                PurchasedPart part = new PurchasedPart();
                // A zero or negative result orders 1. A location already above its reorder point,
                // with minimum 0, still gets a one-unit line.
                part.Quantity = quantity > 0 ? quantity : 1;
                // Converts purchase units to stock units. 40 purchase units at a factor of 12
                // gives 480 in stock units, which is also copied to the group's QuantityStock.
                part.QuantityStock = part.Quantity * group.ConversionFactor;
                group.PurchasedParts.Add(part);
                group.StockUoM = item.UnitOfStock;
                group.QuantityStock = part.QuantityStock;
                groups.Add(group);
            }
            return groups;
        }

        /// <summary>The preferences file a scanning screen keeps its field values in, under the scheduler's application path.</summary>
        private static string PreferencesFile(string applicationPath)
        {
            // A null path becomes an empty string. Path.Combine then returns the bare file name,
            // which resolves against the process's current directory.
            return Path.Combine(applicationPath ?? string.Empty, "ScanPreferences.xml");
        }

        /// <summary>A screen's saved preferences (each an element under the screen's element); empty when none were saved.</summary>
        public ScanPreferencesList LoadPreferencesScanning(ScanPreferencesEnum screen, string applicationPath)
        {
            // The list always carries the screen, even when returned empty, so saving it later
            // writes to the right element.
            ScanPreferencesList list = new ScanPreferencesList();
            list.ScanPreferencesEnum = screen;
            string file = PreferencesFile(applicationPath);
            // No file yet means nothing was saved. An empty list comes back rather than an error.
            if (!File.Exists(file))
                return list;
            XmlDocument doc = new XmlDocument();
            doc.Load(file);
            // The screen's element is the child of the root named after the enum value's name. If
            // it is absent, the list stays empty.
            XmlNode node = doc.DocumentElement.SelectSingleNode(screen.ToString());
            if (node != null)
                foreach (XmlNode child in node.ChildNodes)
                    if (child.NodeType == XmlNodeType.Element)
                        list.Add(new ScanPreferences { Name = child.Name, Value = child.InnerText });
            return list;
        }

        /// <summary>Saves a screen's preferences, replacing what that screen saved before; other screens' stay.</summary>
        public void SavePreferencesScanning(ScanPreferencesList preferences, string applicationPath)
        {
            // Loads the existing file so other screens' elements survive. A malformed file makes
            // Load throw XmlException before anything is written.
            string file = PreferencesFile(applicationPath);
            XmlDocument doc = new XmlDocument();
            if (File.Exists(file))
                doc.Load(file);
            else
                doc.AppendChild(doc.CreateElement("ScanPreferences"));
            string screen = preferences.ScanPreferencesEnum.ToString();
            XmlNode old = doc.DocumentElement.SelectSingleNode(screen);
            // Removing the screen's old element first leaves one element per screen after saving,
            // placed last under the root.
            if (old != null)
                doc.DocumentElement.RemoveChild(old);
            XmlElement node = doc.CreateElement(screen);
            foreach (ScanPreferences preference in preferences)
            {
                // Preference names become element names, which XML restricts, so each is passed
                // through EscapeXMLStartElement first. A null value is written as empty text.
                XmlElement element = doc.CreateElement(preferences.EscapeXMLStartElement(preference.Name));
                element.InnerText = preference.Value ?? string.Empty;
                node.AppendChild(element);
            }
            doc.DocumentElement.AppendChild(node);
            // Rewrites the whole file with every screen's preferences.
            doc.Save(file);
        }

        /// <summary>A date moved back by a number of days (forward for a negative count); DateTime.MinValue when it would leave the calendar.</summary>
        public DateTime SafeSubtractDate(DateTime date, int days)
        {
            try
            {
                // Negates the count: 5 moves back five days and -5 moves forward five.
                return date.AddDays(-days);
            }
            catch (ArgumentOutOfRangeException)
            {
                // AddDays throws when the result falls before DateTime.MinValue or after
                // DateTime.MaxValue. Both cases yield DateTime.MinValue.
                return DateTime.MinValue;
            }
        }

        public void SaveLineItemBom(Guid lineItemID, string bomXml, SqlConnection conn)
        {
            // Stores the BOM XML text on one line item through the caller's connection. A null
            // bomXml is written as NULL.
            Execute(conn, "UPDATE dbo.LineItems SET BOMXML = @BOMXML WHERE LineItemID = @LineItemID", "@BOMXML", bomXml, "@LineItemID", lineItemID);
        }

        /// <summary>Links an internal requisition's part to the quote line generated for it.</summary>
        public void UpdateInternalRequisitionPartLineItemID(string requisitionNumber, InventoryItem item, Guid lineItemID, Guid lineItemMasterID, SqlConnection conn)
        {
            // The join limits the update to parts of the requisition with that number. Every part
            // row of the item on that requisition gets the same two IDs.
            Execute(conn, "UPDATE IRP SET IRP.LineItemID = @LineItemID, IRP.LineItemMasterID = @LineItemMasterID FROM dbo.InternalRequisitionParts IRP INNER JOIN dbo.InternalRequisitions IR ON IR.InternalRequisitionID = IRP.InternalRequisitionID WHERE IR.IRNumber = @IRNumber AND IRP.ItemMasterID = @ItemMasterID",
                "@LineItemID", lineItemID, "@LineItemMasterID", lineItemMasterID, "@IRNumber", requisitionNumber, "@ItemMasterID", item.ItemID);
        }

        /// <summary>The item master of each internal requisition line of a quote, by item master ID.</summary>
        public Dictionary<int, Guid> GetIntReqItemMasterIDsWithLineItemIDs(Guid quoteID, SqlConnection conn)
        {
            // Keyed by item master ID. When one item sits on several lines of the quote, the later
            // row overwrites the earlier, so each item keeps one line ID.
            Dictionary<int, Guid> result = new Dictionary<int, Guid>();
            using (SqlCommand cmd = new SqlCommand("SELECT IRP.ItemMasterID, IRP.LineItemID FROM dbo.InternalRequisitionParts IRP INNER JOIN dbo.LineItems LI ON LI.LineItemID = IRP.LineItemID WHERE LI.QuoteID = @QuoteID", conn))
            {
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);
                using (SqlDataReader reader = cmd.ExecuteReader())
                    while (reader.Read())
                        result[Convert.ToInt32(reader["ItemMasterID"])] = (Guid)reader["LineItemID"];
            }
            return result;
        }

        public QuoteStatus GetQuoteStatus(Guid quoteID, SqlConnection conn)
        {
            using (SqlCommand cmd = new SqlCommand("SELECT Status FROM dbo.Quotes WHERE QuoteID = @QuoteID", conn))
            {
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);
                object status = cmd.ExecuteScalar();
                // ExecuteScalar gives null when the quote is missing and DBNull when Status is
                // NULL. Both map to QuoteStatus.None; any other value is cast from int.
                return status == null || status == DBNull.Value ? QuoteStatus.None : (QuoteStatus)Convert.ToInt32(status);
            }
        }

        public void UpdateQuoteStatus(Guid quoteID, QuoteStatus status, SqlConnection conn)
        {
            // The enum is stored as its integer value, the same form GetQuoteStatus reads back.
            Execute(conn, "UPDATE dbo.Quotes SET Status = @Status WHERE QuoteID = @QuoteID", "@Status", (int)status, "@QuoteID", quoteID);
        }

        public void UpdateQuoteHasBeenPrinted(Guid quoteID, bool printed, SqlConnection conn)
        {
            // The bool is sent as a bit.
            Execute(conn, "UPDATE dbo.Quotes SET HasBeenPrinted = @HasBeenPrinted WHERE QuoteID = @QuoteID", "@HasBeenPrinted", printed, "@QuoteID", quoteID);
        }

        public void UpdateShipDateForQuoteAndAllLines(Guid quoteID, DateTime shipDate, SqlConnection conn)
        {
            // Two statements in one batch share @ShipDate and @QuoteID, so the quote and all its
            // lines get the same date in a single round trip.
            Execute(conn, "UPDATE dbo.Quotes SET ShipDate = @ShipDate WHERE QuoteID = @QuoteID; UPDATE dbo.LineItems SET ShipDate = @ShipDate WHERE QuoteID = @QuoteID",
                "@ShipDate", shipDate, "@QuoteID", quoteID);
        }

        /// <summary>Numbers the work orders of a quote's lines: the quote number, a dash and the line's number within the quote.</summary>
        public void GenerateWorkOrderNumbersForQuote(clsQuotation quote, SqlConnection conn)
        {
            // The counter runs across all line item masters without restarting. Quote Q100 with
            // masters holding two and one lines gives Q100-1, Q100-2 and Q100-3, in the order the
            // collections list them.
            int number = 1;
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
                foreach (clsLineItem li in lim.LineItems)
                    Execute(conn, "UPDATE dbo.LineItems SET WorkOrderNumber = @WorkOrderNumber WHERE LineItemID = @LineItemID",
                        "@WorkOrderNumber", quote.UserQuoteNumber + "-" + (number++).ToString(), "@LineItemID", li.LineItemID);
        }
    }
}

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>
        /// Moves an item's bins at one branch by the adjustments given (ItemLocations, and the item's totals in
        /// ItemMasters) and records the move as one inventory transaction, on the caller's connection and transaction.
        /// </summary>
        public void UpdateItemLocationAndInventoryTransaction(int itemMasterID, int branchID,
            double onHandAdjustment, double committedAdjustment, double onOrderAdjustment, double wipAdjustment, double scrapAdjustment,
            double availableAdjustment, double reorderPointAdjustment, string reason,
            string documentNumber, int? purchaseOrderID, int? purchasedPartID, string lotNumber,
            Guid lineItemID, Guid lineItemMasterID, int? subLocationID, int? containerID, double? unitCost,
            Guid userID, string comment, InventoryTransactionDocType documentType, TransactionSources source,
            SqlConnection conn, SqlTransaction transaction, int? shipmentID, int internalRequisitionID)
        {
            // Applies the adjustments as deltas, not as new values, then logs them. ItemMasters
            // receives on-hand, ordered, committed, WIP and available changes, but not scrap or
            // reorder point. With no ItemLocations row for that branch, the first UPDATE changes
            // nothing while the other two still run. TransactionDate comes from the server clock.
            const string sql =
                "UPDATE dbo.ItemLocations SET OnHandQuantity = OnHandQuantity + @OnHand, CommitedQuantity = CommitedQuantity + @Committed, " +
                "OrderedQuantity = OrderedQuantity + @OnOrder, WIPQuantity = WIPQuantity + @WIP, ScrapQty = ScrapQty + @Scrap, " +
                "AvailableQuantity = AvailableQuantity + @Available, ReorderPoint = ReorderPoint + @ReorderPoint " +
                "WHERE ItemMasterID = @ItemMasterID AND BranchID = @BranchID; " +
                "UPDATE dbo.ItemMasters SET OnHandQuantity = OnHandQuantity + @OnHand, OrderedQuantity = OrderedQuantity + @OnOrder, " +
                "CommittedQuantity = CommittedQuantity + @Committed, WIPQuantity = WIPQuantity + @WIP, AvailableQuantity = AvailableQuantity + @Available " +
                "WHERE ID = @ItemMasterID; " +
                "INSERT INTO dbo.InventoryTransactions (ItemMasterID, BranchID, TransactionDate, OnHandQuantity, CommittedQuantity, OrderedQuantity, WIPQuantity, " +
                "ScrapQuantity, AvailableQuantity, Reason, DocumentNumber, DocumentType, TransactionSource, PurchaseOrderID, PurchasedPartID, LotNumber, " +
                "LineItemID, LineItemMasterID, SubLocationID, ContainerID, UnitCost, UserID, Comment, ShipmentID, InternalRequisitionID) VALUES " +
                "(@ItemMasterID, @BranchID, GETDATE(), @OnHand, @Committed, @OnOrder, @WIP, @Scrap, @Available, @Reason, @DocumentNumber, @DocumentType, " +
                "@Source, @PurchaseOrderID, @PurchasedPartID, @LotNumber, @LineItemID, @LineItemMasterID, @SubLocationID, @ContainerID, @UnitCost, @UserID, " +
                "@Comment, @ShipmentID, @InternalRequisitionID)";
            // A command on a connection with a pending local transaction must name that
            // transaction, so the command is bound to the caller's. The caller commits or rolls
            // back.
            using (SqlCommand cmd = new SqlCommand(sql, conn, transaction))
            {
                // Name/value pairs as in Query. Nullable arguments without a value box to null,
                // and the loop below sends them as DBNull. Enums go in as their integer values.
                object[] values =
                {
                    "@OnHand", onHandAdjustment, "@Committed", committedAdjustment, "@OnOrder", onOrderAdjustment, "@WIP", wipAdjustment,
                    "@Scrap", scrapAdjustment, "@Available", availableAdjustment, "@ReorderPoint", reorderPointAdjustment,
                    "@ItemMasterID", itemMasterID, "@BranchID", branchID, "@Reason", reason, "@DocumentNumber", documentNumber,
                    "@DocumentType", (int)documentType, "@Source", (int)source, "@PurchaseOrderID", purchaseOrderID, "@PurchasedPartID", purchasedPartID,
                    "@LotNumber", lotNumber, "@LineItemID", lineItemID, "@LineItemMasterID", lineItemMasterID, "@SubLocationID", subLocationID,
                    "@ContainerID", containerID, "@UnitCost", unitCost, "@UserID", userID, "@Comment", comment, "@ShipmentID", shipmentID,
                    "@InternalRequisitionID", internalRequisitionID
                };
                for (int i = 0; i < values.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)values[i], values[i + 1] ?? DBNull.Value);
                // One call runs the whole batch: both updates and the insert.
                cmd.ExecuteNonQuery();
            }
        }
    }
}

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>The stored reports of one kind (SchedulerActiveReports), in their order, read with the account's connection when one is given.</summary>
        public ArrayList GetReports(SchedulerActiveReportTypes reportType, DataAccessObject account)
        {
            ArrayList reports = new ArrayList();
            // Uses the account's connection string when it has a non-empty one, and falls back to
            // the configured FENMERO connection string otherwise, including when account is null.
            string connectionString = account != null && !string.IsNullOrEmpty(account.ConnectionString) ? account.ConnectionString : SchedulerConfiguration.FENMEROConnectionString;
            using (SqlConnection conn = new SqlConnection(connectionString))
            using (SqlCommand cmd = new SqlCommand("SELECT ID, Name, Definition, RecordSetPattern, ViewID, LayoutType FROM dbo.SchedulerActiveReports WHERE ReportType = @ReportType ORDER BY [Order], Name", conn))
            {
                cmd.Parameters.AddWithValue("@ReportType", (int)reportType);
                // This method opens its own connection explicitly, because ExecuteReader, unlike
                // an adapter's Fill, needs an open connection.
                conn.Open();
                // Reports are ordered by their Order column, then by name. A NULL ViewID becomes 0
                // and a NULL LayoutType becomes the enum's default. Text columns read as DBNull
                // become empty strings through Convert.ToString.
                using (SqlDataReader reader = cmd.ExecuteReader())
                    while (reader.Read())
                        reports.Add(new ZALDETIA.CommonLibrary.ActiveReport
                        {
                            ID = Convert.ToString(reader["ID"]), Name = Convert.ToString(reader["Name"]), Definition = Convert.ToString(reader["Definition"]),
                            RecordSetPattern = Convert.ToString(reader["RecordSetPattern"]), ViewID = reader["ViewID"] == DBNull.Value ? 0 : Convert.ToInt32(reader["ViewID"]),
                            LayoutType = reader["LayoutType"] == DBNull.Value ? default(ZALDETIA.CommonLibrary.ActiveReportLayoutType) : (ZALDETIA.CommonLibrary.ActiveReportLayoutType)Convert.ToInt32(reader["LayoutType"])
                        });
            }
            return reports;
        }
    }

    /// <summary>The database account a user's reports are read and run with (the user's authentication object when it is one).</summary>
    public class DataAccessObject
    {
        /// <summary>
        /// The connection string GetReports prefers when it is not null or empty.
        /// </summary>
        public string ConnectionString { get; set; }
    }

    /// <summary>Makes the scheduler's data access for a configuration.</summary>
    public static class BaseDataAccessStatic
    {
        /// <summary>
        /// Returns a fresh instance only after Initialize has been called with the configuration
        /// and null as its second argument. Each call makes a separate object.
        /// </summary>
        public static BaseDataAccess CreateDataAccessObject(SchedulerConfiguration configuration)
        {
            BaseDataAccess dataAccess = new BaseDataAccess();
            dataAccess.Initialize(configuration, null);
            return dataAccess;
        }
    }
}
