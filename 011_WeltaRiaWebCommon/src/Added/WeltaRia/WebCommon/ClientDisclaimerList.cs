// ClientDisclaimerList: missing from the first commit; written from its callers (106's GetDisclaimersForUser and AddClientDisclaimers).
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class ClientDisclaimerList : List<ClientDisclaimer>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            List<ClientDisclaimer> items = XmlPropertySerialization.LoadSerialization<List<ClientDisclaimer>>(xml);
            if (items != null)
                AddRange(items);
        }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<ClientDisclaimer> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ClientDisclaimer>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
