using System;
using System.Collections.Generic;
namespace ZALDETIA.AutoloaderLib.Shared
{
    public static class VersioningHelper
    {
        /// <summary>
        /// Returns a new dictionary, filled by the overload below, which adds no entries, so the
        /// result is always empty.
        /// </summary>
        public static Dictionary<string, Int32> GetVersionMapping()
        {
            Dictionary<string, Int32> versionList = new Dictionary<string, int>();
            GetVersionMapping(versionList);
            return versionList;
        }

        public static void GetVersionMapping(Dictionary<string, Int32> versions)
        {
        }
    }
}
