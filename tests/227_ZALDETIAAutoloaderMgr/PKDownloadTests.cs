/*
 * Takes a PK download from start to end against a stub update server. The database of the install
 * folder is reinitialized, and the server folder is filled with the version list, the configurator
 * record, the zip and the brand versions of PK 2. CheckForUpdates then runs with empty service
 * addresses. Afterwards the local data access, with its PK cache cleared, must find the new
 * version and list versions 2 then 1, and the PK's file must sit under the configurator's folder.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.AutoloaderMgr;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class PKDownloadTests
    {
        // PK management's Download PK: the server has released PK 2 of the window and door configurator (its download list,
        // its configurator's current PK, the version's brand and zipped files); the Autoloader run that the manager starts
        // for the download brings it into a new installation, which then lists it as PK management does.
        [Fact]
        public void TheServersNewPKVersionIsInstalledAndListed()
        {
            // MakeInstallFolder and StartServer belong to AutoloaderTests. StartServer hands back,
            // through server, the folder the stub serves from.
            string folder = AutoloaderTests.MakeInstallFolder(), server;
            // The database file is removed before Initialize is called on that same path.
            File.Delete(Path.Combine(folder, "centerpoint.db3"));
            var appConfig = new clsApplicationConfiguration(folder, true);
            var lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            lda.Initialize(folder + @"\centerpoint.db3");
            Guid windowDoor = lda.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor), pk2 = Guid.NewGuid();
            Process stub = AutoloaderTests.StartServer(folder, out server);
            try
            {
                File.WriteAllText(Path.Combine(server, "pkversions.xml"), "<ArrayOfPKVersionInfo><PKVersionInfo><ConfiguratorID>" + windowDoor +
                    "</ConfiguratorID><Version>2</Version><VersionID>" + pk2 + "</VersionID><ReleaseDate>2026-02-01T00:00:00</ReleaseDate><PKType>0</PKType>" +
                    "<IncrementalPKType>1</IncrementalPKType></PKVersionInfo></ArrayOfPKVersionInfo>");
                // The configurator record is pipe-separated: window and door ID, name, pk2 as its
                // PK, and a relative folder. The final assertion expects the PK's files under that
                // folder.
                File.WriteAllText(Path.Combine(server, "configurators.txt"), windowDoor + @"|Window and Door|" + pk2 + @"|1|Configurators\PP\PP1|2|Sun Room|WeltaRia.SunRoomConfigurator");
                Directory.CreateDirectory(Path.Combine(server, "files", "pk2"));
                File.WriteAllText(Path.Combine(server, "files", "pk2", "ParadigmPlus.db3"), "");
                Directory.CreateDirectory(Path.Combine(server, "pk2"));
                // The zip is made from the contents of files, so its entry is
                // pk2/ParadigmPlus.db3. That matches the pk2 subfolder checked under the
                // configurator folder at the end.
                ZipFile.CreateFromDirectory(Path.Combine(server, "files"), Path.Combine(server, "pk2", "pk2.zip"));
                File.WriteAllText(Path.Combine(server, "pk2", "brandversions.xml"), "<BrandVersionList><PKVersion>2</PKVersion><ConfiguratorType>0</ConfiguratorType>" +
                    "<BrandVersion><PKVersion>2</PKVersion><BrandPKVersion>2</BrandPKVersion><BrandName /><BrandID>0</BrandID><ConfiguratorType>0</ConfiguratorType></BrandVersion></BrandVersionList>");

                bool complete, customDb;
                // The run reports SkipAll even though the download installs PK 2.
                Assert.Equal(AutoloaderAction.SkipAll, AutoloaderManager.CheckForUpdates(null, folder, "", "", "", "", Guid.Empty, false, "Centerpoint", false, false,
                    out complete, out customDb, null, "dealer", "s3cret"));

                // The data access was opened before the run and may hold old PK data, so its cache
                // is cleared before pk2 is looked up.
                lda.ClearPKCache();
                Assert.True(lda.CheckForPKVersion(pk2));
                DataTable versions = lda.GetConfiguratorVersions(windowDoor, true, true, true).Tables["Versions"];
                // Versions are listed newest first, the new 2 before the installed 1.
                Assert.Equal(new[] { 2, 1 }, versions.Rows.Cast<DataRow>().Select(r => Convert.ToInt32(r["PKVersion"])));
                Assert.True(File.Exists(Path.Combine(folder, "Configurators", "PP", "PP1", "pk2", "ParadigmPlus.db3")));
            }
            finally { stub.Kill(); lda.Dispose(); Directory.Delete(folder, true); }
        }
    }
}
