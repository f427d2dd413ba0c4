/*
 * Data contract that carries one configurator's preferences and global-changes text, each with its
 * own last-updated time, plus a global-changes series text and an array of LCIDs for the
 * preferences and for the global changes.
 */
using System;
using System.Runtime.Serialization;

namespace WeltaRia.WebCommon
{
    [Serializable, DataContract ]
    public class PreferencesGlobalChanges
    {
        [DataMember]
        public Guid ConfiguratorID;
        [DataMember]
        public string Preferences;
        [DataMember]
        public string GlobalChanges;
        [DataMember]
        public DateTime PreferencesLastUpdated;
        [DataMember]
        public DateTime GlobalChangesLastUpdated;
        [DataMember]
        public string GlobalChangesSeries;
        [DataMember]
        public DateTime GlobalChangesSeriesLastUpdated;
        [DataMember]
        public int[] PreferencesLCIDs;
        [DataMember]
        public int[] GlobalChangesLCIDs;
    }
}
