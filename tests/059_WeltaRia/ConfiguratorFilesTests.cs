/*
 * Checks how PK files are located. The test harness scans a PK folder's kind subfolders into a
 * serialized list of dlls, each with its kind and the given PK version; it throws if a subfolder
 * is absent. ConfiguratorFilePaths builds versioned folders under the site folder. Version 7 leads
 * to site\PK7, which holds the SQLite PK database. A per-brand version map instead gives the main
 * folder key 0's version, and each brand its own version plus its backend name. Under a forced
 * terminal session, the database folder is either the shared versioned PK folder or a per-session
 * copy under the terminal server's directory.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.TerminalServer;

namespace Suite.Tests
{
    public class ConfiguratorFilesTests
    {
        [Fact]
        public void TheTestHarnessListsEachPKFolderUnderItsKindAtOneVersion()
        {
            string pk = Path.Combine(Path.GetTempPath(), "h059pk" + System.Guid.NewGuid().ToString("N"));
            // These are eleven dlls across ten kind subfolders, with library holding two, plus one
            // text file. A count of 11 therefore shows only the dlls are listed.
            foreach (var f in new[] { "w/W1.dll", "ws/WS1.dll", "common/Common.dll", "ga/GA1.dll", "gp/GP1.dll", "library/library.dll",
                                      "library/PK240.dll", "p/PDoubleHung.dll", "ge/GrilleEngine.dll", "windowgroup/WG.dll", "wrap/WRAP1.dll", "w/notes.txt" })
            {
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(pk, f)));
                File.WriteAllText(Path.Combine(pk, f), "");
            }

            var list = new PKDLLInfoByVersionList();
            list.LoadSerialization(LoadTestHarnessPKDLLInfo.GetCurrentPKDLLList(pk, 7));
            // The map is keyed by bare file name, so ToDictionary would throw on two same-named
            // dlls in different kinds. The names here are all distinct.
            var kinds = list.Cast<PKDLLInfoByVersion>().ToDictionary(d => d.BaseDLLName, d => d.PKDLLType);

            Assert.Equal(11, kinds.Count);
            Assert.Equal(PKDLLTypes.Window, kinds["W1.dll"]);
            Assert.Equal(PKDLLTypes.Windowset, kinds["WS1.dll"]);
            // Inside library, library.dll is the PK library, while a PK-numbered dll is a plain
            // library.
            Assert.Equal(PKDLLTypes.PKLibrary, kinds["library.dll"]);
            Assert.Equal(PKDLLTypes.Library, kinds["PK240.dll"]);
            Assert.Equal(PKDLLTypes.Parametric, kinds["PDoubleHung.dll"]);
            Assert.Equal(PKDLLTypes.GrilleEngine, kinds["GrilleEngine.dll"]);
            Assert.All(list.Cast<PKDLLInfoByVersion>(), d => Assert.Equal(7, d.DLLPKVersion));

            // A PK folder without one of the subfolders fails as a whole.
            Directory.Delete(Path.Combine(pk, "wrap"), true);
            // Removing the wrap subfolder makes the whole scan throw, rather than return a shorter
            // list.
            Assert.Throws<DirectoryNotFoundException>(() => LoadTestHarnessPKDLLInfo.GetCurrentPKDLLList(pk, 7));
            Directory.Delete(pk, true);
        }

        [Fact]
        public void TheConfiguratorFindsItsPKDatabaseInTheVersionedOrPerBrandFolder()
        {
            string root = Path.Combine(Path.GetTempPath(), "h059paths" + System.Guid.NewGuid().ToString("N"));
            // The configurator joins its folders with backslashes (MONO_IOMAP maps them).
            string site = root + "\\Site1";
            // The real folders are built with Path.Combine, while site is joined with a backslash.
            // Both must name the same place on disk for the database to be found.
            Directory.CreateDirectory(Path.Combine(root, "Site1", "PK7"));
            File.WriteAllText(Path.Combine(root, "Site1", "PK7", GeneralConstants.PK_SQLITE_DATABASE_NAME), "");
            var appConfig = new ParadigmPlusAppConfig((string)null);

            // PK version 7 with no per-brand map makes the main folder site\PK7, which holds the
            // database file written above.
            var paths = new ConfiguratorFilePaths(appConfig, 7, site, "Site1", null);
            paths.GetMainPKDatabaseFile(out DataProviderType? type, out string file);
            Assert.Equal(DataProviderType.SQLite, type);
            Assert.True(File.Exists(file));
            Assert.EndsWith(GeneralConstants.PK_SQLITE_DATABASE_NAME, file);
            // The images folder sits under root beside Site1, not inside it.
            Assert.Equal(root + "\\Images", paths.ConfiguratorImagesPath);

            // Per-brand versions: the main folder takes brand 0's, each brand its own, under its backend name.
            var brand = new Brand { BrandID = 3, BackendName = "X1" };
            // The version argument here is 0, yet the main folder below is PK5: with a map, key
            // 0's value decides.
            var perBrand = new ConfiguratorFilePaths(appConfig, 0, site, "Site1", new Dictionary<int, int> { { 0, 5 }, { 3, 9 } });
            Assert.Equal(site + "\\PK5", perBrand.MainPKDllFolder);
            Assert.Equal(Path.Combine(site + "\\PK9", "X1"), perBrand.GetBrandDllFolder(brand));
            Assert.Equal(9, perBrand.GetBrandPKVersion(brand));
            perBrand.GetMainPKDatabaseFile(out type, out file);
            // site\PK5 was never created, so no database is found. Both outputs come back null,
            // and no exception is thrown.
            Assert.Null(type);
            Assert.Null(file);
            Directory.Delete(root, true);
        }

        // Under terminal services the PK database is shared from the versioned PK folder when the setting shares it
        // and the version reaches its minimum; otherwise each session takes its own copy under the terminal server's
        // database folder, also versioned.
        [Fact]
        public void UnderTerminalServicesTheConfiguratorFindsTheSharedOrThePerSessionPKDatabase()
        {
            string root = Path.Combine(Path.GetTempPath(), "h059ts" + System.Guid.NewGuid().ToString("N"));
            string site = root + "\\Site1";
            Directory.CreateDirectory(Path.Combine(root, "Site1", "PK7"));
            File.WriteAllText(Path.Combine(root, "Site1", "PK7", GeneralConstants.PK_SQLITE_DATABASE_NAME), "");
            var appConfig = new ParadigmPlusAppConfig((string)null)
            {
                UseSharedAppFolderForTerminalServices = true,
                SharedDatabasesForTerminalServices = SharedDatabasesForTerminalServices.PK,
                TerminalServicesSharedPKDatabaseMinimumPKVersion = 5,
                TerminalServerDatabaseDirectory = root + "\\TS"
            };
            // This static switch makes the paths behave as in a terminal session. It is reset in
            // finally so later tests don't run as if in one.
            TerminalServer.ForceTerminalSessionForTesting = true;
            try
            {
                var shared = new ConfiguratorFilePaths(appConfig, 7, site, "Site1", null);
                // The setting shares PK, and version 7 reaches the minimum of 5. So the database
                // folder stays the versioned PK folder of the site.
                Assert.Equal(site + "\\PK7", shared.MainPKDatabaseFolder);
                shared.GetMainPKDatabaseFile(out DataProviderType? type, out string file);
                Assert.Equal(DataProviderType.SQLite, type);
                Assert.True(File.Exists(file));

                // With the minimum raised to 8, version 7 falls below it. The database folder
                // moves under TerminalServerDatabaseDirectory as TS\Site1\PK7, while the dll
                // folder stays in the site.
                appConfig.TerminalServicesSharedPKDatabaseMinimumPKVersion = 8;
                var perSession = new ConfiguratorFilePaths(appConfig, 7, site, "Site1", null);
                Assert.Equal(root + "\\TS\\Site1\\PK7", perSession.MainPKDatabaseFolder);
                Assert.Equal(site + "\\PK7", perSession.MainPKDllFolder);
            }
            finally
            {
                TerminalServer.ForceTerminalSessionForTesting = false;
                Directory.Delete(root, true);
            }
        }
    }
}
