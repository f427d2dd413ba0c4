// ClientAddressToPKVendorClientAddress: one of a client's ship addresses mapped to the PK vendor's address for it;
// used by 121 RemoteDataAccessSQL.TrainingAndPKVendorClients and ClientToPKVendorClientData.
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ClientAddressToPKVendorClientAddress
    {
        public Guid ShipAddressID { get; set; }
        public string ShipAddressName { get; set; }
        public Guid PKVendorShipAddressID { get; set; }
        public string PKVendorShipAddressName { get; set; }
    }

    public class ClientAddressToPKVendorClientAddressList : List<ClientAddressToPKVendorClientAddress>
    {
        /// <summary>The link for that ship address, or null.</summary>
        public ClientAddressToPKVendorClientAddress GetByShipAddress(Guid shipAddressID)
        {
            return Find(x => x.ShipAddressID == shipAddressID);
        }

        /// <summary>Drops the links of ship addresses the client no longer has (not among the given IDs).</summary>
        public void Clear(List<Guid> currentShipAddressIDs)
        {
            RemoveAll(x => !currentShipAddressIDs.Contains(x.ShipAddressID));
        }
    }
}
