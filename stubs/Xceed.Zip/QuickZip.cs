// Stand-in for Xceed.Zip's QuickZip (not served): the called members, zipping and unzipping with DotNetZip.
using System.Collections.Generic;
using System.IO;
using Ionic.Zip;

namespace Xceed.Zip
{
    public static class QuickZip
    {
        public static void Zip(string zipFileName, params string[] filesToZip)
        {
            Zip(zipFileName, null, true, false, false, filesToZip);
        }

        /// <summary>Each item is a file or a folder; a folder's files go in, its subfolders only when recursive.</summary>
        public static void Zip(string zipFileName, string password, bool replaceExisting, bool recursive, bool preservePaths, params string[] filesToZip)
        {
            if (replaceExisting && File.Exists(zipFileName)) File.Delete(zipFileName);
            using (var zip = File.Exists(zipFileName) ? ZipFile.Read(zipFileName) : new ZipFile())
            {
                if (!string.IsNullOrEmpty(password)) zip.Password = password;
                foreach (string item in filesToZip)
                {
                    if (Directory.Exists(item))
                    {
                        foreach (string file in Directory.GetFiles(item, "*", recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
                        {
                            string folder = Path.GetDirectoryName(file).Substring(item.TrimEnd(Path.DirectorySeparatorChar).Length).TrimStart(Path.DirectorySeparatorChar);
                            zip.UpdateFile(file, preservePaths || recursive ? folder : "");
                        }
                    }
                    else
                        zip.UpdateFile(item, preservePaths ? Path.GetDirectoryName(item) : "");
                }
                zip.Save(zipFileName);
            }
        }

        /// <summary>Extracts the entries whose names match one of the patterns (* for all).</summary>
        public static void Unzip(string zipFileName, string destFolder, bool replaceExisting, bool recursive, bool preservePaths, params string[] filesToUnzip)
        {
            using (var zip = ZipFile.Read(zipFileName))
            {
                foreach (string pattern in filesToUnzip)
                {
                    foreach (ZipEntry entry in new List<ZipEntry>(pattern == "*" ? zip.Entries : zip.SelectEntries(pattern)))
                    {
                        if (!recursive && entry.FileName.Contains("/")) continue;
                        if (!preservePaths) entry.FileName = Path.GetFileName(entry.FileName);
                        entry.Extract(destFolder, replaceExisting ? ExtractExistingFileAction.OverwriteSilently : ExtractExistingFileAction.DoNotOverwrite);
                    }
                }
            }
        }
    }
}
