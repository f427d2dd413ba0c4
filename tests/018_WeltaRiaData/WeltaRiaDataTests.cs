using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using WeltaRia;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using Xunit;

namespace Suite.Tests
{
    public class WeltaRiaDataTests
    {
        /// <summary>
        /// Makes a product database file with the given tables in a brand folder of its own, opens it through
        /// LocalDataAccess as the configurator does (working path first, then Initialize) and runs the test on it.
        /// </summary>
        private static void WithLocalDatabase(int brandID, string[] sql, Action<LocalDataAccess> test)
        {
            string folder = Path.Combine(Path.GetTempPath(), "weltaria-data-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, "ParadigmPlus.db3");
            using (var conn = new SQLiteConnection("Data Source=" + path))
            {
                conn.Open();
                foreach (string statement in sql)
                {
                    new SQLiteCommand(statement, conn).ExecuteNonQuery();
                }
            }
            var da = new LocalDataAccess();
            try
            {
                da.WorkingPath = folder;
                da.Initialize(path, null, null, null, null, null, null, null, PKDataMethods.DBDriven, new ParadigmPlusAppConfig((string)null), brandID,
                    new Hashtable(), DateTime.Today, DateTime.Today, false, null, null, brandID, ManufacturerMeasurementTypes.Imperial,
                    ManufacturerMeasurementTypes.Imperial, "", null, null, null, null, null, null, DateTime.Today, null, null, null, WebConfiguratorContext.None);
                test(da);
            }
            finally
            {
                da.Dispose();
                SQLiteConnection.ClearAllPools();
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void WindowSetsOfATreeNodeAreLoadedFromTheLocalDatabaseInTheirOrder()
        {
            WithLocalDatabase(71, new[] {
                "CREATE TABLE WindowSets (WindowSetID int, TreeID int, Name text, DispName text, fldOrder int, Icon blob)",
                "INSERT INTO WindowSets VALUES (11, 5, 'DH', 'Double Hung', 2, NULL)",
                "INSERT INTO WindowSets VALUES (12, 5, 'CA', 'Casement', 1, NULL)",
                "INSERT INTO WindowSets VALUES (13, 6, 'SL', 'Slider', 1, NULL)" }, da =>
            {
                WindowSetImagesList sets = da.GetWindowSetImages(5);
                Assert.Equal(new[] { "Casement", "Double Hung" }, sets.Select(s => s.Name));
                Assert.Equal(new[] { 12, 11 }, sets.Select(s => s.WindowSetID));
                Assert.All(sets, s => Assert.Equal(71, s.BrandID));
            });
        }

        [Fact]
        public void QuickCodeIsTakenFromTheStandardsBeforeTheQuickCodeTable()
        {
            Guid standard = Guid.NewGuid(), quickCode = Guid.NewGuid();
            WithLocalDatabase(72, new[] {
                "CREATE TABLE WindowsetStandards (StandardID guid, QuickCode text, WSID int)",
                "CREATE TABLE WindowsetStandards2 (StandardID guid, QuickCode text, WSID int, Height real, Width real, NumberWide int)",
                "CREATE TABLE QuickCode (ID guid, Code text, StopAtLayout int, WindowSetID int, NumberWide int)",
                "CREATE TABLE FullyConfiguredQuickCodes (ID guid, QuickCode text)",
                "INSERT INTO WindowsetStandards VALUES ('" + standard + "', 'EW1', 11)",
                "INSERT INTO QuickCode VALUES ('" + Guid.NewGuid() + "', 'EW1', 0, 11, 1)",
                "INSERT INTO QuickCode VALUES ('" + quickCode + "', 'EW2', 1, 12, 2)" }, da =>
            {
                QuickCode first = da.GetQuickCode("EW1"), second = da.GetQuickCode("EW2");
                Assert.Equal(new object[] { QuickCodeTypes.WindowsetXML, standard, 11, 72 }, new object[] { first.QuickCodeType, first.ID, first.WSID, first.BrandID });
                Assert.Equal(new object[] { QuickCodeTypes.Normal, quickCode, 12, true, 2 },
                    new object[] { second.QuickCodeType, second.ID, second.WSID, second.StopAtLayout, second.NumberWide });
                Assert.Null(da.GetQuickCode("NONE"));
            });
        }

        [Fact]
        public void AllQuickCodesOfADatabaseWithoutTheSecondStandardsTableAreListed()
        {
            WithLocalDatabase(76, new[] {
                "CREATE TABLE QuickCode (ID guid, Code text, StopAtLayout int, WindowSetID int, NumberWide int)",
                "INSERT INTO QuickCode VALUES ('" + Guid.NewGuid() + "', 'EW2', 1, 12, 2)" }, da =>
            {
                Assert.Equal(new[] { "EW2" }, da.GetAllQuickCodes().Cast<QuickCode>().Select(q => q.Code));
            });
        }

        [Fact]
        public void TheNomenclatureEditionInForceBeforeTheEffectiveDateIsTakenOnTheDayANewOneBegins()
        {
            WithLocalDatabase(78, new[] {
                "CREATE TABLE Nomenclatures (ID int, BackendName text, WindowSetID int)",
                "CREATE TABLE NomenclatureVersions (NomenclatureID int, BackendName text, DisplayName text, EffectiveFrom datetime)",
                "CREATE TABLE WindowSets (WindowSetID int, DISPNAME text)",
                "INSERT INTO Nomenclatures VALUES (1, 'N', NULL)",
                "INSERT INTO NomenclatureVersions VALUES (1, 'old', 'Old', '2000-01-01 00:00:00')",
                "INSERT INTO NomenclatureVersions VALUES (1, 'previous', 'Previous', '" + DateTime.Today.AddDays(-1).ToString("yyyy-MM-dd HH:mm:ss") + "')",
                "INSERT INTO NomenclatureVersions VALUES (1, 'new', 'New', '" + DateTime.Today.ToString("yyyy-MM-dd HH:mm:ss") + "')" }, da =>
            {
                Assert.Equal(new[] { "previous" }, da.GetEffectiveNomenclatureVersions().Select(v => v.VersionBackendName));
            });
        }

        [Fact]
        public void SeriesWithANullOrNumericActiveFlagAreListed()
        {
            WithLocalDatabase(73, new[] {
                "CREATE TABLE Templates (ID int, DisplayName text, BackEndName text, Active, Type int)",
                "CREATE TABLE Windowsets (WindowSetID int, SeriesID int, Name text, ObjectTypeID int)",
                "INSERT INTO Templates VALUES (1, 'Classic', 'CL', NULL, 1)",
                "INSERT INTO Templates VALUES (2, 'Premium', 'PR', 1, 1)",
                "INSERT INTO Windowsets VALUES (11, 1, 'DH', 0)",
                "INSERT INTO Windowsets VALUES (12, 2, 'CA', NULL)" }, da =>
            {
                SeriesWindowSetInfoList series = da.GetSeries();
                Assert.Equal(new[] { "Classic:False:11", "Premium:True:12" },
                    series.Select(s => s.sSeriesDisplayName + ":" + s.bActiveSeries + ":" + s.iWindowSetID).OrderBy(s => s));
            });
        }

        [Fact]
        public void StandardsOfADatabaseWithoutTheirVisibilityColumnAreListedVisible()
        {
            WithLocalDatabase(74, new[] {
                "CREATE TABLE WindowsetStandards (StandardID guid, Width real, Height real, Name text, HashValue int, WSID int)",
                "INSERT INTO WindowsetStandards VALUES ('" + Guid.NewGuid() + "', 24, 36, '2436', 7, 11)",
                "INSERT INTO WindowsetStandards VALUES ('" + Guid.NewGuid() + "', 30, 48, '3048', 8, 11)" }, da =>
            {
                StandardList standards = (StandardList)da.GetAllWindowSetStandards(11, null);
                Assert.Equal(new[] { "2436", "3048" }, standards.Cast<Standard>().Select(s => s.Name));
                Assert.All(standards.Cast<Standard>(), s => Assert.True(s.Visible));
            });
        }

        [Fact]
        public void AGlassDefinitionOfTwoRequestedAnswersIsFoundUnderBothWithItsAnswersAndImages()
        {
            Guid question = Guid.NewGuid(), clear = Guid.NewGuid(), frosted = Guid.NewGuid();
            WithLocalDatabase(75, new[] {
                "CREATE TABLE DBSchema (SchemaVersion int)",
                "INSERT INTO DBSchema VALUES (39)",
                "CREATE TABLE EntryDoorGlassDefinitions (ID int, Name text, GroupID int)",
                "CREATE TABLE EntryDoorGlassDefinitionToAnswer (GlassDefinitionID int, QuestionID guid, AnswerID guid)",
                "CREATE TABLE EntryDoorGlassDefinitionToImage (GlassDefinitionID int, Height real, ImageFileName text, ImageIndex int, Width real)",
                "INSERT INTO EntryDoorGlassDefinitions VALUES (5, 'Oval', 0)",
                "INSERT INTO EntryDoorGlassDefinitionToAnswer VALUES (5, '" + question + "', '" + clear + "')",
                "INSERT INTO EntryDoorGlassDefinitionToAnswer VALUES (5, '" + question + "', '" + frosted + "')",
                "INSERT INTO EntryDoorGlassDefinitionToImage VALUES (5, 20, 'oval.png', 1, 10)" }, da =>
            {
                EntryDoorGlassDefinitionList found = da.GetEntryDoorGlassDefinitions(question, new List<Guid> { clear, frosted }, 0);
                Assert.Equal(new[] { "Oval", "Oval" }, found.Select(d => d.Name));
                Assert.All(found, d => Assert.Equal(new[] { clear, frosted }.OrderBy(g => g), d.QuestionsAnswers.Select(qa => qa.AnswerID).OrderBy(g => g)));
                Assert.All(found, d => Assert.Equal("oval.png", d.Images.Single().ImageFileName));
            });
        }
    }
}
