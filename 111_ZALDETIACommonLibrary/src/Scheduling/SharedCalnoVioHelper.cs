using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public static class SharedCalnoVioHelper
    {
        /// <summary>
        /// Returns the input in upper case, keeping only the letters A-Z and the digits 0-9.
        /// </summary>
        public static string CharsOnly(string s)
        {
            string s2 = string.Empty;
            string s1;
            int i;

            // A null input throws here; an empty input returns an empty string. Each character is
            // upper-cased on its own, so "a-1 b" becomes "A1B".
            for (i = 0; i < s.Length; i++)
            {
                s1 = System.Convert.ToChar(s.Substring(i, 1).ToUpper()).ToString();
                // Only ASCII letters and digits pass, so accented letters and other scripts are
                // dropped even after upper-casing.
                if (s1[0] >= 'A' && s1[0] <= 'Z' ||
                    s1[0] >= '0' && s1[0] <= '9')
                {
                    s2 += s1;
                }
            }
            return s2;
        }
    }
}
