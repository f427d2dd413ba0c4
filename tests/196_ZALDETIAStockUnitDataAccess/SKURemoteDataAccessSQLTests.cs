/*
 * Feeds a single hand-built row through a DataTable reader into the stock unit data access's
 * static fill method. The test then checks that values land on the stock unit and that DBNull
 * columns leave its properties at their defaults.
 */
using System;
using System.Data;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitDataAccess;
using Xunit;

namespace Suite.Tests
{
    public class SKURemoteDataAccessSQLTests
    {
        [Fact]
        public void AStockUnitRowIsReadIntoTheStockUnitAndNullColumnsLeaveItsDefaults()
        {
            DataTable table = new DataTable();
            // The columns are named in the order the values below are given, and all of them are
            // typed as object so any value fits.
            foreach (string column in "ID MigrationID SKUNumber ClientID StockUnitLevel ConfiguratorType BrandID Token OriginalDescription OverrideDescription UnitConfigurationComp UnitConfigHashCode UnitConfigHashCodeCheckDigit Notes ReferenceDrawing LastModified EffectiveFrom EffectiveTo Version IntegrationID StockUnitStatus".Split(' '))
                table.Columns.Add(column, typeof(object));
            Guid client = Guid.NewGuid();
            DataRow row = table.NewRow();
            // Positions follow the column list: ID 7, client GUID at index 3, brand 3 at index 6,
            // a DBNull override description at index 9, version 5 at index 18 and the status byte
            // last.
            row.ItemArray = new object[] { 7, DBNull.Value, "SKU-7", client, 2, 1, 3, DBNull.Value, "Double hung", DBNull.Value, new byte[] { 1, 2 }, "H", 4, DBNull.Value, DBNull.Value, new DateTime(2026, 1, 2), DBNull.Value, DBNull.Value, 5, "I-7", (byte)1 };
            table.Rows.Add(row);

            StockUnit unit = new StockUnit();
            using (IDataReader reader = table.CreateDataReader())
            {
                // Read moves the reader onto the single row; the fill method reads the current
                // row.
                Assert.True(reader.Read());
                SKURemoteDataAccessSQL.FillStockUnitFromDataReader(unit, reader);
            }

            Assert.Equal(7, unit.SKUID);
            Assert.Equal("SKU-7", unit.SKUNumber);
            Assert.Equal(client, unit.ClientID);
            Assert.Equal(3, unit.BrandID);
            Assert.Equal("Double hung", unit.OriginalDescription);
            // The override column held DBNull, so the property keeps its default of null.
            Assert.Null(unit.OverrideDescription);
            Assert.Equal(new byte[] { 1, 2 }, unit.UnitConfigurationComp);
            Assert.Equal(5, unit.Version);
            // The status column held the byte 1, which the fill method is expected to read as
            // Active.
            Assert.Equal(StockUnitStatuses.Active, unit.Status);
        }
    }
}
