using System;
using System.IO;
using Moq;
using WeltaRia;
using WeltaRia.DecGraphic.PartsConfigurator;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;

namespace Suite.Tests
{
    public class PartsConfiguratorCallTests
    {
        // The quote copies a parts line: the configurator call loads the parts configurator by its settings entry, in its
        // own domain, and the configurator opens the parts catalogue of its version (PK1 beside the program). The catalogue
        // is a Jet database, which has no provider under Mono, so the copy stops where the catalogue is missing.
        [Fact]
        public void CopyingAPartsLine_LoadsTheConfiguratorByItsEntry_AndOpensTheCatalogueOfItsVersion()
        {
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1302")))
            {
                clsLineItemMaster line = settings.Line("A12\r\nRail");
                line.AddLineItem(new clsLineItem());
                var copy = new CallConfiguratorCopyParams { LineItemMaster = line, UseThreadedDialog = false };

                var missing = Assert.Throws<FileNotFoundException>(() => settings.Call.UpdateLIMForCopy(copy));
                Assert.Contains(@"PK1\ParadigmPlusParts.mdb", missing.Message);
            }
        }
    }

    public class PartsLineConverterTests
    {
        // The parts configurator's line converter on a catalogue the test writes: a part becomes a priced line whose unit
        // configuration names it; the line's part is read back from it (a stock unit's line) and from the line itself
        // (an update), and the rebuilt line keeps the old one's identity and locked number.
        [Fact]
        public void APartBecomesAPricedLine_AndTheLinesPartIsReadBackForAnUpdate()
        {
            var part = new Part(0) { PartID = 7, PartNumber = "A12", Description = "Rail", ListPricePerUnit = 12.5f, ListPriceAdder = 2 };
            var catalogue = new Mock<IDataAccess>();
            catalogue.Setup(c => c.GetPart(7, 0)).Returns(part);
            catalogue.Setup(c => c.GetAdditionalDataBaseID(It.IsAny<int>())).Returns(0);
            var convertor = new Convertor(catalogue.Object, 3, Guid.NewGuid(), Guid.NewGuid(), 1, "", new PartsAppConfig(false, AppDomain.CurrentDomain.BaseDirectory, null), true, null, false);

            clsLineItemMaster line = convertor.ConvertPartToLIM(part, 10, null, false, false, new clsQuotation(), null, null, true);
            var item = (clsLineItem)line.LineItems[0];
            Assert.Equal("A12\r\nRail", line.Description);
            Assert.Equal(14.5, item.ListPrice);
            Assert.Equal(7, item.PartNumber);
            Assert.True(line.IsDealerQuoteLine);
            Assert.Equal(line.UnitConfiguration.Length, line.UnitConfigurationHashCheckDigit);
            Assert.Same(part, convertor.ConvertUnitConfigToPart(line));

            line.ItemID = 4;
            line.NumberLocked = true;
            Part read = convertor.ConvertLIMToPart(line, null, null, null);
            Assert.Same(part, read);
            clsLineItemMaster rebuilt = convertor.ConvertPartToLIM(read, 20, line, true, false, new clsQuotation(), null, null, true);
            Convertor.SyncLineItemMaster(line, rebuilt, false, null, null, null, true, false);
            Assert.Equal(line.LineItemMasterID, rebuilt.LineItemMasterID);
            Assert.Equal(4, rebuilt.ItemID);
            Assert.Equal(10, rebuilt.Number);
            Assert.Equal(item.LineItemID, ((clsLineItem)rebuilt.LineItems[0]).LineItemID);
        }
    }
}
