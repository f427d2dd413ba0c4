/*
 * Carries one read-only flag, LoadTouchQuoteForWindows, which only the constructor sets.
 */
namespace ZALDETIA.CommonLibrary
{
    public class SaveQuoteEventArgs
    {
        public SaveQuoteEventArgs(bool loadTouchQuoteForWindows)
        {
            LoadTouchQuoteForWindows = loadTouchQuoteForWindows;
        }

        public bool LoadTouchQuoteForWindows { get; private set; }
    }
}
