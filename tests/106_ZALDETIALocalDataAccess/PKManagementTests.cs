using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Data;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class PKManagementTests
    {
        // PK management's Delete (019) on a new installation: a second PK version of the window and door configurator that
        // the Autoloader library recorded and made current, the server's transformation releases that the library keeps
        // and Delete reads first, then the version deleted as DeleteVersion does it: its row and folder go, and the
        // configurator's current version falls back to its own newest remaining version.
        [Fact]
        public void DeletedPKVersionIsGone_AndTheConfiguratorFallsBackToItsOwnNewestVersion()
        {
            clsDataAccess lda = LocalDataAccessTests.CreateLocalDataAccess(out string folder);
            Guid windowDoor = lda.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor), firstVersion = lda.GetCurrentVersionID(windowDoor), pk2 = Guid.NewGuid();
            var library = new ZALDETIA.AutoloaderLib.AutoloaderLib(folder) { ConfiguratorID = windowDoor };
            library.UpdateDataProviderType(false);
            Assert.True(library.UpdateLocalDatabaseNewPKVersion(pk2, 1, @"Configurators\PP\PP1", 2, 2, 0, 1, 0, DateTime.Today) && library.UpdateConfiguratorPKVersion(pk2));
            Assert.True(library.UpdateLocalSynchronizedPKBrandVersionInfo(new ZALDETIA.AutoloaderLib.SynchronizedPKBrandVersionInfoList {
                new ZALDETIA.AutoloaderLib.SynchronizedPKBrandVersionInfoEntry { PKVersion = 1, IsTransformationRelease = true, DateReleased = new DateTime(2026, 1, 15) } }));
            Assert.True(lda.GetTransformationPKInfo().ContainsPKVersion(1));
            Assert.False(lda.GetTransformationPKInfo().ContainsPKVersion(2));

            string pk2Folder = Path.Combine(folder, "Configurators", "PP", "PP1", "pk2");
            Directory.CreateDirectory(pk2Folder);
            ConfiguratorStruct version = lda.GetPKManagementInfo(pk2);
            version.ConfiguratorID = windowDoor;
            version.Version = pk2;
            Type deleteVersion = typeof(WeltaRia.PKManagement.formMain).Assembly.GetType("WeltaRia.PKManagement.DeleteVersion");
            deleteVersion.GetMethod("DeletePKVersion").Invoke(Activator.CreateInstance(deleteVersion, lda), new object[] { version, folder, new List<int>() });

            DataTable versions = lda.GetConfiguratorVersions(windowDoor, true, true, true).Tables["Versions"];
            Assert.Equal(new[] { 1 }, versions.Rows.Cast<DataRow>().Select(r => Convert.ToInt32(r["PKVersion"])));
            Assert.Equal(firstVersion, lda.GetCurrentVersionID(windowDoor));
            Assert.False(Directory.Exists(pk2Folder));
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // The server's transformation releases of two PK versions are both read back, as PK management's Delete checks
        // each version against them.
        [Fact]
        public void TransformationReleasesOfTwoVersions_AreBothReadBack()
        {
            clsDataAccess lda = LocalDataAccessTests.CreateLocalDataAccess(out string folder);
            var library = new ZALDETIA.AutoloaderLib.AutoloaderLib(folder) { ConfiguratorID = lda.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor) };
            library.UpdateDataProviderType(false);
            Assert.True(library.UpdateLocalSynchronizedPKBrandVersionInfo(new ZALDETIA.AutoloaderLib.SynchronizedPKBrandVersionInfoList {
                new ZALDETIA.AutoloaderLib.SynchronizedPKBrandVersionInfoEntry { PKVersion = 1, IsTransformationRelease = true, DateReleased = new DateTime(2026, 1, 15) },
                new ZALDETIA.AutoloaderLib.SynchronizedPKBrandVersionInfoEntry { PKVersion = 2, IsTransformationRelease = true, DateReleased = new DateTime(2026, 3, 2) } }));

            ZALDETIA.CommonLibrary.Brands.TransformationPKInfoList releases = lda.GetTransformationPKInfo();
            Assert.True(releases.ContainsPKVersion(1) && releases.ContainsPKVersion(2));
            lda.Dispose();
            Directory.Delete(folder, true);
        }
    }
}
