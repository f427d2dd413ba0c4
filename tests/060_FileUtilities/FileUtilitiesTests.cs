/*
 * Exercises the file helpers, the long-path copier, the FTP filter and text-type rules, and an FTP
 * download against a host with no server. Each test works in its own temporary root, which the
 * constructor builds and Dispose removes, and it writes its inputs through Src.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using FileUtilities;
using Xunit;
using FU = FileUtilities.FileUtilities;

namespace Suite.Tests
{
    public class FileUtilitiesTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so the GUID suffix gives every test a
        /// separate folder.
        /// </summary>
        private readonly string root = Path.Combine(Path.GetTempPath(), "fu060-" + Guid.NewGuid().ToString("N"));

        public FileUtilitiesTests() { Directory.CreateDirectory(Path.Combine(root, "src", "sub")); }

        /// <summary>
        /// Cleanup goes through the code under test, and the recursive flag removes read-only files
        /// left by some tests as well as the root folder itself.
        /// </summary>
        public void Dispose() { if (Directory.Exists(root)) FU.DeleteFilesInDirectory(root, true); }

        /// <summary>
        /// The name may include a sub folder part, and the full path is returned so callers can
        /// change attributes on the file.
        /// </summary>
        private string Src(string name, string text)
        {
            string path = Path.Combine(root, "src", name);
            File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void CopyDirectory_CopiesTheTreeOverAReadOnlyTarget()
        {
            Src("a.txt", "new a");
            Src(Path.Combine("sub", "b.xml"), "b");
            string dst = Path.Combine(root, "dst");
            Directory.CreateDirectory(dst);
            File.WriteAllText(Path.Combine(dst, "a.txt"), "old a");
            // Marking the old target read-only checks that the copy still replaces it.
            File.SetAttributes(Path.Combine(dst, "a.txt"), FileAttributes.ReadOnly);

            FU.CopyDirectory(Path.Combine(root, "src"), dst);

            Assert.Equal("new a", File.ReadAllText(Path.Combine(dst, "a.txt")));
            Assert.Equal("b", File.ReadAllText(Path.Combine(dst, "sub", "b.xml")));
        }

        [Fact]
        public void DeleteFilesInDirectory_RemovesReadOnlyFilesAndTheFolder()
        {
            File.SetAttributes(Src(Path.Combine("sub", "r.txt"), "r"), FileAttributes.ReadOnly);

            FU.DeleteFilesInDirectory(Path.Combine(root, "src"), true);

            Assert.False(Directory.Exists(Path.Combine(root, "src")));
        }

        [Fact]
        public void CreateFileList_FindsMatchingFilesInEverySubfolder()
        {
            Src("a.txt", "a");
            Src("b.csv", "b");
            Src(Path.Combine("sub", "c.txt"), "c");
            var dirs = new List<string>();
            var files = new List<string>();

            FU.CreateFileList(Path.Combine(root, "src"), new[] { "*.txt" }, ref dirs, ref files);

            // Sorting removes any dependence on enumeration order. The csv file stays out because
            // only the txt pattern is given, and no folders are collected.
            files.Sort();
            Assert.Equal(new[] { Path.Combine(root, "src", "a.txt"), Path.Combine(root, "src", "sub", "c.txt") }, files);
            Assert.Empty(dirs);
        }

        [Fact]
        public void CopyFiles_LongPathCreatesTheTargetFoldersAndOverwrites()
        {
            string name = new string('n', 150) + ".txt";
            string source = Src(name, "long");
            // The project joins folders with a backslash (MONO_IOMAP maps it); the path passes MAX_PATH.
            string target = root + "\\" + new string('d', 120) + "\\" + name;
            FileCopy.CopyFiles(source, target, false);
            // Changing the source after the first copy means the second copy must overwrite the
            // existing long-path file to pass.
            File.WriteAllText(source, "again");

            FileCopy.CopyFiles(source, target, false);

            Assert.Equal("again", File.ReadAllText(Path.Combine(root, new string('d', 120), name)));
        }

        [Fact]
        public void FtpRules_FilterToRegexAndTextExtensions()
        {
            Assert.Null(SecureFTP.TranslateFilterToRegex("*"));
            string csv = SecureFTP.TranslateFilterToRegex("*.csv");
            Assert.Matches(csv, "orders.csv");
            // These two checks show that the pattern is anchored at the end and treats the dot
            // literally.
            Assert.DoesNotMatch(csv, "orders.csv.bak");
            Assert.DoesNotMatch(csv, "orders_csv");
            // Upper-case TXT still counts as text, so the extension check ignores case.
            Assert.False(FU.IsFileBinary("README.TXT"));
            Assert.True(FU.IsFileBinary("setup.zip"));
        }

        // A download whose ftp client run failed (here no client answers at all) is not reported as done.
        [Fact]
        public void WindowsFtp_FailedDownloadIsNotReportedAsDone()
        {
            string result = new WindowsFTP("127.0.0.1", "jdoe", "s3cret").DownloadFile("orders", Path.Combine(root, "in"), "a.csv", "a.csv");

            // The returned string is read as the failure text, so a null or empty one would mean
            // success.
            Assert.False(string.IsNullOrEmpty(result));
        }
    }
}
