/*
 * Turns a stock unit and a configurator into a line item through the stock unit business logic.
 * The test checks that the configurator's ID and PK version, the quantity, and the unit's SKU, ID,
 * version and brand carry over.
 */
using System;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitConfigurator;

namespace Suite.Tests
{
    public class StockUnitBusinessLogicTests
    {
        // A stock unit picked in quick entry becomes a line of that configurator's PK, quantity and SKU.
        [Fact]
        public void StockUnitBecomesALineWithItsSku()
        {
            var configurator = new ConfiguratorStruct { ConfiguratorID = Guid.NewGuid(), PKVersion = 12, Version = Guid.NewGuid() };
            var unit = new StockUnit { SKUID = 44, SKUNumber = "DH-3040", Version = 3, BrandID = 7, UnitConfigurationComp = new byte[] { 1, 2 } };

            // The arguments are the unit, 5, a quantity of 2 and the configurator; the quantity
            // shows up on the line, and the 5 is not asserted.
            var line = new StockUnitBusinessLogic().CreateLineItemMasterForStockUnit(unit, 5, 2f, configurator);

            Assert.Equal(configurator.ConfiguratorID, line.ConfiguratorID);
            // ProductKnowledgeVer comes from the configurator's PKVersion of 12, not from its
            // Version GUID.
            Assert.Equal(12, line.ProductKnowledgeVer);
            Assert.Equal(2f, line.Quantity);
            Assert.Equal("DH-3040", line.ClientSKU.SKUNumber);
            Assert.Equal(44, line.ClientSKUID);
            // The SKU fields come from the stock unit: ID 44, version 3.
            Assert.Equal(3, line.ClientSKUVersion);
            Assert.Equal(7, line.BrandID);
        }
    }
}
