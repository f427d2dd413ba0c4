// DealerVendorLoginSync: 106 writes it to the DealerVendors table.
using ZALDETIA.CommonLibrary.DealerVendor;

namespace ZALDETIA.CommonLibrary
{
    public class DealerVendorLoginSync
    {
        public int ID { get; set; }
        /// <summary>
        /// Name starts as an empty string, so a fresh instance gives "" rather than null; IconComp
        /// has no default and stays null.
        /// </summary>
        public string Name { get; set; } = string.Empty;
        public DealerVendorStatus Status { get; set; }
        public DealerVendorType Type { get; set; }
        public byte[] IconComp { get; set; }
    }
}
