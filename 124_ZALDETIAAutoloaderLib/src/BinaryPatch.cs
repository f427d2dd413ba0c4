// Stand-in for the binary patch engine of the new patch format (its format is not to be had): it applies no
// patch and says so, and the caller then takes the whole file.
namespace ZALDETIA.AutoloaderLib
{
    public class BinaryPatchResult
    {
        public bool Success { get; set; }
        public string ErrorMessage { get; set; }
    }

    public static class BinaryPatch
    {
        /// <summary>The patch data file inside a patch folder.</summary>
        public const string BinaryPatchFileName = "patch.bin";

        /// <summary>A patch of the new format is a folder that holds the patch data file.</summary>
        public static bool IsUsingNewPatchFormat(string patchPath)
        {
            return System.IO.File.Exists(System.IO.Path.Combine(patchPath, BinaryPatchFileName));
        }

        public static BinaryPatchResult ApplyPatch(string previousVersionFile, string newFile, string patchFile)
        {
            return new BinaryPatchResult { Success = false, ErrorMessage = "Binary patches are not supported here: " + patchFile };
        }
    }
}
