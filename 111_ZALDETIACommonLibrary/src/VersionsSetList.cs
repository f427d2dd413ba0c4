/*
 * Lists numbered sets, each with a local and a highest current version number, and lets callers
 * look up a set by its number.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class VersionsSet
    {
        public int SetNumber { get; set; }
        public int LocalCurrentVersion { get; set; }
        public int HighestCurrentVersion { get; set; }
    }

    public class VersionsSetList : List<VersionsSet>
    {   
        /// <summary>
        /// Scans in list order and returns the first set whose number matches, so later duplicates
        /// are ignored. It returns null when none match.
        /// </summary>
        public VersionsSet GetVersionsSetBySetNumber(int SetNumber)
        {
            VersionsSet result = null;
            foreach (VersionsSet vs in this)
            {
                if (vs.SetNumber == SetNumber)
                {
                    result = vs;
                    break;
                }
            }
            return result;
        }
    }
}
