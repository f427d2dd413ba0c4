// PreferencesGlobalChanges: missing from the first commit; written from its callers (072 fills it from the server's
// answer, 106 stores it in the Configurators table): a configurator's preferences and global changes with their times.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class PreferencesGlobalChanges
    {
        public Guid ConfiguratorID { get; set; }
        public string Preferences { get; set; }
        public string GlobalChanges { get; set; }
        public string GlobalChangesSeries { get; set; }
        public DateTime PreferencesLastUpdated { get; set; }
        public DateTime GlobalChangesLastUpdated { get; set; }
        public DateTime GlobalChangesSeriesLastUpdated { get; set; }
    }
}
