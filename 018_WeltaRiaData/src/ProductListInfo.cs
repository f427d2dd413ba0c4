/*
 * A plain data record for a product list: its identity, brand, display text, image paths, group,
 * display order and tile merge method.
 */
using WeltaRia;

namespace WeltaRia.Data
{
    public class ProductListInfo
    {
        public int ID { get; set; }
        public int BrandId { get; set; }
        public string BackendName { get; set; }
        public string DisplayName { get; set; }
        public string Description { get; set; }
        public string ImageLocation { get; set; }
        /// <summary>
        /// Holds the enum value 0 until it is set, since the class assigns no default.
        /// </summary>
        public ProductListTileMergeMethods TileMergeMethod { get; set; }
        public string ConfiguratorImagesRelativePath { get; set; }
        public string GroupName { get; set; }
        public int DisplayOrder { get; set; }
    }
}
