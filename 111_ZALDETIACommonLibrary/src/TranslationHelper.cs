// TranslationHelper: missing from the first commit; written from its callers (clsNameValueVisible.DisplayName, which
// shows the raw name when this gives an empty string; the Translator, which loads the price-mod translations into it).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public static class TranslationHelper
    {
        private static readonly Dictionary<string, string> m_dPriceModsTranslations = new Dictionary<string, string>();

        public static void AddPriceModsTranslation(int lcid, string originalName, string translatedName)
        {
            lock (m_dPriceModsTranslations)
                m_dPriceModsTranslations[lcid + "|" + originalName] = translatedName;
        }

        public static bool HasPriceModsTranslations()
        {
            lock (m_dPriceModsTranslations)
                return m_dPriceModsTranslations.Count > 0;
        }

        public static string TranslateName(int lcid, string name)
        {
            string translatedName;
            lock (m_dPriceModsTranslations)
                return m_dPriceModsTranslations.TryGetValue(lcid + "|" + name, out translatedName) ? translatedName : string.Empty;
        }
    }
}
