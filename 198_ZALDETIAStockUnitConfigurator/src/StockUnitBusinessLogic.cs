/*
 * Turns a stock unit into a quotation line item by stamping it with the configurator's identity
 * and the quantity, then attaching the stock unit's SKU details.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;

namespace ZALDETIA.StockUnitConfigurator
{
    public class StockUnitBusinessLogic
    {
        /// <summary>
        /// The line number is passed to the constructor, while the configurator fields and quantity
        /// are set through the initializer.
        /// </summary>
        public clsLineItemMaster CreateLineItemMasterForStockUnit(StockUnit stockUnit, int lineNumber, float qty, ConfiguratorStruct configuratorStruct)
        {
            clsLineItemMaster LineItemMaster = new clsLineItemMaster(lineNumber)
            {
                ProductKnowledgeVer = configuratorStruct.PKVersion,
                ConfiguratorID = configuratorStruct.ConfiguratorID,
                ConfiguratorVersion = configuratorStruct.Version,
                Quantity = qty,
            };

            // The braced block below is a plain statement block, not an object initializer, so its
            // fields are set after construction.
            StockUnitDescription stockUnitDescription = new StockUnitDescription();
            {
                stockUnitDescription.OverrideDescription = stockUnit.OverrideDescription;
                stockUnitDescription.SKUID = stockUnit.SKUID;
                stockUnitDescription.SKUNumber = stockUnit.SKUNumber;
                stockUnitDescription.Version = stockUnit.Version;
                stockUnitDescription.BrandID = stockUnit.BrandID;
                stockUnitDescription.IntegrationID = stockUnit.IntegrationID;

            }
            LineItemMaster.UnitConfigurationNative = stockUnit.UnitConfigurationComp;
            LineItemMaster.ClientSKU = stockUnitDescription;

            // These values come from the attached description, so they match the ClientSKU values
            // when the line item is returned.
            LineItemMaster.ClientSKUID = stockUnitDescription.SKUID;
            LineItemMaster.ClientSKUVersion = stockUnitDescription.Version;
            LineItemMaster.BrandID = stockUnitDescription.BrandID;

            return LineItemMaster;
        }
    }
}
