/*
 * Builds a quote with one master that holds a plain line, with a screen and a sash under it, and a
 * Dupontized line. It then sets a ship date and checks which of these items take it.
 */
using System;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class LineItemHelperTests
    {
        [Fact]
        public void ShipDateSkipsDupontizedLinesAndScreensTheClientMustRelease()
        {
            var quote = new clsQuotation();
            var lim = new clsLineItemMaster();
            var line = new clsLineItem();
            var screen = new clsLineItem { IsScreen = true };
            var sash = new clsLineItem();
            var dupontized = new clsLineItem { productionStatus = ProductionStatus.Dupontized };
            line.LineItems.Add(screen);
            line.LineItems.Add(sash);
            lim.LineItems.Add(line);
            lim.LineItems.Add(dupontized);
            quote.LineItemMasters.Add(lim);
            var date = new DateTime(2026, 12, 1);

            // The two flags are passed as true then false; with them the screen is expected to be
            // skipped along with the Dupontized line.
            LineItemHelper.SetLineItemShipDate(quote, date, true, false);

            // The date reaches the nested sash as well as its parent line, so nested line items
            // are expected to be visited.
            Assert.Equal(date, line.ShipDate);
            Assert.Equal(date, sash.ShipDate);
            Assert.NotEqual(date, screen.ShipDate);
            Assert.NotEqual(date, dupontized.ShipDate);
        }
    }
}
