// BrandList: the brands of a database (BrandsHelper returns it; WeltaRia.Data finds a brand by its ID).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class BrandList : List<Brand>
    {
        public BrandList()
        {
        }

        public BrandList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>The brand of that ID, or null.</summary>
        public Brand Find(int brandID)
        {
            return Find(b => b.BrandID == brandID);
        }

        /// <summary>
        /// Keeps only the brands whose IDs are in the list (a user's allowed brands); a null list means no brand
        /// permissions are assigned and keeps them all, as clsQuotation.LockLinesWithDisallowedBrands reads it.
        /// </summary>
        public void FilterBrands(List<int> brandIDs)
        {
            if (brandIDs == null)
                return;
            RemoveAll(b => !brandIDs.Contains(b.BrandID));
        }

        /// <summary>The brands as XML (their public properties), as a serialized configurator takes them.</summary>
        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        /// <summary>Replaces the brands with those GetSerialization wrote.</summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            BrandList loaded = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<BrandList>(xml);
            if (loaded != null)
                AddRange(loaded);
        }
    }
}
