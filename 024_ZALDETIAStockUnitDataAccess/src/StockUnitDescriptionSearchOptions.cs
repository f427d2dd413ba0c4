/*
 * Carries the filter inputs and paging state passed to GetStockUnitDescriptions, which include
 * brands, client, SKU text and activity flags. Two helper methods read the paging fields to decide
 * whether a page count still needs computing and whether paging should be applied.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.StockUnitDataAccess
{
    public class StockUnitDescriptionSearchOptions
    {
        public int SKULevel { get; set; }
        public int[] BrandIDs { get; set; }

        public ClientInfo ClientInfo { get; set; }
        public bool ParentClientSKUs { get; set; }
        public List<System.Guid> ParentClientOverrides { get; set; }
        public string SKUNumber { get; set; }
        public string LineDescription { get; set; }
        public bool OnlyReturnEffectiveDatePassingUnits { get; set; }
        public string Token { get; set; }
        public int PageSize { get; set; }
        public int PageNumber { get; set; }
        public int RecordCount { get; set; }
        public Dictionary<int, int> BrandRecordCount { get; set; }
        public int TotalPages { get; set; }
        public bool IncludeStockUnitClientOverrides { get; set; }
        public bool OnlyIncludeActive { get; set; }
        public bool FullTextSearch { get; set; }

        /// <summary>
        /// Returns true while TotalPages is zero or negative, meaning no page count has been stored
        /// yet.
        /// </summary>
        public bool SetTotalPages()
        {
            return TotalPages < 1;
        }
        /// <summary>
        /// Paging applies only when size and number are both positive and the page count is not
        /// exactly one. For example, PageSize 20, PageNumber 1 and TotalPages 0 give true, while
        /// TotalPages 1 gives false.
        /// </summary>
        public bool UsePaging()
        {
            return (PageSize > 0 && PageNumber > 0 && !(TotalPages == 1));
        }
    }
}
