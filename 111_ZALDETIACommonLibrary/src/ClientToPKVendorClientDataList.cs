// ClientToPKVendorClientDataList, used by 055 ARemoteDataAccessSQL and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ClientToPKVendorClientDataList : List<ClientToPKVendorClientData>
    {
        public System.Guid ClientID { get; set; }
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }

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
