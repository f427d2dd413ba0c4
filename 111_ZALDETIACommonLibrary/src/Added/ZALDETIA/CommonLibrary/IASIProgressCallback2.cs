// IASIProgressCallback2: missing from the first commit; written from its callers. The progress display handed to a
// login's worker steps (the splash's threaded dialog, which 171 casts it back to); no caller calls a member on it.
namespace ZALDETIA.CommonLibrary
{
    public interface IASIProgressCallback2
    {
    }
}
