// ClientToPKVendorClientData, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary
{
    public class ClientToPKVendorClientData
    {
        public ClientAddressToPKVendorClientAddressList ClientAddressToPKVendorClientAddresses { get; set; } = new ClientAddressToPKVendorClientAddressList();
        public System.Guid PKVendorClientID { get; set; }
        public string PKVendorClientName { get; set; }
        public int PKVendorID { get; set; }
        /// <summary>True while the vendor's client is not chosen; such a record is skipped on save.</summary>
        public bool HasEmptyIDs() { return PKVendorClientID == System.Guid.Empty; }
    }
}
