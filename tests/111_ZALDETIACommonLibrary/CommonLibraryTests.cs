using System;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class CommonLibraryTests
    {
        [Fact]
        public void TripleDesEncryptionRoundTripGivesBackTheText()
        {
            byte[] key = Encoding.ASCII.GetBytes("0123456789abcdefghijklmn");
            byte[] iv = Encoding.ASCII.GetBytes("12345678");
            byte[] secret = EncryptionTripleDES.EnCrypt("Quote 42 for dealer 7", key, iv);
            Assert.NotEqual(Encoding.ASCII.GetBytes("Quote 42 for dealer 7"), secret);
            Assert.Equal("Quote 42 for dealer 7", EncryptionTripleDES.DeCrypt(Convert.ToBase64String(secret), key, iv));
        }

        [Fact]
        public void DbFactoryOpensTheSqliteFileItCreated()
        {
            // DBFactory is internal to the library: its own calls are reached by name.
            Type f = typeof(SQLHelper).Assembly.GetType("ZALDETIA.LocalDataAccess.DBFactory", true);
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".db3");
            var type = (DataProviderType)f.GetMethod("GetDataProviderType", new[] { typeof(string) }).Invoke(null, new object[] { path });
            string cs = (string)f.GetMethod("GetConnectionString").Invoke(null, new object[] { type, path, null });
            MethodInfo connect = f.GetMethod("GetConnection", new[] { typeof(DataProviderType), typeof(string) });
            MethodInfo command = f.GetMethod("GetCommand", new[] { typeof(DataProviderType), typeof(string), typeof(IDbConnection) });
            try
            {
                using (var conn = (DbConnection)connect.Invoke(null, new object[] { type, cs }))
                {
                    conn.Open();
                    ((DbCommand)command.Invoke(null, new object[] { type, "CREATE TABLE Brands (BrandID int, DisplayName text)", conn })).ExecuteNonQuery();
                    ((DbCommand)command.Invoke(null, new object[] { type, "INSERT INTO Brands VALUES (3, 'Patio')", conn })).ExecuteNonQuery();
                }
                Assert.Equal(DataProviderType.SQLite, type);
                Assert.True(File.Exists(path));
                using (var conn = (DbConnection)connect.Invoke(null, new object[] { type, cs }))
                {
                    conn.Open();
                    var read = (DbCommand)command.Invoke(null, new object[] { type, "SELECT DisplayName FROM Brands WHERE BrandID = 3", conn });
                    Assert.Equal("Patio", read.ExecuteScalar());
                }
            }
            finally
            {
                System.Data.SQLite.SQLiteConnection.ClearAllPools();
                File.Delete(path);
            }
        }

        [Fact]
        public void PreferenceIsReadBackFromItsXml()
        {
            var saved = new ZALDETIA.CommonLibrary.Preferences.clsPreferences
            {
                Name = "Exterior Color", AnswerName = "Color", AnswerValue = "Bronze",
                GroupName = "Frame", HeaderName = "Options", BrandID = 4, BackendGroupName = "FRAME"
            };
            var loaded = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
            loaded.LoadSerialization(saved.GetSerialization());
            Assert.Equal(new object[] { "Exterior Color", "Color", "Bronze", "Frame", "Options", 4, "FRAME" },
                new object[] { loaded.Name, loaded.AnswerName, loaded.AnswerValue, loaded.GroupName, loaded.HeaderName, loaded.BrandID, loaded.BackendGroupName });
        }

        [Fact]
        public void TimedMessageBoxShowsAndAnswersWithItsTimedButton()
        {
            DialogResult result = ZALDETIATimedMessageBox.Show("Save the quote?", "Quote", MessageBoxButtons.YesNo, ZALDETIATimedButton.No, 1);
            Assert.Equal(DialogResult.No, result);
        }

        // The configurator's change tracking takes the workflows the user may run, each with its own tracker once (the
        // workflows are listed from the enum, whose members are its values, one name each).
        [Fact]
        public void ChangeTrackingTakesEachRequestedWorkflowOnce()
        {
            var changes = new UserConfigurationChangeManager();
            changes.InitializeTrackingWorkflows(UserConfigurationChangeWorkflows.GlobalChange | UserConfigurationChangeWorkflows.LineDefaults);

            changes.StartTracking(UserConfigurationChangeWorkflows.LineDefaults);

            Assert.True(changes.TrackingIsStarted(UserConfigurationChangeWorkflows.LineDefaults));
            Assert.False(changes.TrackingIsStarted(UserConfigurationChangeWorkflows.GlobalChange));
        }
    }
}
