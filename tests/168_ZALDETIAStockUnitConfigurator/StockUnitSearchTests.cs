/*
 * Builds a real application object over a temporary folder that holds an encrypted config and an
 * empty IP config. It then opens the matching-stock-unit form with mocked data access that returns
 * one unit for a one-page search. The test checks that the form has already chosen that unit when
 * it is constructed.
 */
using System;
using System.IO;
using Moq;
using Xunit;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitConfigurator;
using ZALDETIA.StockUnitDataAccess;

namespace Suite.Tests
{
    public class StockUnitSearchTests
    {
        // A search that finds a single stock unit on a single page picks it without the user choosing.
        [Fact]
        public void TheOnlyStockUnitFoundIsSelected()
        {
            string dir = Path.Combine(Path.GetTempPath(), "su-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The config is written through the library's Encryption into the folder later given
            // to the application object as its path.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            var unit = new StockUnitDescription { SKUNumber = "DH-3040" };
            var options = new StockUnitDescriptionSearchOptions { SKUNumber = "DH", PageNumber = 1, TotalPages = 1 };
            var dataAccess = new Mock<IStockUnitDataAccess>();
            // Moq matches the argument with Equals, so the form must pass this options object, or
            // one equal to it, to get the unit back.
            dataAccess.Setup(d => d.GetStockUnitDescriptions(options)).Returns(new StockUnitDescriptionList { unit });
            // CallBase makes the class's implemented members run their own code instead of
            // returning mock defaults.
            var programmingPoints = new Mock<AProgrammingPoints> { CallBase = true };

            using (var form = new frmSelectMatchingStockUnit(app, new clsQuotation(), dataAccess.Object, options, programmingPoints.Object))
                Assert.Same(unit, form.SelectedStockUnitDescription);
            Directory.Delete(dir, true);
        }
    }
}
