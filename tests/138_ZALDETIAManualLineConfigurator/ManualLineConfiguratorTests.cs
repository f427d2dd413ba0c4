using System;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class ManualLineConfiguratorTests
    {
        // The quote copies a manual line: the configurator call loads the manual line configurator by its settings entry,
        // in its own domain, and hands back the copy, whose bill of materials points at the copy's line item.
        [Fact]
        public void CopyingAManualLine_LoadsTheConfiguratorByItsEntry_AndGivesTheLineBack()
        {
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1102")))
            {
                clsLineItemMaster line = settings.Line("Delivery charge");
                clsLineItem item = new clsLineItem();
                line.AddLineItem(item);
                line.UnitConfiguration = "<ManualLine><LineItemBOMs><BOM ID=\"" + Guid.NewGuid() + "\" /></LineItemBOMs></ManualLine>";
                line.NumberLocked = true;
                var copy = new CallConfiguratorCopyParams { LineItemMaster = line, UseThreadedDialog = false };

                Assert.True(settings.Call.UpdateLIMForCopy(copy), copy.ErrorMessage);
                Assert.Equal("Delivery charge", copy.LineItemMaster.Description);
                Assert.Contains("ID=\"" + item.LineItemID + "\"", copy.LineItemMaster.UnitConfiguration);
                Assert.False(copy.LineItemMaster.NumberLocked);
            }
        }
    }
}
