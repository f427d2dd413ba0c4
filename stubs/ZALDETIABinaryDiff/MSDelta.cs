// Stand-in for ZALDETIABinaryDiff.MSDelta (Windows' delta compression API, not to be had): applies no patch and reports it.
namespace ZALDETIABinaryDiff
{
    public class MSDelta
    {
        /// <summary>The error of the last call: ERROR_NOT_SUPPORTED (50).</summary>
        public int ErrorNumber { get; private set; }

        public bool ApplyPatch(string sourceFile, string patchFile, string targetFile)
        {
            ErrorNumber = 50;
            return false;
        }
    }
}
