// Stand-in for the long-path classes of Microsoft.Experimental.IO (not served by NuGet): only the members 060_FileUtilities calls.
using System.IO;

namespace Microsoft.Experimental.IO
{
    public static class LongPathFile
    {
        public static bool Exists(string path) { return File.Exists(path); }
        public static void Copy(string sourcePath, string destinationPath, bool overwrite) { File.Copy(sourcePath, destinationPath, overwrite); }
        public static void Move(string sourcePath, string destinationPath) { File.Move(sourcePath, destinationPath); }
        public static void Delete(string path) { File.Delete(path); }
    }

    public static class LongPathDirectory
    {
        public static void Create(string path) { Directory.CreateDirectory(path); }
    }
}
