// PKVersionInfoList / PKVersionInfo: the server's package versions of a configurator, as 072's FillServerPKInfo loads
// them; 019 sorts them by Version and lists them.
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PKVersionInfo
    {
        public Guid ConfiguratorID { get; set; }
        public int Version { get; set; }
        public string Comment { get; set; }
        /// <summary>Whether the server has archived this version.</summary>
        public bool Archived { get; set; }
        // Named by 019 (PK management's download list).
        public Guid VersionID { get; set; }
        /// <summary>DateTime.MinValue when the server gives none.</summary>
        public DateTime ReleaseDate { get; set; }
        /// <summary>A PKTypes value.</summary>
        public int PKType { get; set; }
        /// <summary>An IncrementalPKTypes value (AutoloaderLib).</summary>
        public int IncrementalPKType { get; set; }
    }

    public class PKVersionInfoList : List<PKVersionInfo>
    {
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
    }
}
