// DealerVendorLoginSyncList, used by 106's AddDealerVendors.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class DealerVendorLoginSyncList : List<DealerVendorLoginSync>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
    }
}
