// DealerVendorLoginSyncList: missing from the first commit; written from its callers (106's AddDealerVendors).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class DealerVendorLoginSyncList : List<DealerVendorLoginSync>
    {
    }
}
