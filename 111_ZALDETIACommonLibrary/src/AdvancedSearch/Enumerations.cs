/*
 * Supplies the fixed pieces of an advanced quote search: SQL join fragments that hang other tables
 * off Quotes, a flag set naming which joins a query needs, and codes for result fields, input
 * field types and search errors. Each join fragment starts with a space, so appending it to
 * earlier SQL text keeps the two apart. The flag values are distinct bits, so any mix of joins
 * fits in one integer.
 */
using System;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    /// <summary>
    /// Every fragment joins its table straight to Quotes, except DealerVendors, which goes through
    /// LineItemMaster, and ClientShipAddresses, which goes through Clients.
    /// </summary>
    public static class FindQuoteJoins
    {
        public const string User_InnerJoin_Text = @" INNER JOIN dbo.Users ON Quotes.UserID = Users.UserID ";
        public const string User_LeftJoin_Text = @" LEFT JOIN dbo.Users ON Users.UserID = Quotes.UserID ";
        public const string Client_InnerJoin_Text = @" INNER JOIN dbo.Clients ON Quotes.ClientID = Clients.ClientID ";
        public const string Client_LeftJoin_Text = @" LEFT JOIN dbo.Clients ON Quotes.ClientID = Clients.ClientID";
        /// <summary>
        /// Joins Clients with an inner join and then ClientsShipAddresses with a left join, so a
        /// client with no ship address still keeps its quotes.
        /// </summary>
        public const string ClientSubClients_InnerJoin_Text = @" INNER JOIN dbo.Clients ON Quotes.ClientID = Clients.ClientID LEFT JOIN dbo.ClientsShipAddresses ON Clients.ClientID = ClientsShipAddresses.ClientID ";
        public const string DealerVendorQuotes_InnerJoin_Text = @" INNER JOIN dbo.DealerVendorQuotes ON Quotes.QuoteID = DealerVendorQuotes.QuoteID ";
        public const string LineItemMaster_InnerJoin_Text = @" INNER JOIN dbo.LineItemMaster ON Quotes.QuoteID = LineItemMaster.QuoteID ";
        /// <summary>
        /// Carries its own LineItemMaster join, because DealerVendors is reached only through
        /// LineItemMaster.DealerVendorID.
        /// </summary>
        public const string DealerVendors_InnerJoin_Text = @" INNER JOIN dbo.LineItemMaster ON Quotes.QuoteID = LineItemMaster.QuoteID INNER JOIN dbo.DealerVendors ON DealerVendors.ID = LineItemMaster.DealerVendorID ";
        public const string QuoteShippingAddress_InnerJoin_Text = @" INNER JOIN dbo.QuoteShippingAddress ON Quotes.QuoteID = QuoteShippingAddress.QuoteID ";
        public const string QuoteShippingAddress_LeftJoin_Text = @" LEFT JOIN dbo.QuoteShippingAddress ON Quotes.QuoteID = QuoteShippingAddress.QuoteID ";
        public const string QuoteContact_LeftJoin_Text = @" LEFT JOIN dbo.QuoteContact ON Quotes.QuoteID = QuoteContact.QuoteID ";
        public const string SalesRep_InnerJoin_Text = @" INNER JOIN dbo.SalesRep ON Quotes.SalesRepCode = SalesRep.SalesRepCode ";
        public const string QuoteBillingAddress_InnerJoin_Text = @" INNER JOIN dbo.QuoteBillingAddress ON Quotes.QuoteID = QuoteBillingAddress.QuoteID ";
        public const string CustomOrderVerification_LeftJoin_Text = @" LEFT JOIN dbo.CustomOrderVerification ON Quotes.QuoteID = CustomOrderVerification.QuoteID ";
        public const string WBCProductCategoryToQuote_LeftJoin_Text = @" LEFT JOIN dbo.WBCProductCategoryToQuote ON Quotes.QuoteID = WBCProductCategoryToQuote.QuoteID ";
        public const string CustomerProjectInformation_LeftJoin_Text = @" LEFT JOIN dbo.CustomerProjectInformation ON Quotes.QuoteID = CustomerProjectInformation.QuoteID ";
        public const string QuoteSoldToBillingAddress_InnerJoin_Text = @" INNER JOIN dbo.QuoteSoldToBillingAddress ON Quotes.QuoteID = QuoteSoldToBillingAddress.QuoteID ";
        public const string QuoteSoldToShippingAddress_InnerJoin_Text = @" INNER JOIN dbo.QuoteSoldToShippingAddress ON Quotes.QuoteID = QuoteSoldToShippingAddress.QuoteID ";
        public const string QuoteSoldToJobInfoAddress_InnerJoin_Text = @" INNER JOIN dbo.QuoteSoldToJobInfoAddress ON Quotes.QuoteID = QuoteSoldToJobInfoAddress.QuoteID ";
    }


    /// <summary>
    /// Each member is its own power of two, so members combine with | and are tested with &amp;;
    /// for example Clients | SalesRep gives 1 + 128 = 129, and None (0) means no extra join.
    /// </summary>
    [Flags]
    public enum RequiredJoins
    {
        None = 0,
        Clients = 1,
        Users = 2,
        DealerVendorQuote = 4,
        DealerVendors = 8,
        LineItemMaster = 16,
        QuoteShippingAddress = 32,
        ClientsShippingAddress = 64,
        SalesRep = 128,
        QuoteBillingAddress = 256,
        CustomOrderVerification = 512,
        WBCProductCategoryToQuote = 1024,
        CustomerProjectInformation = 2048,
        QuoteSoldToBillingAddress = 4096,
        QuoteSoldToShippingAddress = 8192,
        QuoteSoldToJobInfoAddress = 16384
    }


    /// <summary>
    /// The explicit numbers fix each member's integer value, so reordering the members leaves
    /// stored or compared values unchanged.
    /// </summary>
    public enum ResultFieldType
    {
        Exclude = 0,
        NotVisible = 1,
        Visible = 2,
        VisibleCheckbox = 3,
        Radio = 4,
        QuoteSearchResult = 5,
        Comparison = 6,
        ftAlias = 7,
        ftBoolean = 8
    }

    /// <summary>
    /// NoError is 0, so the default value of this enum means no error.
    /// </summary>
    public enum SearchResultErrorCode
    {
        NoError = 0,
        UnknownError = 1,
        EmptySearch = 2,
        MaybeCapped = 3,
        TooManyResults = 4
    }

    /// <summary>
    /// The values run from 0 to 15 with no gaps; ftNone is the last one, not 0.
    /// </summary>
    public enum FieldType
    {
        EditText = 0,
        TextBoxWithCheckBox = 1,
        DropDownYesNo = 2,
        DateTimeRange = 3,
        DropDownClient = 4,
        DropDownUser = 5,
        DropDownTrueFalse = 6,
        CustomDropDownTrueFalse = 7,
        DropDownEnum = 8,
        Combobox = 9,
        Integer = 10,
        InverseBoolean = 11,
        OrdersOnlyInverseBool = 12,
        WBCTypeDesc = 13,
        ftQuoteStatusInt = 14,
        ftNone = 15
    }

    /// <summary>
    /// As a struct it is copied when assigned; a default instance has Guid.Empty and null strings.
    /// </summary>
    public struct ClientShipAddress
    {
        public Guid ClientID;
        public string JDECustomerNumber;
        public string DASCustShippingNumber;
    }
}
