/*
 * A data record for one product list tile: its identity, brand, display text, image paths, two
 * display orders and the window set IDs it covers.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;

namespace WeltaRia.Data
{
    public class ProductListTile
    {
        public int Id { get; set; }
        public int BrandId { get; set; }
        public string BackendName { get; set; }
        public string DisplayName { get; set; }
        public string Header { get; set; }
        public string Description { get; set; }
        public string InfoLinkURL { get; set; }
        /// <summary>
        /// Two separate orderings are kept, one general and one for a specific list. Nothing in
        /// this class links them.
        /// </summary>
        public int GeneralDisplayOrder { get; set; }
        public int ListSpecificDisplayOrder { get; set; }
        public string ImageLocation { get; set; }
        /// <summary>
        /// Null until assigned, and a List allows the same window set ID to appear more than once.
        /// </summary>
        public List<int> WindowSetIds { get; set; }
        public string ConfiguratorImagesRelativePath { get; set; }
    }
}
