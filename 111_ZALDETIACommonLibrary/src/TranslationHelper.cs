// TranslationHelper: missing from the first commit; written from its caller (clsNameValueVisible.DisplayName, which
// shows the raw name when this gives an empty string). The translations of names live in the Translator's tables,
// which this static call is not given, so it finds none.
namespace ZALDETIA.CommonLibrary
{
    public static class TranslationHelper
    {
        public static string TranslateName(int lcid, string name)
        {
            return string.Empty;
        }
    }
}
