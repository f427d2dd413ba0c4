using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>A drawing offset of one offset type for a series, product type, shape and configuration (table DrawingOffsets).</summary>
    public class DrawingOffset
    {
        public DrawingOffset(int offsetTypeID, string backendName)
        {
            OffsetTypeID = offsetTypeID;
            BackendName = backendName;
        }

        public int OffsetTypeID { get; private set; }
        public string BackendName { get; private set; }
        public int SeriesID { get; set; }
        public WindowTypes Shape { get; set; }
        public ProductTypes ProductType { get; set; }
        public ProductTypes BaseProductType { get; set; }
        public ProductConfigurations ProductConfiguration { get; set; }
        public float Value { get; set; }
    }

    public class DrawingOffsetList : List<DrawingOffset>
    {
        // What the PK shared library asks of the offsets (SharedLibrary's drawing offsets).
        /// <summary>The first offset of that backend name, or null.</summary>
        public DrawingOffset FirstMatch(string backendName)
        {
            return Find(o => o.BackendName == backendName);
        }

        public DrawingOffsetList SubSetBySeries(int seriesID)
        {
            DrawingOffsetList result = new DrawingOffsetList();
            result.AddRange(FindAll(o => o.SeriesID == seriesID));
            return result;
        }

        /// <summary>The offsets of that series, product type, shape, base product type and configuration.</summary>
        public DrawingOffsetList SubSet(int seriesID, ProductTypes productType, WindowTypes shape, ProductTypes baseProductType, ProductConfigurations configuration)
        {
            DrawingOffsetList result = new DrawingOffsetList();
            result.AddRange(FindAll(o => o.SeriesID == seriesID && o.ProductType == productType && o.Shape == shape
                && o.BaseProductType == baseProductType && o.ProductConfiguration == configuration));
            return result;
        }
    }
}
