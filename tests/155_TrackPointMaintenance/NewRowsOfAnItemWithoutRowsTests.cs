/*
 * Builds by hand the data set that the item master control binds to, with one item master (ID 7)
 * and no rows in any child table. It joins the control to a form, initializes it, and checks that
 * a new row created in each of the four child tables already carries ItemMasterID 7. The data
 * access object is created without running its constructor, and only its configuration field is
 * set.
 */
using System.Data;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using TrackPointMaintenance;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class NewRowsOfAnItemWithoutRowsTests
    {
        // A row added (as a paste does) for the current item, which has no rows of that kind yet, belongs to that item.
        [Fact]
        public void RowsAddedForAnItemWithNoRowsYetBelongToThatItem()
        {
            var ds = new DataSet();
            Table(ds, SharedConstants.ITEMMASTERS_TABLE, "ID:Int32,GroupID:Int32,IsDeleted:Boolean,Code,Category");
            Table(ds, SharedConstants.ITEMMASTERS_LIMITED_INFO_TABLE, "ID:Int32,Code");
            Table(ds, SharedConstants.ITEMLOCATIONS_TABLE, "ItemMasterID:Int32,BranchID:Int32,RequestSourceBranchID:Int32,InventoryRequestMethod:Byte,"
                + "AvailableQuantity,OnHandQuantity,OrderedQuantity,CommitedQuantity,AllocatedQuantity,ReorderPoint,UsagePerWeek,RecentCost,"
                + "DefaultLocation,MaximumOnhandQuantity,WIPQuantity,ReceivedQuantity,GLAccountNumber,FixedReorderQuantity,MinimumReorderQuantity,"
                + "ScrapQty,ReorderPointUnitID,RequestTrigger,ReplenishAmount,KanBanMaxQuantity,KanBanMinQuantity");
            Table(ds, SharedConstants.VENDORPARTLOCATIONS_TABLE, "WarehouseID:Int32,ItemMasterID:Int32,BranchID:Int32,VendorID:Int32,VendorPartNumber,LeadTime:Int32,BaseCost:Double,PartDescription");
            Table(ds, SharedConstants.UNITSOFMEASURE_TABLE, "UnitID:Int32,ItemMasterID:Int32,UnitName,IsStockUoM:Boolean,DefaultPurchaseUoM:Boolean,"
                + "IsResellUoM:Boolean,IsCutLengthUoM:Boolean,Status:Boolean,ConversionFactor:Double");
            Table(ds, SharedConstants.STANDARDCOSTING_TABLE, "ID:Int32,ItemMasterID:Int32,StandardCost:Double,EffectiveDate:DateTime");
            Table(ds, SharedConstants.BRANCHES_TABLE, "BranchID:Int32,Name");
            Table(ds, SharedConstants.VENDORS_TABLE, "VendorID:Int32,Name");
            Table(ds, SharedConstants.ITEMGROUPS_TABLE, "GroupID:Int32,Name");
            Table(ds, SharedConstants.DISCOUNT_TABLE, "DiscountID,DiscountName");
            Table(ds, SharedConstants.BRANDS_TABLE, "BrandID:Int32,DisplayName");
            foreach (string[] relation in new[] {
                new[] { SharedConstants.ITEMMASTERS_TO_ITEMLOCATIONS_RELATION, SharedConstants.ITEMLOCATIONS_TABLE },
                new[] { SharedConstants.ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION, SharedConstants.VENDORPARTLOCATIONS_TABLE },
                new[] { SharedConstants.ITEMMASTERS_TO_UNITSOFMEASURE_RELATION, SharedConstants.UNITSOFMEASURE_TABLE },
                new[] { SharedConstants.ITEMMASTERS_TO_STANDARDCOSTING_RELATION, SharedConstants.STANDARDCOSTING_TABLE } })
            {
                // Passing true creates constraints: a unique constraint on the item master ID and
                // a foreign key on each child's ItemMasterID, so a child row must name an existing
                // item.
                ds.Relations.Add(new DataRelation(relation[0], ds.Tables[SharedConstants.ITEMMASTERS_TABLE].Columns["ID"], ds.Tables[relation[1]].Columns["ItemMasterID"], true));
            }
            ds.Tables[SharedConstants.ITEMGROUPS_TABLE].Rows.Add(1, "Hardware");
            ds.Tables[SharedConstants.BRANCHES_TABLE].Rows.Add(0, " ");
            // Item 7 refers to group 1, which is added above; no child table gets a row, and that
            // empty state is the case under test.
            ds.Tables[SharedConstants.ITEMMASTERS_TABLE].Rows.Add(7, 1, false, "HNG-100", "Hinges");

            // GetUninitializedObject skips every constructor and field initializer, so none of the
            // constructor's work runs. The private m_oConfig field is then set through reflection,
            // and the other fields keep their default values.
            var dataAccess = (TrackPointMaintenanceDataAccess)FormatterServices.GetUninitializedObject(typeof(TrackPointMaintenanceDataAccess));
            typeof(TrackPointMaintenanceDataAccess).GetField("m_oConfig", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(dataAccess, new SchedulerConfiguration { UseFENMEROSchema = true });
            // The control is added to a form before Initialize runs; disposing the form at the end
            // of the using block also disposes the control.
            using (var host = new Form())
            {
                var control = new ItemMastersControl();
                host.Controls.Add(control);
                control.Initialize(ds, dataAccess, null);

                // NewRow creates a detached row filled only with column defaults, so the 7 must
                // come from a default value or a TableNewRow handler that Initialize installed for
                // the current item; without either the field would be DBNull.
                Assert.Equal(7, ds.Tables[SharedConstants.STANDARDCOSTING_TABLE].NewRow()["ItemMasterID"]);
                Assert.Equal(7, ds.Tables[SharedConstants.UNITSOFMEASURE_TABLE].NewRow()["ItemMasterID"]);
                Assert.Equal(7, ds.Tables[SharedConstants.ITEMLOCATIONS_TABLE].NewRow()["ItemMasterID"]);
                Assert.Equal(7, ds.Tables[SharedConstants.VENDORPARTLOCATIONS_TABLE].NewRow()["ItemMasterID"]);
            }
        }

        // Columns "Name:Type" (a System type; text when no type is given).
        private static void Table(DataSet ds, string name, string columns)
        {
            DataTable table = ds.Tables.Add(name);
            foreach (string column in columns.Split(','))
            {
                string[] parts = column.Split(':');
                // Each comma-separated entry is split at the colon: with no type the column holds
                // strings, otherwise "System." plus the given name is resolved, so "ID:Int32"
                // gives an Int32 column named ID.
                table.Columns.Add(parts[0], parts.Length == 1 ? typeof(string) : System.Type.GetType("System." + parts[1]));
            }
        }
    }
}
