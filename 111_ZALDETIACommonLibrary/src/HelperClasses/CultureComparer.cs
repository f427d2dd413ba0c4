using System;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.HelperClasses
{
    /// <summary>
    /// Sorts cultures by their display name.
    /// </summary>
    public class CultureComparer : IComparer<CultureInfo>
    {
        /// <summary>
        /// Returns a signed number indicating the relative order of two CultureInfo objects by display name.
        /// </summary>
        /// <param name="a">The instance to compare</param>
        /// <param name="b">The instance to compare to</param>
        /// <returns>
        ///     Less than zero      if <paramref name="a"/> sorts before <paramref name="b"/>
        ///     Greater than zero   if <paramref name="a"/> sorts after <paramref name="b"/>
        ///     Zero                if both have the same display name
        /// </returns>
        public int Compare(CultureInfo a, CultureInfo b)
        {
            // DisplayName is localized to the .NET user interface language, so the order depends
            // on that language. A null a or b throws a NullReferenceException.
            return a.DisplayName.CompareTo(b.DisplayName);
        }
    }
}
