/*
 * Checks whether a line item master with a single special-order line still needs engineering, by
 * changing that line's status between two calls on the same master.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class SpecialOrderEngineeringTests
    {
        // Static special-order statuses on an engineered master: a finished line is done, a line still in engineering is not.
        [Fact]
        public void AFinishedLineNeedsNoEngineeringWhileALineInEngineeringDoes()
        {
            string dir = Path.Combine(Path.GetTempPath(), "so" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // CreateApp, from another test class, returns the application object the helper takes.
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            var lim = new clsLineItemMaster { LastEngineeringTime = new DateTime(2026, 3, 1) };
            var line = new clsLineItem { SpecialOrderUnit = true, specialOrderStatus = SpecialOrderStatus.Finished };
            lim.LineItems.Add(line);

            Assert.True(SpecialOrderHelper.NoLinesNeedEngineering(app, lim));

            // Only the status changes between the two calls, so it alone turns the answer from
            // true to false.
            line.specialOrderStatus = SpecialOrderStatus.InEngineering;
            Assert.False(SpecialOrderHelper.NoLinesNeedEngineering(app, lim));
        }
    }
}
