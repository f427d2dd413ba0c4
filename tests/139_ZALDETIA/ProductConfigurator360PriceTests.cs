/*
 * Creates a ProductConfigurator360 configurator from a temporary folder that holds only an
 * encrypted configurator file. It starts a new line on an empty quote and master, enters a
 * description, a quantity and three prices, and runs the save command. It then checks the first
 * line item of the saved line. The list, dealer and customer prices are expected to stay as
 * entered, and the manufacturer price, never entered, is expected to equal the list price of 150.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.ProductConfigurator360;

namespace Suite.Tests
{
    public class ProductConfigurator360PriceTests
    {
        // A new ProductConfigurator360 line with the prices the user entered: the saved line keeps those prices.
        [Fact]
        public void SavingANewLine_KeepsTheEnteredPrices()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pc360" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config InternalLineTypeID=\"3\"/></CONFIGURATION>", Path.Combine(dir, "configurator.config.enc"));
            IProductConfigurator360 configurator = ProductConfigurator360LineFactory.CreateProductConfigurator360(dir, 1);

            configurator.StartNewLine(new clsQuotation(), new clsLineItemMaster());
            configurator.CurrentLine.Description = "Porch enclosure";
            configurator.CurrentLine.Quantity = 2;
            configurator.CurrentLine.ListPrice = 150;
            configurator.CurrentLine.DealerPrice = 90;
            configurator.CurrentLine.CustomerPrice = 120;
            // SavedLine is read only after Execute, which is expected to fill it from what was
            // entered on CurrentLine.
            configurator.SaveCommand.Execute(null);

            clsLineItem line = (clsLineItem)configurator.SavedLine.LineItems[0];
            Assert.Equal(150, line.ListPrice);
            Assert.Equal(90, line.DealerPrice);
            Assert.Equal(120, line.CustomerPrice);
            Assert.Equal(150, line.ManufacturerPrice);
            Directory.Delete(dir, true);
        }
    }
}
