// BrandList: missing from the first commit; written from its callers (BrandsHelper returns it). The brands of a database.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class BrandList : List<Brand>
    {
    }
}
