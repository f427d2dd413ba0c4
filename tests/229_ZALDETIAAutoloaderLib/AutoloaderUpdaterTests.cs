using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using Xunit;
using ZALDETIA.AutoloaderUpdater;

namespace Suite.Tests
{
    public class AutoloaderUpdaterTests
    {
        private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;

        // The copy step of an update, on an updater whose download filled the temporary folder.
        private static bool CopyFilesToDestination(string appDir, string tempDir, params string[] files)
        {
            var updater = (AutoloaderUpdater)FormatterServices.GetUninitializedObject(typeof(AutoloaderUpdater));
            typeof(AutoloaderUpdater).GetField("ApplicationDirectory", Any).SetValue(updater, appDir);
            typeof(AutoloaderUpdater).GetField("TempDirectory", Any).SetValue(updater, tempDir);
            typeof(AutoloaderUpdater).GetField("m_AutloaderFiles", Any).SetValue(updater, new List<string>(files));
            return (bool)typeof(AutoloaderUpdater).GetMethod("CopyFilesToDestination", Any).Invoke(updater, null);
        }

        private static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void CopyPutsEachDownloadedFileOverTheInstalledOneCreatingFolders()
        {
            string app = NewFolder(), temp = NewFolder();
            Directory.CreateDirectory(Path.Combine(temp, "sub"));
            File.WriteAllText(Path.Combine(temp, "sub", "a.txt"), "new");
            File.WriteAllText(Path.Combine(temp, "b.txt"), "new b");
            File.WriteAllText(Path.Combine(app, "b.txt"), "old b");
            File.SetAttributes(Path.Combine(app, "b.txt"), FileAttributes.ReadOnly);

            Assert.True(CopyFilesToDestination(app, temp, "sub" + Path.DirectorySeparatorChar + "a.txt", "b.txt"));
            Assert.Equal("new", File.ReadAllText(Path.Combine(app, "sub", "a.txt")));
            Assert.Equal("new b", File.ReadAllText(Path.Combine(app, "b.txt")));
        }

        [Fact]
        public void CopyFailsWhenADownloadedFileIsMissing()
        {
            Assert.False(CopyFilesToDestination(NewFolder(), NewFolder(), "missing.dll"));
        }

        [Fact]
        public void AMissingArgumentIsPassedOnAsAnEmptyQuotedOneSoTheOthersKeepTheirPlaces()
        {
            MethodInfo valid = typeof(AutoloaderUpdater).GetMethod("MakeArgumentStringValid", Any);
            Assert.Equal("\"\"", valid.Invoke(null, new object[] { "" }));
            Assert.Equal("\"\"", valid.Invoke(null, new object[] { null }));
            Assert.Equal("user", valid.Invoke(null, new object[] { "user" }));
        }
    }
}
