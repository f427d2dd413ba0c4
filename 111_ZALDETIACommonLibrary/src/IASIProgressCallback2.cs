// IASIProgressCallback2: the progress display handed to a login's worker steps (the splash's threaded dialog, which
// 171 casts it back to); the login thread reads Canceled.
namespace ZALDETIA.CommonLibrary
{
    public interface IASIProgressCallback2
    {
        bool Canceled { get; }
    }
}
