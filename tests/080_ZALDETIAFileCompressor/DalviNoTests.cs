/*
 * Zips a temp folder holding one text file through DalviNo.Zip, with the temp folder as the
 * destination. The plain .zip must not remain, and the .zip.b64 beside the folder must decode from
 * base64 into an archive whose log.txt holds the text written.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.FileCompressor;

namespace Suite.Tests
{
    public class DalviNoTests
    {
        // The support files are sent as <folder>.zip.b64: the folder zipped, then base64-encoded.
        [Fact]
        public void ZipWritesTheFolderAsABase64EncodedArchive()
        {
            string folder = Path.Combine(Path.GetTempPath(), "support" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "log.txt"), "quote 1001 saved");
            try
            {
                // The results array is passed by ref with four slots. Only the first slot is
                // checked, and it must be 1 for the one folder zipped.
                int[] results = new int[4];
                new DalviNo(Path.GetTempPath(), null).Zip(new[] { folder }, Path.GetTempPath(), Source.Support, true, false, ref results);

                Assert.Equal(1, results[0]);
                Assert.False(File.Exists(folder + ".zip"));
                byte[] zip = Convert.FromBase64String(File.ReadAllText(folder + ".zip.b64"));
                using (var archive = Ionic.Zip.ZipFile.Read(new MemoryStream(zip)))
                using (var text = new StreamReader(archive["log.txt"].OpenReader()))
                    Assert.Equal("quote 1001 saved", text.ReadToEnd());
            }
            finally
            {
                Directory.Delete(folder, true);
                // The .zip.b64 sits beside the folder, not inside it, so deleting the folder does
                // not remove it.
                File.Delete(folder + ".zip.b64");
            }
        }
    }
}
