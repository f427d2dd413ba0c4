using System;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class ProductConfigurator360Tests
    {
        // The quote copies a ProductConfigurator360 line: the configurator call loads it by its settings entry and the line
        // comes back as it was.
        [Fact]
        public void CopyingAProductConfigurator360Line_LoadsTheConfiguratorByItsEntry_AndGivesTheLineBack()
        {
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e3602")))
            {
                var copy = new CallConfiguratorCopyParams { LineItemMaster = settings.Line("Porch project"), UseThreadedDialog = false };

                Assert.True(settings.Call.UpdateLIMForCopy(copy), copy.ErrorMessage);
                Assert.Equal("Porch project", copy.LineItemMaster.Description);
                Assert.Equal(2, copy.LineItemMaster.Quantity);
            }
        }
    }
}
