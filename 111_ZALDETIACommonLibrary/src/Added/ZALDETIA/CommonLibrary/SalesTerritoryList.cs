// SalesTerritoryList: missing from the first commit; written from its callers (106's AddSalesTerritories and GetSalesTerritories).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class SalesTerritoryList : List<SalesTerritory>
    {
    }
}
