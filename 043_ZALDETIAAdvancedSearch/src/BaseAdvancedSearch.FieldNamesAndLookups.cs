// The members of BaseAdvancedSearch that its pieces call: the names of the search fields (FieldName, and
// FieldNameType to walk them), the lookups and filters the SQL, local and web searches share.
using System;
using System.Text.RegularExpressions;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.AdvancedSearch
{
    public partial class BaseAdvancedSearch
    {
        /// <summary>
        /// The name of each search field (Field.FieldName), which is also its FieldNameType member's name.
        /// </summary>
        public static class FieldName
        {
            /// <summary>
            /// Each value equals its constant's name and the name of the FieldNameType member
            /// spelled the same, because GetFilterValueForField looks fields up by
            /// FieldNameType.ToString(); FieldName.JobCity and FieldNameType.JobCity both give
            /// "JobCity". Renaming only one side makes that lookup miss and return an empty string.
            /// </summary>
            public const string BillingCustomField1 = "BillingCustomField1";
            public const string BillingCustomField2 = "BillingCustomField2";
            public const string BillingCustomField3 = "BillingCustomField3";
            public const string Block = "Block";
            public const string ChildType = "ChildType";
            public const string ClientID = "ClientID";
            public const string ClientIntegrationID = "ClientIntegrationID";
            public const string ClientIntegrationID2 = "ClientIntegrationID2";
            public const string ContactName = "ContactName";
            public const string CreationDate = "CreationDate";
            public const string CustomQuoteStatus = "CustomQuoteStatus";
            public const string CustomerContactID = "CustomerContactID";
            public const string DealerPONumber = "DealerPONumber";
            public const string EarliestLRD = "EarliestLRD";
            public const string Field4 = "Field4";
            public const string FollowupDate = "FollowupDate";
            public const string HasLinesThatHaveNotBeenOrdered = "HasLinesThatHaveNotBeenOrdered";
            public const string HasNoManufacturerLines = "HasNoManufacturerLines";
            public const string IncidentNumber = "IncidentNumber";
            public const string IntegrationID = "IntegrationID";
            public const string IntegrationID2 = "IntegrationID2";
            public const string IntegrationNotes = "IntegrationNotes";
            public const string IntegrationSpecialConsiderations = "IntegrationSpecialConsiderations";
            public const string JobAddress = "JobAddress";
            public const string JobAddress2 = "JobAddress2";
            public const string JobBusinessPhone = "JobBusinessPhone";
            public const string JobBusinessPhone2 = "JobBusinessPhone2";
            public const string JobCity = "JobCity";
            public const string JobEmail = "JobEmail";
            public const string JobFax = "JobFax";
            public const string JobMobilePhone = "JobMobilePhone";
            public const string JobMobilePhone2 = "JobMobilePhone2";
            public const string JobName = "JobName";
            public const string JobName2 = "JobName2";
            public const string JobPhone = "JobPhone";
            public const string JobState = "JobState";
            public const string JobZip = "JobZip";
            public const string LastServerUpdate = "LastServerUpdate";
            public const string Lot = "Lot";
            public const string Model = "Model";
            public const string Opportunity = "Opportunity";
            public const string PONumber = "PONumber";
            public const string ProductCategory = "ProductCategory";
            public const string ProjectName = "ProjectName";
            public const string QBAAddress1 = "QBAAddress1";
            public const string QBAAddress2 = "QBAAddress2";
            public const string QBAAddress3 = "QBAAddress3";
            public const string QBACity = "QBACity";
            public const string QBACountry = "QBACountry";
            public const string QBACounty = "QBACounty";
            public const string QBACustomField1 = "QBACustomField1";
            public const string QBACustomField2 = "QBACustomField2";
            public const string QBACustomField3 = "QBACustomField3";
            public const string QBAEmail = "QBAEmail";
            public const string QBAFax = "QBAFax";
            public const string QBAMobile = "QBAMobile";
            public const string QBAName = "QBAName";
            public const string QBAPhone = "QBAPhone";
            public const string QBAPostalCode = "QBAPostalCode";
            public const string QBAState = "QBAState";
            public const string QSAAddress = "QSAAddress";
            public const string QSAAddress2 = "QSAAddress2";
            public const string QSAAddress3 = "QSAAddress3";
            public const string QSACity = "QSACity";
            public const string QSACountry = "QSACountry";
            public const string QSACounty = "QSACounty";
            public const string QSACustomField1 = "QSACustomField1";
            public const string QSACustomField2 = "QSACustomField2";
            public const string QSACustomField3 = "QSACustomField3";
            public const string QSAEmail = "QSAEmail";
            public const string QSAFax = "QSAFax";
            public const string QSALot = "QSALot";
            public const string QSAMobile = "QSAMobile";
            public const string QSAName = "QSAName";
            public const string QSAPhone = "QSAPhone";
            public const string QSAPostalCode = "QSAPostalCode";
            public const string QSAState = "QSAState";
            public const string QSBAAddress1 = "QSBAAddress1";
            public const string QSBAAddress2 = "QSBAAddress2";
            public const string QSBACity = "QSBACity";
            public const string QSBAEmail = "QSBAEmail";
            public const string QSBAMobile = "QSBAMobile";
            public const string QSBAName = "QSBAName";
            public const string QSBAPhone = "QSBAPhone";
            public const string QSBAPostalCode = "QSBAPostalCode";
            public const string QSBAState = "QSBAState";
            public const string QSJIAAddress1 = "QSJIAAddress1";
            public const string QSJIAAddress2 = "QSJIAAddress2";
            public const string QSJIACity = "QSJIACity";
            public const string QSJIAEmail = "QSJIAEmail";
            public const string QSJIAMobile = "QSJIAMobile";
            public const string QSJIAName = "QSJIAName";
            public const string QSJIAPhone = "QSJIAPhone";
            public const string QSJIAPostalCode = "QSJIAPostalCode";
            public const string QSJIAState = "QSJIAState";
            public const string QSSAAddress1 = "QSSAAddress1";
            public const string QSSAAddress2 = "QSSAAddress2";
            public const string QSSACity = "QSSACity";
            public const string QSSAEmail = "QSSAEmail";
            public const string QSSAMobile = "QSSAMobile";
            public const string QSSAName = "QSSAName";
            public const string QSSAPhone = "QSSAPhone";
            public const string QSSAPostalCode = "QSSAPostalCode";
            public const string QSSAState = "QSSAState";
            public const string QuoteAddrName = "QuoteAddrName";
            public const string QuoteAddress = "QuoteAddress";
            public const string QuoteName = "QuoteName";
            public const string QuoteNumber = "QuoteNumber";
            public const string QuoteShell = "QuoteShell";
            public const string RepName = "RepName";
            public const string ShippingCustomField1 = "ShippingCustomField1";
            public const string ShippingCustomField2 = "ShippingCustomField2";
            public const string ShippingCustomField3 = "ShippingCustomField3";
            public const string ShippingLot = "ShippingLot";
            public const string SiteMeasurementDate = "SiteMeasurementDate";
            public const string Status = "Status";
            public const string TabletQuoteType = "TabletQuoteType";
            public const string TeamMember = "TeamMember";
            public const string TwoStepCompanyID = "TwoStepCompanyID";
            public const string UpdatingProjectTree = "UpdatingProjectTree";
            public const string UserID = "UserID";
            public const string VendorName = "VendorName";
            public const string VendorQuoteNumber = "VendorQuoteNumber";
            /// <summary>
            /// Last constant; the FieldNameType member Client has no constant here, so its only
            /// string form is the enum's own name.
            /// </summary>
            public const string YearBuilt = "YearBuilt";
        }

        /// <summary>
        /// Every search field a search reads its criterion from (GetFilterValueForField).
        /// </summary>
        public enum FieldNameType
        {
            /// <summary>
            /// One member for each FieldName constant in the same order, with implicit values from
            /// 0: BillingCustomField1 is 0, and YearBuilt, the 124th member, is 123.
            /// GetFilterValueForField uses only the member's name, not its number.
            /// </summary>
            BillingCustomField1,
            BillingCustomField2,
            BillingCustomField3,
            Block,
            ChildType,
            ClientID,
            ClientIntegrationID,
            ClientIntegrationID2,
            ContactName,
            CreationDate,
            CustomQuoteStatus,
            CustomerContactID,
            DealerPONumber,
            EarliestLRD,
            Field4,
            FollowupDate,
            HasLinesThatHaveNotBeenOrdered,
            HasNoManufacturerLines,
            IncidentNumber,
            IntegrationID,
            IntegrationID2,
            IntegrationNotes,
            IntegrationSpecialConsiderations,
            JobAddress,
            JobAddress2,
            JobBusinessPhone,
            JobBusinessPhone2,
            JobCity,
            JobEmail,
            JobFax,
            JobMobilePhone,
            JobMobilePhone2,
            JobName,
            JobName2,
            JobPhone,
            JobState,
            JobZip,
            LastServerUpdate,
            Lot,
            Model,
            Opportunity,
            PONumber,
            ProductCategory,
            ProjectName,
            QBAAddress1,
            QBAAddress2,
            QBAAddress3,
            QBACity,
            QBACountry,
            QBACounty,
            QBACustomField1,
            QBACustomField2,
            QBACustomField3,
            QBAEmail,
            QBAFax,
            QBAMobile,
            QBAName,
            QBAPhone,
            QBAPostalCode,
            QBAState,
            QSAAddress,
            QSAAddress2,
            QSAAddress3,
            QSACity,
            QSACountry,
            QSACounty,
            QSACustomField1,
            QSACustomField2,
            QSACustomField3,
            QSAEmail,
            QSAFax,
            QSALot,
            QSAMobile,
            QSAName,
            QSAPhone,
            QSAPostalCode,
            QSAState,
            QSBAAddress1,
            QSBAAddress2,
            QSBACity,
            QSBAEmail,
            QSBAMobile,
            QSBAName,
            QSBAPhone,
            QSBAPostalCode,
            QSBAState,
            QSJIAAddress1,
            QSJIAAddress2,
            QSJIACity,
            QSJIAEmail,
            QSJIAMobile,
            QSJIAName,
            QSJIAPhone,
            QSJIAPostalCode,
            QSJIAState,
            QSSAAddress1,
            QSSAAddress2,
            QSSACity,
            QSSAEmail,
            QSSAMobile,
            QSSAName,
            QSSAPhone,
            QSSAPostalCode,
            QSSAState,
            QuoteAddrName,
            QuoteAddress,
            QuoteName,
            QuoteNumber,
            QuoteShell,
            RepName,
            ShippingCustomField1,
            ShippingCustomField2,
            ShippingCustomField3,
            ShippingLot,
            SiteMeasurementDate,
            Status,
            TabletQuoteType,
            TeamMember,
            TwoStepCompanyID,
            UpdatingProjectTree,
            UserID,
            VendorName,
            VendorQuoteNumber,
            /// <summary>
            /// Client's explicit 124 is the next number after YearBuilt's 123. A member added below
            /// YearBuilt without its own number would also get 124 and share it with Client, and
            /// inserting one higher up would shift YearBuilt onto 124; ToString of a shared value
            /// returns only one of the two names.
            /// </summary>
            YearBuilt,
            // Named by 078 (CenterpointQuoteControls).
            Client = 124
        }

        /// <summary>
        /// The value looked for in that field; empty when the search has no such field or no value for it.
        /// </summary>
        protected virtual string GetFilterValueForField(FieldNameType fieldName)
        {
            // ToString gives the member's name, so FieldNameType.QuoteNumber becomes
            // "QuoteNumber", and that name is the key the search's field collection is asked for.
            Field field = m_oSearch.GetField(fieldName.ToString());
            // A missing field and a field with a null value both yield an empty string, so callers
            // need test only for empty; a value made of spaces is returned unchanged.
            return field == null || field.Value == null ? string.Empty : field.Value;
        }

        /// <summary>
        /// Whether text matches the pattern, where '*' stands for any run of characters and '?' for one.
        /// </summary>
        protected static bool wildCardCompareStrings(string pattern, string text, bool ignoreCase)
        {
            // Regex.Escape makes every regex metacharacter in the pattern literal and turns * into
            // \* and ? into \?; those two escapes are then swapped for .* and ., and the ^ and $
            // anchors force a whole-string match. The pattern "Sm*th?" becomes ^Sm.*th.$, which
            // matches "Smooth1" but not "Smith", because ? needs exactly one character after "th".
            // A null pattern becomes ^$ and matches only empty or null text.
            string regex = "^" + Regex.Escape(pattern ?? string.Empty).Replace("\\*", ".*").Replace("\\?", ".") + "$";
            // Singleline lets . and .* run across line breaks in the text; a null text is compared
            // as an empty string.
            return Regex.IsMatch(text ?? string.Empty, regex, (ignoreCase ? RegexOptions.IgnoreCase : RegexOptions.None) | RegexOptions.Singleline);
        }

        /// <summary>
        /// True only when Guid.TryParse accepts the whole string in one of its formats, such as 32
        /// hex digits with or without hyphens or braces; null and empty give false.
        /// </summary>
        protected static bool CheckIfGuid(string value)
        {
            Guid guid;
            // The parsed value written to guid is not used further; only the success flag is
            // returned.
            return Guid.TryParse(value, out guid);
        }

        /// <summary>
        /// Adds a where clause for each part of the address that has a value (LIKE where it holds wildcards);
        /// true if it added any.
        /// </summary>
        protected virtual bool BuildSoldToAddressSQL(SqlSearchParameters searchParams, string table, AddressInfo address)
        {
            // Becomes true on the first clause added and stays true, telling the caller whether
            // the address narrowed the search at all.
            bool added = false;
            // Pairs of column name and address value, walked in this order, so clauses are added
            // with Name first and Email last; address must not be null, since its properties are
            // read here.
            string[,] parts = {
                { "Name", address.Name }, { "Address1", address.Address1 }, { "Address2", address.Address2 },
                { "City", address.City }, { "State", address.State }, { "PostalCode", address.PostalCode },
                { "Phone", address.Phone }, { "MobilePhone", address.MobilePhone }, { "Email", address.Email } };
            // GetLength(0) is the row count, 9 here; column 0 of a row holds the column name and
            // column 1 holds the value.
            for (int i = 0; i < parts.GetLength(0); i++)
            {
                string value = parts[i, 1];
                // Null, empty and whitespace-only parts add no clause; the others are trimmed
                // before use, so " Hill " is compared as "Hill".
                if (string.IsNullOrEmpty(value) || value.Trim().Length == 0)
                    continue;
                // SQLHelper.NeedsLikeClause chooses the form, either a LIKE clause whose pattern
                // MakeSQLStatementForWildCardSearch builds from the quote-safe value or an
                // equality. In both forms the text first passes through
                // MakeSQLStatementSafeQuotesAllowed before it sits between single quotes, giving
                // clauses shaped like table.City = '...' or table.Email LIKE '...'.
                if (SQLHelper.NeedsLikeClause(value))
                    searchParams.WhereClauses.Add(table + "." + parts[i, 0] + " LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(value.Trim())) + "'");
                else
                    searchParams.WhereClauses.Add(table + "." + parts[i, 0] + " = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(value.Trim()) + "'");
                added = true;
            }
            // False when every part is blank, and in that case WhereClauses is left as it was.
            return added;
        }

        /// <summary>
        /// The sales reps (user IDs and names) the second user list offers.
        /// </summary>
        protected virtual NameGUIDList GetAssociatedSalesReps()
        {
            // GetUsersToSalesRepIDsAndNames may yield null; an empty NameGUIDList takes its place,
            // so callers can enumerate the result without a null check.
            return m_oDataAccess.GetUsersToSalesRepIDsAndNames() ?? new NameGUIDList();
        }

        /// <summary>
        /// The search result row of a quote found by the local search.
        /// </summary>
        protected virtual QuoteSearchResult ConvertToSearchResult(clsQuotation quote)
        {
            // Copies the listed quote properties one by one into a new row; any other
            // QuoteSearchResult property keeps its default, and a null quote throws
            // NullReferenceException here.
            return new QuoteSearchResult
            {
                QuotationID = quote.QuotationID,
                QuoteNumber = quote.QuoteNumber,
                QuotationName = quote.QuotationName,
                ProjectName = quote.ProjectName,
                PONumber = quote.PONumber,
                DealerPONumber = quote.DealerPONumber,
                IntegrationID = quote.IntegrationID,
                IntegrationID2 = quote.IntegrationID2,
                ClientID = quote.ClientID,
                Status = quote.Status,
                ManufacturingStatus = quote.ManufacturingStatus,
                CreationDate = quote.CreationDate,
                LastServerUpdate = quote.LastServerUpdate,
                SiteMeasurementDate = quote.SiteMeasurementDate,
                Lot = quote.Lot,
                Block = quote.Block,
                Model = quote.Model,
                SalesRepCode = quote.SalesRepCode,
                ChildType = quote.ChildType,
                DealerVendors = quote.DealerVendors
            };
        }
    }

    /// <summary>
    /// The order statuses a queued-status search maps to (see DoFilter).
    /// </summary>
    public enum OrderStatus
    {
        /// <summary>
        /// The numbers are explicit, so reordering the members keeps them; casting any other
        /// integer, such as 4, yields an OrderStatus with no name, whose ToString is "4".
        /// </summary>
        InQueue = 3,
        InProduction = 6
    }

    /// <summary>
    /// None, 0, is the only member and also the type's default value, so a field of this type that
    /// is never assigned reads as None.
    /// </summary>
    public enum QueuedOrderStatus
    {
        None = 0
    }
}
