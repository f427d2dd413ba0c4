using System;
using System.IO;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    public class ScanPreferencesTests
    {
        // A scanning screen's saved field values come back for that screen only, found by their written names.
        [Fact]
        public void SavedSearchFieldsComeBackForTheirScreen()
        {
            string dir = Path.Combine(Path.GetTempPath(), "scanprefs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                var dataAccess = BaseDataAccessStatic.CreateDataAccessObject(new SchedulerConfiguration());
                var inventory = new ScanPreferencesList { ScanPreferencesEnum = ScanPreferencesEnum.SearchFormInventory };
                inventory.Add(new ScanPreferences { Name = "ProductCode", Value = "HNG*" });
                inventory.Add(new ScanPreferences { Name = "Use Range (Qty)", Value = "true" });
                dataAccess.SavePreferencesScanning(inventory, dir);
                var purchasing = new ScanPreferencesList { ScanPreferencesEnum = ScanPreferencesEnum.SearchFormPurchaseOrder };
                purchasing.Add(new ScanPreferences { Name = "ProductCode", Value = "GLS*" });
                dataAccess.SavePreferencesScanning(purchasing, dir);

                ScanPreferencesList loaded = dataAccess.LoadPreferencesScanning(ScanPreferencesEnum.SearchFormInventory, dir);

                Assert.Equal("HNG*", loaded["ProductCode"].Value);
                Assert.Equal("true", loaded["Use Range (Qty)"].Value);
                Assert.Equal("GLS*", dataAccess.LoadPreferencesScanning(ScanPreferencesEnum.SearchFormPurchaseOrder, dir)["ProductCode"].Value);
                Assert.Empty(dataAccess.LoadPreferencesScanning(ScanPreferencesEnum.PurchaseOrderForm, dir));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
