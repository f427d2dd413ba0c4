/*
 * Holds VersionsSet entries, finds one by set number, and makes a deep copy of the list.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.AutoloaderLib
{
    public class VersionsSetList : List<VersionsSet>
    {
        public VersionsSetList()
            : base()
        {
            
        }

        public VersionsSetList(int capacity)
            : base(capacity)
        {
            
        }

        public VersionsSetList(IEnumerable<VersionsSet> collection)
            : base(collection)
        {

        }

        /// <summary>
        /// Returns the first entry with that set number, or null when none matches.
        /// </summary>
        public VersionsSet GetVersionsSetBySetNumber(int SetNumber)
        {
            VersionsSet _return = null;
            foreach (var versions in this)
            {
                if (versions.SetNumber == SetNumber)
                {
                    _return = versions;
                    break;
                }
            }
            return _return;
        }

        public object Clone()
        {
            // Sized to the current count. Each entry is copied through VersionsSet.Clone, so the
            // copy shares no entries with this list.
            var toReturn = new VersionsSetList(this.Count);
            foreach (var item in this)
                toReturn.Add((VersionsSet)item.Clone());
            return toReturn;
        }
    }
}
