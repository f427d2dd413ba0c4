/*
 * Supplies the key and translation column names for each translation table, and lists every
 * translation table sorted by its converted display text. Column lookups compare the table against
 * LocalizationRequestTypes, so every other table gets empty lists. CultureComparer orders cultures
 * by their display names.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using ZALDETIA.CommonLibrary;
using System.Globalization;

namespace ZALDETIA.AdministrativeUI
{
    internal static class Translator
    {
        /// <summary>
        /// Only LocalizationRequestTypes yields a key column ("ID"); any other value returns an
        /// empty list rather than null.
        /// </summary>
        public static List<string> GetKeyColumnForTranslationTable(TranslationTables oCurrentTable)
        {
            List<string> oKeyColumns = new List<string>();
            if (oCurrentTable == TranslationTables.LocalizationRequestTypes)
            {
                oKeyColumns.Add("ID");
            }
            return oKeyColumns;

        }

        public static List<string> GetTranslationColumnsForTable(TranslationTables oCurrentTable)
        {
            List<string> oTranslationColumns = new List<string>();
            if (oCurrentTable == TranslationTables.LocalizationRequestTypes)
            {
                oTranslationColumns.Add("Description");
            }
            return oTranslationColumns;

        }

        public static List<TranslationTables> GetTranslationTables()
        {
            // Enum.GetValues returns values in numeric order, so the sort below replaces that
            // order with a text order.
            List<TranslationTables> oTranslationTables = new List<TranslationTables>((TranslationTables[])Enum.GetValues(typeof(TranslationTables)));
            oTranslationTables.Sort(CompareTranslationTablesByName);
            return oTranslationTables;
        }

        private static int CompareTranslationTablesByName(TranslationTables x, TranslationTables y)
        {
            // The enum's TypeConverter supplies the text being compared, and ToString is used when
            // no converter is returned.
            TypeConverter oTypeConverter = TypeDescriptor.GetConverter(typeof(TranslationTables));
            string xValue = oTypeConverter != null ? (string)oTypeConverter.ConvertTo(x, typeof(string)) : x.ToString();
            string yValue = oTypeConverter != null ? (string)oTypeConverter.ConvertTo(y, typeof(string)) : y.ToString();
            // string.CompareTo is culture-sensitive, so the resulting order can differ between UI
            // cultures.
            return xValue.CompareTo(yValue);
        }

    }

    class CultureComparer : IComparer<CultureInfo>
    {
        public int Compare(CultureInfo a, CultureInfo b)
        {
            // Culture-sensitive comparison of DisplayName, which is itself shown in the current UI
            // language.
            return a.DisplayName.CompareTo(b.DisplayName);
        }
    }

}
