// TranslationHelper, used by clsNameValueVisible.DisplayName (which shows the raw name when this gives an empty
// string), the Translator (which loads the price-mod translations into it), the local data access (which loads the
// discount translations), and the loading splash and the image converters (which look for an image of the user's
// language beside the program).
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public static class TranslationHelper
    {
        private static readonly Dictionary<string, string> m_dPriceModsTranslations = new Dictionary<string, string>();
        private static readonly Dictionary<string, string> m_dDiscountsTranslations = new Dictionary<string, string>();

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

        public static void AddDiscountsTranslation(int lcid, string discountName, string translatedName)
        {
            lock (m_dDiscountsTranslations)
                m_dDiscountsTranslations[lcid + "|" + discountName] = translatedName;
        }

        public static bool HasDiscountsTranslations()
        {
            lock (m_dDiscountsTranslations)
                return m_dDiscountsTranslations.Count > 0;
        }

        /// <summary>
        /// The price mod's translation, else the discount's of that name; empty when there is none.
        /// </summary>
        public static string TranslateName(int lcid, string name)
        {
            string translatedName;
            lock (m_dPriceModsTranslations)
                if (m_dPriceModsTranslations.TryGetValue(lcid + "|" + name, out translatedName))
                    return translatedName;
            lock (m_dDiscountsTranslations)
                return m_dDiscountsTranslations.TryGetValue(lcid + "|" + name, out translatedName) ? translatedName : string.Empty;
        }

        /// <summary>
        /// Where an image of the current culture's language stands below the program's folder, with a leading separator.
        /// </summary>
        public static string GetTranslatedImagePath(string fileName)
        {
            return GetTranslatedImagePath(fileName, CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Where an image of that culture's language stands below the program's folder, with a leading separator:
        /// \Images\de-DE\file.gif; for U.S. English (1033), the images themselves: \Images\file.gif.
        /// </summary>
        public static string GetTranslatedImagePath(string fileName, CultureInfo culture)
        {
            string languageFolder = culture == null || culture.LCID == 1033 ? string.Empty : culture.Name + "\\";
            return "\\Images\\" + languageFolder + fileName;
        }
    }
}
