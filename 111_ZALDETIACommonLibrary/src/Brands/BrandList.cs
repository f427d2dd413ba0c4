// BrandList: missing from the first commit; written from its callers (BrandsHelper returns it; WeltaRia.Data finds a brand by its ID). The brands of a database.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class BrandList : List<Brand>
    {
        /// <summary>The brand of that ID, or null.</summary>
        public Brand Find(int brandID)
        {
            return Find(b => b.BrandID == brandID);
        }
    }
}
