// ClientShipAddrDiscountsList: missing from the first commit; written from its callers (106's AddClientShipAddrDiscounts).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ClientShipAddrDiscountsList : List<ClientShipAddrDiscount>
    {
    }
}
