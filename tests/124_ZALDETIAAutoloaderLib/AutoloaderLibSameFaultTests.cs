/*
 * Tests manifest comparison and schema update reading in the autoloader library. One test feeds a
 * two-file remote manifest to the private CompareIndividualManifest by reflection and checks what
 * the second, attribute-less file gets. The other reads schema information from an updater file
 * path that does not exist.
 */
using System;
using System.Collections;
using System.IO;
using System.Reflection;
using Xunit;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Shared;

namespace Suite.Tests
{
    public class AutoloaderLibSameFaultTests
    {
        [Fact]
        public void AManifestFileWithoutSizeOrZipTypeTakesNoneFromTheFileBeforeIt()
        {
            string root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(root);
            try
            {
                // A fresh temp root with no installed files, so every manifest entry counts as
                // missing.
                AutoloaderLib lib = new AutoloaderLib(root);
                lib.AutoloaderFiles = new System.Collections.Generic.List<string>();
                clsApplication remote = new clsApplication();
                // The first file has size 100, chunk 3 and zip 2; the second has only a name and
                // version.
                remote.ManifestFile = "<ZALDETIAManifest zipped=\"true\"><files>"
                    + "<file name=\"\\first.dll\" version=\"h1\" filesize=\"100\" filechunk=\"3\" zip=\"2\" />"
                    + "<file name=\"\\second.dll\" version=\"h2\" />"
                    + "</files></ZALDETIAManifest>";

                // Neither file is on the machine, so both are returned as needing an update.
                object[] args = { "<ZALDETIAManifest />", remote, root, true, false, false, string.Empty,
                    AutoloaderSectionsThatCanFail.None, false, null, true };
                // The private method is found by name and invoked with the args array, which must
                // match its parameters in count and order or Invoke throws.
                ArrayList files = (ArrayList)typeof(AutoloaderLib)
                    .GetMethod("CompareIndividualManifest", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(lib, args);

                // Both files are returned in manifest order.
                Assert.Equal(2, files.Count);
                FileStruct second = (FileStruct)files[1];
                Assert.Equal("\\second.dll", second.FileName);
                // The second file gets Zip, size 0 and chunk 0 of its own, not the first file's 2,
                // 100 and 3.
                Assert.Equal(ZipTypes.Zip, second.ZipType);
                Assert.Equal(0, second.FileSize);
                Assert.Equal(0, second.FileChunk);
            }
            finally
            {
                Directory.Delete(root, true);
            }
        }

        [Fact]
        public void SchemaInformationFromAMissingUpdaterFileIsNoneRatherThanACrash()
        {
            // The random folder is never created, so the whole path is missing.
            string missing = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "DBSchemaUpdater.xml");
            bool read;

            // The read flag comes back false and the list null, with no exception.
            VersionsSetList versions = AutoloaderLib.GetCenterpointDatabaseSchemaUpdateInformation(out read, "Centerpoint.sdf", missing, null);

            Assert.False(read);
            Assert.Null(versions);
        }
    }
}
