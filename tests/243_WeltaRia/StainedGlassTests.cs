/*
 * Checks how the stained glass helper picks a part's display unit from the SG_Dimension table and
 * formats a size in that unit. WithStainedGlassData builds a throwaway SQLite database in a new
 * temp folder and runs the caller's inserts. It then initializes a LocalDataAccess on that file
 * and installs it as the helper's static oDA before running the test body. The helper's shared
 * state is cleared before and after each body, and every test must run inside this wrapper because
 * the helper reads only through that static.
 */
using System;
using System.Collections;
using System.Data.SQLite;
using System.IO;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.DEC;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class StainedGlassTests
    {
        /// <summary>
        /// The stained glass configurator's data: a product database whose SG_Dimension table names the display unit of each
        /// kind of part, opened through LocalDataAccess as the configurator opens it.
        /// </summary>
        internal static void WithStainedGlassData(string[] sql, Action test)
        {
            // A new Guid folder on each call keeps repeated or parallel runs from sharing one
            // database file.
            string folder = Path.Combine(Path.GetTempPath(), "weltaria-sg-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, "ParadigmPlus.db3");
            using (var conn = new SQLiteConnection("Data Source=" + path))
            {
                conn.Open();
                // The table starts empty, so the caller's statements are the only rows and a test
                // decides exactly which kinds have a display unit.
                new SQLiteCommand("CREATE TABLE SG_Dimension (ID int, Dimension text, DimensionValue text)", conn).ExecuteNonQuery();
                foreach (string statement in sql)
                    new SQLiteCommand(statement, conn).ExecuteNonQuery();
            }
            var da = new LocalDataAccess();
            try
            {
                da.WorkingPath = folder;
                // Besides the database path, this passes the DB-driven data method, imperial
                // measurement types and today's dates; most other arguments are null, empty or
                // one.
                da.Initialize(path, null, null, null, null, null, null, null, PKDataMethods.DBDriven, new ParadigmPlusAppConfig((string)null), 1,
                    new Hashtable(), DateTime.Today, DateTime.Today, false, null, null, 1, ManufacturerMeasurementTypes.Imperial,
                    ManufacturerMeasurementTypes.Imperial, "", null, null, null, null, null, null, DateTime.Today, null, null, null, WebConfiguratorContext.None);
                SGHelper.Clear();
                SGHelper.oDA = da;
                test();
            }
            finally
            {
                // The helper is cleared before the access is disposed, so it no longer holds an
                // access whose connection is closed.
                SGHelper.Clear();
                da.Dispose();
                // Pooled SQLite connections can keep the file open; clearing the pools lets
                // Directory.Delete remove the folder.
                SQLiteConnection.ClearAllPools();
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void PartSizesAreShownInTheDisplayUnitTheDatabaseGivesTheirKind()
        {
            WithStainedGlassData(new[] { "INSERT INTO SG_Dimension VALUES (1, 'SpacerDisplayUnit', '2')" }, () =>
            {
                // Inch is the fallback unit; the SpacerDisplayUnit row stores '2', and the test
                // expects that to come back as Unit.Meter.
                SGHelper.Unit unit = SGHelper.GetDisplayUnit(new Spacer(), SGHelper.Unit.Inch);

                Assert.Equal(SGHelper.Unit.Meter, unit);
                // 100 inches is 2.54 m; the expected text is built with the same "0.000" format so
                // the current culture's decimal separator matches.
                Assert.Equal((2.54).ToString("0.000") + " m", SGHelper.Text(100f, unit));
            });
        }

        [Fact]
        public void AKindWithoutADisplayUnitKeepsInches()
        {
            WithStainedGlassData(new[] { "INSERT INTO SG_Dimension VALUES (1, 'CamingDisplayUnit', '1')" }, () =>
            {
                // Only a Caming row exists, so the Spacer lookup finds nothing and the Inch
                // fallback passed in is returned.
                Assert.Equal(SGHelper.Unit.Inch, SGHelper.GetDisplayUnit(new Spacer(), SGHelper.Unit.Inch));
            });
        }
    }
}
