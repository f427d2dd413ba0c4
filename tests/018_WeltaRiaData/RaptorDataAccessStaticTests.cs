/*
 * Checks attribute lookup in a RaptorDB string store. The test writes a schema version and one key
 * that holds date-stamped values, then reopens the store and reads values by date. The key's parts
 * are stored in the order G, a, b, c, while LookupAttribute takes them as a, b, c, G.
 */
using System;
using System.IO;
using RaptorDB;
using WeltaRia;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class RaptorDataAccessStaticTests
    {
        [Fact]
        public void AttributeLookupReadsTheValueInEffectOnTheDate()
        {
            // The GUID folder gives each run a fresh store.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "AttributeDB");
            var values = new AttributeDataList();
            values.AddNew("new", new DateTime(2024, 1, 1));   // newest first, as the store keeps them
            values.AddNew("old", new DateTime(2020, 1, 1));
            using (var db = new RaptorDBString32(path, false, false, false))
            {
                // The stored "Version1" is read back below as TrimTrailingSpaces.
                db.Set("FENMERO_RAPTOR_ATTRIBUTE_SCHEMA_VERSION", "Version1");
                db.Set("G\u001Da\u001Db\u001Dc", values.GetBinarySerialization());
            }

            // The store is reopened after the writer is disposed, so the lookups read what was
            // written to it.
            using (var db = new RaptorDBString32(path, false, true))
            {
                var version = RaptorDataAccessStatic.GetSchemaVersion(db);
                Assert.Equal(RaptorDBAttributeSchemaVersion.TrimTrailingSpaces, version);
                // from Version1 on, trailing spaces of the keys are trimmed
                Assert.Equal("old", RaptorDataAccessStatic.LookupAttribute(db, version, "a ", "b", "c", "G", new DateTime(2022, 6, 1)));
                // On a date after 2024 the newest value applies.
                Assert.Equal("new", RaptorDataAccessStatic.LookupAttribute(db, version, "a", "b", "c", "G", new DateTime(2025, 6, 1)));
                // A key that is not there gives an empty string, not null.
                Assert.Equal(string.Empty, RaptorDataAccessStatic.LookupAttribute(db, version, "x", "b", "c", "G", DateTime.Now));
            }
        }
    }
}
