using System.Diagnostics;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>What the local and the server manifests both record of a file.</summary>
    public static class AutoloaderManifestGeneratorShared
    {
        /// <summary>The file version of an executable or library, empty when it has none.</summary>
        public static string GetFileVersion(FileInfo file)
        {
            return FileVersionInfo.GetVersionInfo(file.FullName).FileVersion ?? string.Empty;
        }
    }
}
