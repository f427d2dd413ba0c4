// Progress: the login's steps in 205 and 057 report what they do to the progress display they are handed, which may be
// none.
namespace ZALDETIA.CommonLibrary
{
    public static class Progress
    {
        /// <summary>Shows the text on the progress display, if there is one that takes text.</summary>
        public static void SetText(IASIProgressCallback2 progress, string text)
        {
            IASIProgressCallback callback = progress as IASIProgressCallback;
            if (callback != null)
            {
                callback.SetText(text);
            }
        }
    }
}
