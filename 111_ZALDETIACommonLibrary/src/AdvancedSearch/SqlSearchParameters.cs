// SqlSearchParameters, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    /// <summary>
    /// Carries an advanced search's SQL pieces (WHERE fragments, their parameters, an ORDER BY
    /// clause and the joins) together with option switches; it has no logic besides
    /// GetBinarySerialization.
    /// </summary>
    public class SqlSearchParameters
    {
        public bool AllowParallelism { get; set; }
        /// <summary>
        /// Hands the whole object to XmlPropertySerialization.GetBinarySerialization and returns
        /// the bytes it gives back.
        /// </summary>
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public bool ImportAllQuotes { get; set; }
        public int MaxNumberOfResults { get; set; }
        public string OrderByClause { get; set; }
        /// <summary>
        /// Defaults to NONE (0). Joins are combined with OR, so INNER_JOIN_CLIENTS (1) with
        /// INNER_JOIN_USERS (8) gives 9.
        /// </summary>
        public SearchJoins RequiredJoins { get; set; }
        public bool SearchArchive { get; set; }
        public bool SearchWithinViewableRights { get; set; }
        public bool ShowAggregateQuoteStatuses { get; set; }
        public bool ShowWorkflowQuotesAsOrdered { get; set; }
        /// <summary>
        /// Starts as an empty list so callers can add to it directly, but the setter can still
        /// replace it with any list or with null.
        /// </summary>
        public System.Collections.Generic.List<SqlParameterInfo> SqlParameters { get; set; } = new System.Collections.Generic.List<SqlParameterInfo>();
        public System.Guid UserID { get; set; }
        /// <summary>
        /// Also starts empty rather than null, for the same reason.
        /// </summary>
        public System.Collections.Generic.List<string> WhereClauses { get; set; } = new System.Collections.Generic.List<string>();
        /// <summary>The joins a search needs beyond the quotes table; the values combine.</summary>
        [System.Flags] public enum SearchJoins { NONE = 0, INNER_JOIN_CLIENTS = 1, INNER_JOIN_CLIENTS_ALL_SHIPPING = 2, INNER_JOIN_QUOTE_SHIPPING_ADDRESS = 4, INNER_JOIN_USERS = 8, INNER_JOIN_DEALER_VENDOR_QUOTES = 16, INNER_JOIN_DEALER_VENDORS = 32, INNER_JOIN_LINE_ITEM_MASTER = 64, INNER_JOIN_SALES_REP = 128, INNER_JOIN_QUOTE_BILLING_ADDRESS = 256, LEFT_JOIN_PRODUCT_CATEGORY_TO_QUOTE = 512, LEFT_JOIN_CUSTOMER_PROJECT_INFORMATION = 1024, INNER_JOIN_QUOTE_SOLD_TO_BILLING_ADDRESS = 2048, INNER_JOIN_QUOTE_SOLD_TO_SHIPPING_ADDRESS = 4096, INNER_JOIN_QUOTE_SOLD_TO_JOB_INFO_ADDRESS = 8192 }
    }
}
