/*
 * Checks that ZipFileList keeps source paths in the order they were added. Each archive is named
 * after its source file, placed in the folder given to the constructor, and suffixed .zip or .gz
 * by zip type.
 */
using Xunit;
using ZALDETIA.FileCompressor;

namespace Suite.Tests
{
    public class ZipFileListTests
    {
        [Fact]
        public void ZipFileListNamesEachArchiveInItsDestinationByZipType()
        {
            var list = new ZipFileList("out");
            var mfi = new ManifestFileInfo { HashCode = "abc", ChunkCount = 2 };
            list.AddZipFile("in/a.txt", mfi, ZipTypes.Zip);
            // The GZip entry is added with no manifest info, and the entry returned is checked
            // directly.
            ZipFile gz = list.AddZipFile("in/b.mdb", null, ZipTypes.GZip);

            Assert.Equal(new[] { "in/a.txt", "in/b.mdb" }, list.GetSourceFileArray());
            Assert.Equal("out\\a.txt.zip", list[0].DestFile);
            Assert.Same(mfi, list[0].FileInfo);
            Assert.Equal("out\\b.mdb.gz", gz.DestFile);
            Assert.Equal("b.mdb.gz", gz.ZipFileName);
        }
    }
}
