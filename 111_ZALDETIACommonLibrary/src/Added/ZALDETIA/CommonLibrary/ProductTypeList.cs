// ProductTypeList: missing from the first commit; written from its callers (IDataAccess.GetProductTypes, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ProductTypeList : List<ProductType>
    {
    }
}
