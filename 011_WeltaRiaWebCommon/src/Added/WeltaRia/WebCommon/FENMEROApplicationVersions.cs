// FENMEROApplicationVersions: missing from the first commit; written from its callers (072's ApplicationVersions: the
// application versions the quote service reports, read from its XML).
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class FENMEROApplicationVersions
    {
        /// <summary>
        /// Each application's name and the version the server holds for it.
        /// </summary>
        public List<NameValuePair> Versions { get; set; } = new List<NameValuePair>();

        public void LoadSerialization(string xml)
        {
            XmlPropertySerialization.LoadInto(xml, this);
        }

        public class NameValuePair
        {
            public string Name { get; set; }
            public string Value { get; set; }
        }
    }
}
