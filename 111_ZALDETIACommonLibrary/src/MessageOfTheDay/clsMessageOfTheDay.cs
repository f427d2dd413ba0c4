// clsMessageOfTheDay, used by 106 and 121, which read and write the MessageOfTheDay table and its links to applications
// and brands.
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.MessageOfTheDay
{
    public class clsMessageOfTheDay
    {
        public Guid ID { get; set; }
        public string Title { get; set; } = string.Empty;
        public string Contents { get; set; } = string.Empty;
        public int Priority { get; set; }
        public DateTime DateCreated { get; set; }
        public DateTime LastUpdated { get; set; }
        public MessageFormat Format { get; set; }
        public bool Acknowledgeable { get; set; }
        /// <summary>The IDs of the brands the message is shown for.</summary>
        public List<int> Brands { get; set; } = new List<int>();
        /// <summary>Keyed by the message's ID: the applications (ID, name) it is shown in.</summary>
        public Dictionary<Guid, Dictionary<Guid, string>> MessagesToApplications { get; } = new Dictionary<Guid, Dictionary<Guid, string>>();
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
    }
}
