/*
 * Two tests on the pricing helper: applying a new client tax code to a quote and its lines, and
 * repricing an open quote's lines from a customer discount percentage. Each builds a quote with
 * one master and one line item, and hands the helper a configuration or application object built
 * over a temporary folder.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class PricingHelperTests
    {
        [Fact]
        public void ANewTaxCodeOnAManufacturerSystemGoesToTheQuoteAndItsLinesAsDealerTax()
        {
            var quote = new clsQuotation();
            var lim = new clsLineItemMaster(0);
            var line = new clsLineItem();
            lim.LineItems.Add(line);
            quote.LineItemMasters.Add(lim);

            string folder = Path.Combine(Path.GetTempPath(), "ph" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            // Tax code 5 is expected on the quote's ClientTaxCodeID and on the line's
            // Tax3ClientsTaxCodeID, and 7 is expected as the quote's Tax3.
            bool updated = PricingHelper.UpdateTaxesFromTaxCode(quote, new ClientTaxCode { ID = 5 }, 7, 2, new clsApplicationConfiguration(folder, true), false);
            // The folder is removed right after the call and before the assertions, so a failing
            // assertion does not leave it behind.
            Directory.Delete(folder, true);

            Assert.True(updated);
            Assert.Equal(5, quote.ClientTaxCodeID);
            Assert.Equal(7, quote.Tax3);
            Assert.Equal(5, line.Tax3ClientsTaxCodeID);
        }

        // The quote header's customer discount (078's MasterControl) and Global changes reprice an open quote's lines
        // through UpdatePricing: 15% off a list price of 200 is a dealer price of 170.
        [Fact]
        public void UpdatePricingGivesTheLinesOfAnOpenQuoteTheCustomerDiscount()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ph" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            var quote = new clsQuotation();
            var lim = new clsLineItemMaster(0);
            var line = new clsLineItem { ListPrice = 200, Quantity = 1 };
            lim.LineItems.Add(line);
            quote.LineItemMasters.Add(lim);

            Assert.True(PricingHelper.UpdatePricing(quote, 15, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints()));
            // Compared to three decimal places: 200 × (1 − 0.15) = 170.
            Assert.Equal(170, line.DealerPrice, 3);
        }
    }
}
