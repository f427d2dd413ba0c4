/*
 * Tracks, for each numbered set, a local version and the highest known version, with lookup by set
 * number and cloning. VersionsSetList.Clone clones each VersionsSet, so editing a set in the copy
 * leaves the original unchanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.AutoloaderLib
{
    public class VersionsSet
    {
        public int SetNumber { get; set; }
        public int LocalCurrentVersion { get; set; }
        public int HighestCurrentVersion { get; set; }
        public bool IsLocalOutOfDate
        {
            get
            {
                // Also true when the two are equal: local 5 and highest 5 gives true, while local
                // 6 and highest 5 gives false.
                return (this.HighestCurrentVersion >= this.LocalCurrentVersion);
            }
        }

        public Object Clone()
        {
            VersionsSet newSet = new VersionsSet
            {
                SetNumber = this.SetNumber,
                LocalCurrentVersion = this.LocalCurrentVersion,
                HighestCurrentVersion = this.HighestCurrentVersion
            };
            return newSet;
        }
    }

    public class VersionsSetList : List<VersionsSet>
    {
        public VersionsSetList() : base() { }
        public VersionsSetList(int capacity) : base(capacity) { }
        public VersionsSetList(IEnumerable<VersionsSet> collection) : base(collection) { }

        /// <summary>
        /// Returns the first set with that number, or null when none matches.
        /// </summary>
        public VersionsSet GetVersionsSetBySetNumber(int SetNumber)
        {
            VersionsSet oSet = null;
            foreach (VersionsSet o in this)
            {
                if (o.SetNumber == SetNumber)
                {
                    oSet = o;
                    break;
                }
            }
            return oSet;
        }

        /// <summary>
        /// Presizes the new list to the current count; callers must cast the Object result back to
        /// VersionsSetList.
        /// </summary>
        public Object Clone()
        {
            VersionsSetList newSetList = new VersionsSetList(this.Count);
            foreach (VersionsSet oSet in this)
            {
                newSetList.Add((VersionsSet)oSet.Clone());
            }
            return newSetList;
        }
    }
}
