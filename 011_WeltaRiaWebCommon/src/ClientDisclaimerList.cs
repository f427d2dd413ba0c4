// ClientDisclaimerList, used by 106's GetDisclaimersForUser and AddClientDisclaimers.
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
            XmlPropertySerialization.LoadList(this, xml);
        }
        public void LoadBinarySerialization(byte[] data) { XmlPropertySerialization.LoadList(this, data); }
    }
}
