/*
 * Checks the item master control's ValidateData rules and its adding of branch locations to
 * selected items, using a hand-built data set of two item masters with no child rows. Each test
 * builds the data with TrackPointData, adds the child rows it needs, joins the control to a form
 * through ItemMasters, and reads the failing item's code from the out text that Validate returns
 * for that rule. Three tests then edit one row in place and validate again, so they show a failing
 * and a passing case on the same tables.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using TrackPointMaintenance;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class TrackPointMaintenanceTests
    {
        // The maintenance data set as GetTrackPointSchemaAndDataSources builds it (tables and relations by their shared
        // names), with the columns the item master screens read; the rows are the test's own.
        private static DataSet TrackPointData()
        {
            var ds = new DataSet();
            Table(ds, SharedConstants.ITEMMASTERS_TABLE, "ID:int,GroupID:int,IsDeleted:bool,Code,Category");
            Table(ds, SharedConstants.ITEMMASTERS_LIMITED_INFO_TABLE, "ID:int,Code");
            Table(ds, SharedConstants.ITEMLOCATIONS_TABLE, "ItemMasterID:int,BranchID:int,RequestSourceBranchID:int,InventoryRequestMethod:byte,"
                + "AvailableQuantity,OnHandQuantity,OrderedQuantity,CommitedQuantity,AllocatedQuantity,ReorderPoint,UsagePerWeek,RecentCost,"
                + "DefaultLocation,MaximumOnhandQuantity,WIPQuantity,ReceivedQuantity,GLAccountNumber,FixedReorderQuantity,MinimumReorderQuantity,"
                + "ScrapQty,ReorderPointUnitID,RequestTrigger,ReplenishAmount,KanBanMaxQuantity,KanBanMinQuantity");
            Table(ds, SharedConstants.VENDORPARTLOCATIONS_TABLE, "WarehouseID:int,ItemMasterID:int,BranchID:int,VendorID:int,VendorPartNumber");
            Table(ds, SharedConstants.UNITSOFMEASURE_TABLE, "UnitID:int,ItemMasterID:int,UnitName,IsStockUoM:bool,DefaultPurchaseUoM:bool,"
                + "IsResellUoM:bool,IsCutLengthUoM:bool,Status:bool,ConversionFactor:double");
            Table(ds, SharedConstants.STANDARDCOSTING_TABLE, "ID:int,ItemMasterID:int,StandardCost:double,EffectiveDate:DateTime");
            Table(ds, SharedConstants.BRANCHES_TABLE, "BranchID:int,Name");
            Table(ds, SharedConstants.VENDORS_TABLE, "VendorID:int,Name");
            Table(ds, SharedConstants.ITEMGROUPS_TABLE, "GroupID:int,Name");
            Table(ds, SharedConstants.DISCOUNT_TABLE, "DiscountID,DiscountName");
            Table(ds, SharedConstants.BRANDS_TABLE, "BrandID:int,DisplayName");
            Relate(ds, SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION, SharedConstants.ITEMLOCATIONS_TABLE);
            Relate(ds, SharedConstants.ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION, SharedConstants.VENDORPARTLOCATIONS_TABLE);
            Relate(ds, SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION, SharedConstants.UNITSOFMEASURE_TABLE);
            Relate(ds, SharedConstants.ITEMMASTERS_TO_STANDARDCOSTING_RELATION, SharedConstants.STANDARDCOSTING_TABLE);
            // Branch 0 with a blank name is the "none" entry; items 1 and 2 both belong to group
            // 1.
            ds.Tables[SharedConstants.ITEMGROUPS_TABLE].Rows.Add(1, "Hardware");
            ds.Tables[SharedConstants.BRANCHES_TABLE].Rows.Add(0, " ");
            ds.Tables[SharedConstants.BRANCHES_TABLE].Rows.Add(1, "Main");
            ds.Tables[SharedConstants.BRANCHES_TABLE].Rows.Add(2, "East");
            ds.Tables[SharedConstants.ITEMMASTERS_TABLE].Rows.Add(1, 1, false, "HNG-100", "Hinges");
            ds.Tables[SharedConstants.ITEMMASTERS_TABLE].Rows.Add(2, 1, false, "LCK-200", "Locks");
            return ds;
        }

        // Columns "Name:type" (int, bool, byte, double, DateTime; text when no type is given), in row order.
        private static void Table(DataSet ds, string name, string columns)
        {
            DataTable table = ds.Tables.Add(name);
            foreach (string column in columns.Split(','))
            {
                string[] parts = column.Split(':');
                // The short names int, bool, byte and double become Int32, Boolean, Byte and
                // Double; any other name, such as DateTime, is taken as it stands after "System.".
                table.Columns.Add(parts[0], parts.Length == 1 ? typeof(string) : Type.GetType("System." + (parts[1] == "int" ? "Int32" : parts[1] == "bool" ? "Boolean" : parts[1] == "byte" ? "Byte" : parts[1] == "double" ? "Double" : parts[1])));
            }
        }

        private static void Relate(DataSet ds, string name, string child)
        {
            // Every child table hangs off the item master ID through its ItemMasterID column, with
            // constraints created, so child rows may only name item 1 or 2.
            ds.Relations.Add(new DataRelation(name, ds.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["ID"], ds.Tables[child].Columns["ItemMasterID"], true));
        }

        // The item master control as FormMaintenanceMain joins it, with a data access object that holds the
        // configuration and no database connection.
        private static ItemMastersControl ItemMasters(DataSet ds, Form host)
        {
            // Skips the constructor and sets only the private configuration field through
            // reflection, giving the control its settings without any other state.
            var dataAccess = (TrackPointMaintenanceDataAccess)FormatterServices.GetUninitializedObject(typeof(TrackPointMaintenanceDataAccess));
            typeof(TrackPointMaintenanceDataAccess).GetField("m_oConfig", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(dataAccess, new SchedulerConfiguration { UseFENMEROSchema = true });
            var control = new ItemMastersControl();
            host.Controls.Add(control);
            control.Initialize(ds, dataAccess, null);
            return control;
        }

        private static bool Validate(ItemMastersControl control, out string[] messages)
        {
            string missing = "", locations = "", vendorParts = "", units = "", costing = "", parts = "";
            // ValidateData fills the ref strings with the codes that fail each rule.
            bool valid = control.ValidateData(ref missing, ref locations, ref vendorParts, ref units, ref costing, ref parts);
            // messages keeps the first five texts in parameter order: 0 is items without a
            // location, 1 is location errors, 2 is vendor parts, 3 is units and 4 is standard
            // costing.
            messages = new[] { missing, locations, vendorParts, units, costing };
            return valid;
        }

        // Item master location rules: every item needs a location, and every location a branch (0 is none).
        [Fact]
        public void ItemMastersNeedALocationWithABranchBeforeExport()
        {
            DataSet ds = TrackPointData();
            DataTable locations = ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE];
            // Values go in column order: ItemMasterID 1, BranchID 1, no request source branch,
            // request method 0. Item 2 has no location, so its code appears in messages[0].
            locations.Rows.Add(1, 1, DBNull.Value, 0);
            using (var host = new Form())
            {
                ItemMastersControl control = ItemMasters(ds, host);

                Assert.False(Validate(control, out string[] messages));
                Assert.Equal("LCK-200", messages[0]);

                // Item 2 now has a location, but its branch is 0, so the failure moves to the
                // location text at index 1.
                locations.Rows.Add(2, 0, DBNull.Value, 0);
                Assert.False(Validate(control, out messages));
                Assert.Equal("LCK-200", messages[1]);

                // Rows[1] is the row just added; giving it branch 2 leaves both items with a real
                // branch, and validation passes.
                locations.Rows[1]["BranchID"] = 2;
                Assert.True(Validate(control, out messages));
            }
        }

        // A kanban location needs the branch it is replenished from.
        [Fact]
        public void AKanBanLocationNeedsItsSourceBranch()
        {
            DataSet ds = TrackPointData();
            DataTable locations = ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE];
            locations.Rows.Add(1, 1, DBNull.Value, (byte)ZALDETIA.InventoryManager.InventoryRequestMethods.KanBan);
            // Both rows are kanban, but only item 1's row lacks a RequestSourceBranchID, so only
            // its code is reported.
            locations.Rows.Add(2, 1, 2, (byte)ZALDETIA.InventoryManager.InventoryRequestMethods.KanBan);
            using (var host = new Form())
            {
                Assert.False(Validate(ItemMasters(ds, host), out string[] messages));
                Assert.Equal("HNG-100", messages[1]);
            }
        }

        // An item's units of measure: exactly one active unit of stock and one default purchase unit.
        [Fact]
        public void AnItemNeedsOneUnitOfStockAndOneDefaultPurchaseUnit()
        {
            DataSet ds = TrackPointData();
            ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows.Add(1, 1, DBNull.Value, 0);
            ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows.Add(2, 1, DBNull.Value, 0);
            DataTable units = ds.Tables[SharedConstants.UNITSOFMEASURE_TABLE];
            // UnitID, ItemMasterID, UnitName, IsStockUoM, DefaultPurchaseUoM, IsResellUoM, IsCutLengthUoM, Status, ConversionFactor
            units.Rows.Add(1, 1, "EA", true, true, true, false, true, 1.0);
            units.Rows.Add(2, 2, "EA", true, false, true, false, true, 1.0);
            // Item 2 ends up with two stock units (EA and BOX), so it fails the units rule while
            // item 1, with one unit that is both stock and purchase, passes.
            units.Rows.Add(3, 2, "BOX", true, true, false, false, true, 12.0);
            using (var host = new Form())
            {
                ItemMastersControl control = ItemMasters(ds, host);

                Assert.False(Validate(control, out string[] messages));
                Assert.Equal("LCK-200", messages[3]);

                // Clearing BOX as a stock unit leaves item 2 with EA as its one stock unit and BOX
                // as its one default purchase unit.
                units.Rows[2]["IsStockUoM"] = false;
                Assert.True(Validate(control, out messages));

                // Making item 1's only unit inactive leaves it with no active stock unit, so item
                // 1 fails next.
                units.Rows[0]["Status"] = false;
                Assert.False(Validate(control, out messages));
                Assert.Equal("HNG-100", messages[3]);
            }
        }

        // Standard costs: one an effective date per item, and none negative.
        [Fact]
        public void AnItemsStandardCostsNeedDistinctEffectiveDates()
        {
            DataSet ds = TrackPointData();
            ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows.Add(1, 1, DBNull.Value, 0);
            ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE].Rows.Add(2, 1, DBNull.Value, 0);
            DataTable costs = ds.Tables[SharedConstants.STANDARDCOSTING_TABLE];
            costs.Rows.Add(1, 1, 2.5, new DateTime(2026, 1, 1));
            costs.Rows.Add(2, 2, 4.0, new DateTime(2026, 1, 1));
            // Item 2 has two costs with the same effective date, so it fails index 4; moving one
            // of them to a later date clears the failure.
            costs.Rows.Add(3, 2, 4.5, new DateTime(2026, 1, 1));
            using (var host = new Form())
            {
                ItemMastersControl control = ItemMasters(ds, host);

                Assert.False(Validate(control, out string[] messages));
                Assert.Equal("LCK-200", messages[4]);

                costs.Rows[2]["EffectiveDate"] = new DateTime(2026, 7, 1);
                Assert.True(Validate(control, out messages));

                // A negative cost on item 1 fails the same rule even though its single date is
                // unique.
                costs.Rows[0]["StandardCost"] = -1.0;
                Assert.False(Validate(control, out messages));
                Assert.Equal("HNG-100", messages[4]);
            }
        }

        // Locations added for new branches go to the selected item masters, once a branch.
        [Fact]
        public void NewBranchLocationsAreAddedToTheSelectedItemMastersOnce()
        {
            DataSet ds = TrackPointData();
            DataTable locations = ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE];
            locations.Rows.Add(1, 1, DBNull.Value, 0);
            using (var host = new Form())
            {
                ItemMastersControl control = ItemMasters(ds, host);
                // Showing the form lets the grid build its rows before any cell is selected.
                host.Show();
                var grid = (DataGridView)control.Controls.Find("dgvItemMasters", true)[0];
                grid.ClearSelection();
                // Two cells on row 0 and one on row 1 select both item masters; the two cells on
                // row 0 must still give item 1 its locations only once.
                grid[0, 0].Selected = grid[1, 0].Selected = grid[0, 1].Selected = true;

                control.AddNewItemLocationsToSelectedItemMasters(new List<int> { 1, 2 });

                // The original row plus three new ones: item 1 already has branch 1 and gains only
                // branch 2, while item 2 gains branches 1 and 2, so 1 + 1 + 2 = 4.
                Assert.Equal(4, locations.Rows.Count);
                Assert.Single(locations.Select("ItemMasterID = 1 AND BranchID = 1"));
                Assert.Single(locations.Select("ItemMasterID = 2 AND BranchID = 1"));
                Assert.Single(locations.Select("ItemMasterID = 1 AND BranchID = 2"));
            }
        }
    }
}
