// String helpers that the configuration and data layers call.
namespace ZALDETIA.CommonLibrary
{
    public static class StringExtensions
    {
        /// <summary>Each word starts with a capital letter, in the current culture.</summary>
        public static string ToTitleCase(this string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            return System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(value);
        }

        /// <summary>The text with its first letter upper case (in the current culture); null or empty stays as it is.</summary>
        public static string Capitalize(this string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            return char.ToUpper(value[0], System.Globalization.CultureInfo.CurrentCulture) + value.Substring(1);
        }

        /// <summary>The text cut to at most maxLength characters; null stays null.</summary>
        public static string Truncate(this string value, int maxLength)
        {
            if (value == null || value.Length <= maxLength) return value;
            return value.Substring(0, maxLength);
        }
    }
}
