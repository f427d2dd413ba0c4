// ClientDisclaimer, used by 106: a row of the ClientDisclaimers table.
using System;

namespace WeltaRia.WebCommon
{
    public class ClientDisclaimer
    {
        public int ID { get; set; }
        public Guid ClientID { get; set; }
        /// <summary>
        /// Title and Disclaimer start empty rather than null, so a new instance reads as blank
        /// text.
        /// </summary>
        public string Title { get; set; } = string.Empty;
        public bool IsDefault { get; set; }
        public string Disclaimer { get; set; } = string.Empty;

        public string GetSerialization()
        {
            return XmlPropertySerialization.GetSerialization(this);
        }
        /// <summary>
        /// Byte form beside the XML one; the list class has a loader for each form.
        /// </summary>
        public byte[] GetBinarySerialization() { return XmlPropertySerialization.GetBinarySerialization(this); }
    }
}
