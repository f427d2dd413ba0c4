/*
 * Checks that a measurement display saved into a temporary preferences folder is read back by a
 * new preferences object. PreferencesDirectory is static and shared, so the test points it at the
 * temp folder and restores it before asserting.
 */
using System;
using System.IO;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class MeasurementDisplayPrefsTests
    {
        // Tools > Options' Measurement display, saved beside the program and read by the next start's preferences.
        [Fact]
        public void TheMeasurementDisplayIsReadBackAfterARestart()
        {
            string previous = ApplicationPrefs.PreferencesDirectory;
            string dir = Path.Combine(Path.GetTempPath(), "prefs" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            ApplicationPrefs.PreferencesDirectory = dir;
            new ApplicationPrefs(QuoteTabs.LineItems, false, LineItemControlViews.Full, true, 200) { UserType = ManufacturerMeasurementTypes.DecimalFeet }.Save();
            ApplicationPrefs loaded = new ApplicationPrefs(QuoteTabs.LineItems, false, LineItemControlViews.Full, true, 200);

            // The earlier directory is passed while the static still names the temp folder; the
            // saved DecimalFeet is expected to arrive through this call.
            loaded.ReloadPreferencesIfNeeded(previous);
            ApplicationPrefs.PreferencesDirectory = previous;
            Assert.Equal(ManufacturerMeasurementTypes.DecimalFeet, loaded.UserType);
            Directory.Delete(dir, true);
        }
    }
}
