// DiscountCodesContext: which of a client's or contact's two discount code tables is meant (used by 106 and 121).
// Several names of one table share its value.
namespace ZALDETIA.CommonLibrary
{
    public enum DiscountCodesContext
    {
        /// <summary>The unit discount codes (ClientsToDiscountCodes, ContactsToDiscountCodes).</summary>
        Discount = 0,
        /// <summary>The customer list price codes (ClientsToCustomerListPriceCodes, ContactsToCustomerListPriceCodes).</summary>
        CustomerListPrice = 1,
        UnitDiscounts = Discount,
        Normal = Discount,
        DefaultDiscountCodes = Discount,
        QuoteLineDiscountAmount = Discount,
        Quote = Discount,
        FullDiscount = Discount,
        Factory = Discount,
        WebCustomerListPriceCodes = CustomerListPrice,
        CustomerPriceDiscountCodes = CustomerListPrice,
        FreightDealerPrice = CustomerListPrice,
        Customer = CustomerListPrice,
        PartialDiscount = CustomerListPrice,
        Site = CustomerListPrice,
        Pricing = CustomerListPrice,
        FinalBuild = Discount,
        Preferences = Discount,
        CustomListPrice = CustomerListPrice,
        DiscountCodes = Discount,
        CustomerListPriceCodes = CustomerListPrice,
        // Named by 009 (Form1).
        Line = 2
    }
}
