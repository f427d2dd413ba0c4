using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A brand's questions and answers as preference headers (built by the data access for PK testing).
    /// </summary>
    public class PreferenceGroup
    {
        public int BrandID { get; set; }
        public string BackendName { get; set; }
        public string GroupName { get; set; }
        /// <summary>The nomenclature the group belongs to; 0 for none.</summary>
        public int NomenclatureID { get; set; }
        /// <summary>The security permission a user needs to see the group; empty for every user.</summary>
        public string Security { get; set; }
        public clsPrefHeaderList Headers { get; } = new clsPrefHeaderList();

        /// <summary>The group as XML (its public properties and headers), as a serialized configurator takes it.</summary>
        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        /// <summary>Takes the values and headers GetSerialization wrote.</summary>
        public void LoadSerialization(string xml)
        {
            PreferenceGroup loaded = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<PreferenceGroup>(xml);
            if (loaded == null)
                return;
            WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(xml, this);
            Headers.Clear();
            Headers.AddRange(loaded.Headers);
        }
    }
}
