/*
 * Orders CultureInfo values for sorting: the invariant culture, matched by LCID, sorts before
 * every other culture, and all other cultures sort by display name.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class CultureInfoComparer : IComparer<CultureInfo>
    {
        public int Compare(CultureInfo a, CultureInfo b)
        {
            int result;
            if (a.LCID == CultureInfo.InvariantCulture.LCID)
            {
                if (a.LCID == b.LCID)
                {
                    result = 0;
                }
                else
                {
                    result = -1;
                }
            }
            else if (b.LCID == CultureInfo.InvariantCulture.LCID)
            {
                result = 1;
            }
            else
            {
                // Neither side is invariant here, so display names decide, e.g. "English (Canada)"
                // sorts before "French (France)".
                result = a.DisplayName.CompareTo(b.DisplayName);
            }
            return result;
        }
    }
}
