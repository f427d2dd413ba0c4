/*
 * Checks that scanning-screen preferences saved into one folder load back per screen, and that a
 * scheduled Component survives a round trip through its own XML. The preference test saves two
 * screens and then loads three, one of which was never saved.
 */
using System;
using System.IO;
using System.Xml;
using Xunit;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class ScanPreferencesTests
    {
        // A scanning screen's saved field values come back for that screen only, found by their written names.
        [Fact]
        public void SavedSearchFieldsComeBackForTheirScreen()
        {
            // A unique folder keeps preference files from other runs out of the loads, and the
            // finally block removes it.
            string dir = Path.Combine(Path.GetTempPath(), "scanprefs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // The data access object is built from a default SchedulerConfiguration, and the
                // folder is passed to each save and load instead.
                var dataAccess = BaseDataAccessStatic.CreateDataAccessObject(new SchedulerConfiguration());
                var inventory = new ScanPreferencesList { ScanPreferencesEnum = ScanPreferencesEnum.SearchFormInventory };
                inventory.Add(new ScanPreferences { Name = "ProductCode", Value = "HNG*" });
                // A name with spaces and parentheses checks that keys are read back exactly as
                // they were written.
                inventory.Add(new ScanPreferences { Name = "Use Range (Qty)", Value = "true" });
                dataAccess.SavePreferencesScanning(inventory, dir);
                var purchasing = new ScanPreferencesList { ScanPreferencesEnum = ScanPreferencesEnum.SearchFormPurchaseOrder };
                purchasing.Add(new ScanPreferences { Name = "ProductCode", Value = "GLS*" });
                // The second save shares the folder, so loading must keep the two screens apart.
                dataAccess.SavePreferencesScanning(purchasing, dir);

                ScanPreferencesList loaded = dataAccess.LoadPreferencesScanning(ScanPreferencesEnum.SearchFormInventory, dir);

                Assert.Equal("HNG*", loaded["ProductCode"].Value);
                Assert.Equal("true", loaded["Use Range (Qty)"].Value);
                Assert.Equal("GLS*", dataAccess.LoadPreferencesScanning(ScanPreferencesEnum.SearchFormPurchaseOrder, dir)["ProductCode"].Value);
                // A screen with nothing saved yields an empty list.
                Assert.Empty(dataAccess.LoadPreferencesScanning(ScanPreferencesEnum.PurchaseOrderForm, dir));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        // A scheduled component not yet shipped reads back from the XML it writes: its status, ship date and blank
        // shipment come back as they were.
        [Fact]
        public void ComponentComesBackFromItsXml()
        {
            var component = new Component { Description = "Casement", ManufacturingStatus = ScheduledStatus.Scheduled, ShipDate = new DateTime(2026, 3, 14) };
            var doc = new XmlDocument();
            doc.LoadXml(component.GenerateXML());
            var loaded = new Component();

            // An empty string from LoadSerialization is how the test recognises a load without
            // errors.
            Assert.Equal(string.Empty, loaded.LoadSerialization(doc.DocumentElement));
            Assert.Equal("Casement", loaded.Description);
            Assert.Equal(ScheduledStatus.Scheduled, loaded.ManufacturingStatus);
            Assert.Equal(new DateTime(2026, 3, 14), loaded.ShipDate);
            // ShipmentNumber was never set, and -1 is the value expected back for that blank
            // shipment.
            Assert.Equal(-1, loaded.ShipmentNumber);
        }
    }
}
