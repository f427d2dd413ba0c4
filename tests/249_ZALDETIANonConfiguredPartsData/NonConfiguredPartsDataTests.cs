/*
 * Checks that the non-configured parts' LocalDataAccess throws FileNotFoundException when
 * initialized with a database path that does not exist; a Guid file name in the temp folder
 * ensures it is absent.
 */
using System;
using System.IO;
using ZALDETIA.CommonLibrary;
using ZALDETIA.NonConfiguredParts.Data;
using Xunit;

namespace Suite.Tests
{
    public class NonConfiguredPartsDataTests
    {
        [Fact]
        public void TheLocalCatalogueRefusesAPartsDatabaseThatIsNotThere()
        {
            IDataAccess data = new LocalDataAccess();
            string missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".mdb");

            Assert.Throws<FileNotFoundException>(() => data.Initialize(missing, new ZALDETIAArrayList(), null, DateTime.Today));
        }
    }
}
