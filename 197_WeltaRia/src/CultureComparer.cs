using System;
using System.Collections.Generic;
using System.Globalization;

namespace WeltaRia
{
    /// <summary>
    /// This class is used to sort the CultureInfo objects into a readable list in the Configurator Translator dialog
    /// The sort is based on the DisplayName, such as "English (United States)" or "German (Austria)"
    /// </summary>
    public class CultureComparer : IComparer<CultureInfo>
    {
        /// <summary>
        /// Sorting by display name follows the UI language, so order can change with the current
        /// culture; a null argument throws.
        /// </summary>
        public int Compare(CultureInfo a, CultureInfo b)
        {
            return a.DisplayName.CompareTo(b.DisplayName);
        }
    }
}
