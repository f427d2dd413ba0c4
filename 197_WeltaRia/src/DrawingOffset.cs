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
    }
}
