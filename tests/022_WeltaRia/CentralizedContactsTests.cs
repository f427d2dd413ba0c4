/*
 * Saves a centralized contacts configuration to a fresh temporary folder, loads it again through a
 * second instance and asks CentralizedContacts to create the data access named by the stored
 * assembly and class names. The class name is stored in lower case, and the test still expects a
 * LocalDataAccessSQL back.
 */
using System;
using System.IO;
using Xunit;
using WeltaRia.CentralizedContacts;

namespace Suite.Tests
{
    public class CentralizedContactsTests
    {
        [Fact]
        public void TheSavedSettingsNameTheDataAccessThatIsCreatedForThem()
        {
            // A GUID-named folder keeps each run's saved configuration apart from other runs.
            string dir = Path.Combine(Path.GetTempPath(), "cc" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            var config = new CentralizedContactsConfiguration(dir);
            config.DataAccessAssembly = "CentralizedContacts";
            config.DataAccessClass = "weltaria.centralizedcontacts.localdataaccesssql";
            var header = new ConfigurationHeader { Name = "Server" };
            header.ConfigurationData.Add(new ConfigurationData { Name = "Database", Value = "Contacts" });
            config.ConfigurationHeaderList.Add(header);
            config.SaveConfig();

            // A new instance on the same folder sees only what SaveConfig wrote, so the checks
            // below cover the saved file and not the object built above.
            var loaded = new CentralizedContactsConfiguration(dir);
            IDataAccess dataAccess = CentralizedContacts.CreateCCDataAccess(loaded.DataAccessAssembly, loaded.DataAccessClass, loaded, null);

            Assert.IsType<LocalDataAccessSQL>(dataAccess);
            Assert.Equal("Contacts", loaded.ConfigurationHeaderList["Server"].ConfigurationData[0].Value);
            // An unknown class name is expected to raise ApplicationException instead of returning
            // null.
            Assert.Throws<ApplicationException>(() => CentralizedContacts.CreateCCDataAccess("CentralizedContacts", "NoSuchClass", loaded, null));
            Directory.Delete(dir, true);
        }
    }
}
