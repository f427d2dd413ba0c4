// IReleaseScreens, used by 273's BeforeDisplayReleaseScreensFormInfo, the release screens form that implements it, and
// the main window that initializes it before showing it.
namespace ZALDETIA.CommonLibrary
{
    public interface IReleaseScreens
    {
        /// <summary>Loads what can be released; false when there is nothing to release.</summary>
        bool Initialize();
    }
}
