using System;
using System.Collections.Generic;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// Options used for part searches
    /// </summary>
    public class PartSearchOptions
    {
        /// <summary>
        /// Parameter name for the Brand
        /// </summary>
        public const string BrandParam = "@BrandName";

        /// <summary>
        /// Parameter name for the Catalog
        /// </summary>
        public const string CatalogParam = "@CatalogName";

        /// <summary>
        /// Parameter name for the Product
        /// </summary>
        public const string ProductParam = "@ProductName";

        /// <summary>
        /// Parameter name for the StyleShape
        /// </summary>
        public const string StyleShapeParam = "@StyleShapeName";

        /// <summary>
        /// Parameter name for the Description
        /// </summary>
        public const string DescriptionParam = "@Description";

        /// <summary>
        /// Parameter name for the AvailableDate
        /// </summary>
        public const string AvailableDateParam = "@AvailableDate";

        /// <summary>
        /// Parameter name for the EndMfgDate
        /// </summary>
        public const string EndMfgDateParam = "@EndMfgDate";

        /// <summary>
        /// Parameter name for the ObsoleteDate
        /// </summary>
        public const string ObsoleteDateParam = "@ObsoleteDate";

        /// <summary>
        /// Parameter name for the PartNumber
        /// </summary>
        public const string PartNumberParam = "@PartNumber";

        /// <summary>
        /// Parameter name for the ClientID
        /// </summary>
        public const string ClientIDParam = "@ClientID";

        /// <summary>
        /// Flag to specify whether or not to use full text searching
        /// </summary>
        public bool FullTextSearch { get; set; }

        /// <summary>
        /// The Brand to search by, or null to not limit by Brand
        /// </summary>
        public string Brand { get; set; }

        /// <summary>
        /// The Catalog to search by, or null to not limit by Catalog
        /// </summary>
        public string Catalog { get; set; }

        /// <summary>
        /// The Product to search by, or null to not limit by Product
        /// </summary>
        public string Product { get; set; }

        /// <summary>
        /// The StyleShape to search by, or null to not limit by StyleShape
        /// </summary>
        public string StyleShape { get; set; }

        /// <summary>
        /// The Description to search by, or null to not limit by Description
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// The PartNumber to search by, or null to not limit by PartNumber
        /// </summary>
        public string PartNumber { get; set; }

        /// <summary>
        /// The AvailableDate to search by, or null to not limit by AvailableDate
        /// </summary>
        public DateTime? AvailableDate { get; set; }

        /// <summary>
        /// The EndMfgDate to search by, or null to not limit by EndMfgDate
        /// </summary>
        public DateTime? EndMfgDate { get; set; }

        /// <summary>
        /// The ObsoleteDate to search by, or null to not limit by ObsoleteDate
        /// </summary>
        public DateTime? ObsoleteDate { get; set; }

        /// <summary>
        /// The ClientID to search by, or null to not limit by ClientID
        /// </summary>
        public Guid? ClientID { get; set; }

        /// <summary>
        /// The stock option to search by, or null to not limit the search by stock/non-stock. If 
        /// null and QuoteId is the empty GUID then the system variable for default search ordering is used.
        /// </summary>
        public StockItemSearchOption? StockOption { get; set; }

        /// <summary>
        /// The quote id to use for outstanding sales commitment calculation, or null if not needed. If null
        /// and StockOption is null then only non-stock items are searched.
        /// </summary>
        public Guid QuoteId { get; set; }

        /// <summary>
        /// The field to order the search results by
        /// </summary>
        public PartSearchOrderBy OrderBy { get; set; }

        /// <summary>
        /// Whether or not the ordering should be ascending
        /// </summary>
        public bool OrderByAscending { get; set; }

        /// <summary>
        /// Holds a collection of PartTreeNode objects that can be used to specify a selection of part categories from the tree - these can either be
        /// actual tree nodes, or nodes that are created to be passed into functions that expect them. Depends on IncludeChildCategories and in what circumstance they're
        /// used in, whether or not the part tree node objects need to actually exist in the tree.
        /// </summary>
        public List<PartTreeNode> PartTreeNodes { get; set; }
    }
}
