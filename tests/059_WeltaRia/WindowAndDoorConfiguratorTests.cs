using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using Xunit;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary.Brands;

namespace Suite.Tests
{
    public class WindowAndDoorConfiguratorTests
    {
        // An installation of the window and door configurator where its settings entry puts it (Configurators\PP\PP1, PK
        // version 1, beside the program's programming points), from the build, with a product database the test writes.
        private sealed class Installation : IDisposable
        {
            public string Root { get; } = Path.Combine(Path.GetTempPath(), "wdc" + Guid.NewGuid().ToString("N"));
            public string PK { get { return Path.Combine(Root, "Configurators", "PP", "PP1", "PK1"); } }

            public Installation(params string[] productSql)
            {
                DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (!Directory.Exists(Path.Combine(dir.FullName, "bin", "Configurators", "PP", "PP1")))
                    dir = dir.Parent;
                Copy(Path.Combine(dir.FullName, "bin", "Configurators"), Path.Combine(Root, "Configurators"));
                File.Copy(Path.Combine(dir.FullName, "bin", "ProgrammingPoints.dll"), Path.Combine(Root, "ProgrammingPoints.dll"));
                using (var conn = new SQLiteConnection("Data Source=" + Path.Combine(PK, "ParadigmPlus.db3")))
                {
                    conn.Open();
                    foreach (string statement in productSql)
                        new SQLiteCommand(statement, conn).ExecuteNonQuery();
                }
            }

            private static void Copy(string from, string to)
            {
                Directory.CreateDirectory(to);
                foreach (string file in Directory.GetFiles(from))
                    File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
                foreach (string sub in Directory.GetDirectories(from))
                    Copy(sub, Path.Combine(to, Path.GetFileName(sub)));
            }

            public void Dispose()
            {
                SQLiteConnection.ClearAllPools();
                try { Directory.Delete(Root, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
            }
        }

        // The quote asks the window and door configurator for its brands: the configurator call loads it by its settings
        // entry (the local database's Configurators and Versions rows) into a domain of its own, where it reads the brands
        // of its product database and keeps the active ones the client has a PK version of and whose PK folder is
        // installed.
        [Fact]
        public void TheConfiguratorCallLoadsTheWindowAndDoorConfiguratorByItsEntry_WhichGivesTheActiveInstalledBrands()
        {
            using (var install = new Installation(
                "CREATE TABLE Brands (BrandID int, BrandStatus int, BackendName text, DisplayName text, DatabaseName text, BrandDescription text, IsTopLevel bit)",
                "INSERT INTO Brands VALUES (7, 1, 'TD', 'Test Doors', 'TestDoors', 'Doors', 1)",
                "INSERT INTO Brands VALUES (8, 2, 'OLD', 'Old Windows', 'OldWindows', 'No longer sold', 1)",
                "INSERT INTO Brands VALUES (9, 1, 'NEW', 'New Windows', 'NewWindows', 'Not installed', 1)",
                "INSERT INTO Brands VALUES (10, 1, 'TS', 'Test Skylights', 'TestSkylights', 'No PK version', 1)"))
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0002")))
            {
                foreach (string folder in new[] { "TD", "OLD", "TS" })
                    Directory.CreateDirectory(Path.Combine(install.PK, folder));
                settings.Call.CenterPointOverridePath = install.Root;
                settings.Version.BrandPKVersionInformation = new Dictionary<int, int> { { 0, 1 }, { 7, 1 }, { 8, 1 }, { 9, 1 } };

                BrandList brands = settings.Call.GetBrands(new BrandList(), false, true);

                Assert.Equal(new[] { "Test Doors" }, brands.Select(b => b.DisplayName));
                Assert.Equal(7, brands[0].BrandID);
            }
        }
    }
}
