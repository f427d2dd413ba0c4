// ClientToPKVendorClientDataList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ClientToPKVendorClientDataList : List<ClientToPKVendorClientData>
    {
        public System.Guid ClientID { get; set; }
        public byte[] GetBinarySerialization() { return System.Text.Encoding.UTF8.GetBytes(WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this)); }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<ClientToPKVendorClientData> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ClientToPKVendorClientData>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }

        public ClientToPKVendorClientDataList()
        {
        }

        /// <summary>The client's data for that PK vendor, or null.</summary>
        public ClientToPKVendorClientData GetByPKVendor(int pkVendorID)
        {
            return Find(x => x.PKVendorID == pkVendorID);
        }

        /// <summary>
        /// The (so far empty) list of that client's PK vendor clients.
        /// </summary>
        public ClientToPKVendorClientDataList(System.Guid clientID)
        {
            ClientID = clientID;
        }
    }
}
