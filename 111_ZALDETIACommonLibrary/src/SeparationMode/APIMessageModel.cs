/*
 * Declares the enums for separation-mode messaging: the kind of key an API message carries, the
 * API path it targets, and the separation modes. Only Discount2Client and CalnoVioes are aliases;
 * every other member has its own number.
 */
namespace ZALDETIA.CommonLibrary.SeparationMode
{
    /// <summary>
    /// Values run from 0 to 49 in order. Discount2Client equals 46, so both spellings parse to the
    /// same key type.
    /// </summary>
    public enum ApiMessageKeyType
    {
        QuoteID = 0,
        LineItemID = 1,
        UserID = 2,
        LinkedToUserID = 3,
        ClientID = 4,
        LinkedToClientID = 5,
        TaxCodeID = 6,
        ShippingZoneID = 7,
        ShippingMethodID = 8,
        ShippingBranchID = 9,
        SalesTerritoryID = 10,
        SalesRepID = 11,
        PromotionID = 12,
        LinkToPromotionID = 13,
        PayTermID = 14,
        OrderTypeID = 15,
        InstallationChargeID = 16,
        GroupID = 17,
        LinkToGroupID = 18,
        DiscountID = 19,
        LinkToDiscountID = 20,
        DiscountCodeID = 21,
        CustomSetupChargeID = 22,
        CreditMemoID = 23,
        CreditMemoTypeID = 24,
        ClientContactID = 25,
        BusinessSegmentID = 26,
        BranchID = 27,
        CurrencyID = 28,
        ItemGroupID = 29,
        ItemLocationID = 30,
        ItemMasterID = 31,
        ItemMasterStandardCostingID = 32,
        ParentBranchID = 33,
        UnitsOfMeasureID = 34,
        VendorPartLocationID = 35,
        VendorID = 36,
        WorkstationID = 37,
        Route = 38,
        SecurityPermissionName = 39,
        ShippingCalendar = 40,
        ShippingCalendarRow = 41,
        ShippingCalendarAssociation = 42,
        ApplicationSecurityLevel = 43,
        ClientShippingDiscounts = 44,
        ClientToPayTerm = 45,
        Discounts2Client = 46,
        GroupToApplication = 47,
        ShipAddress = 48,
        UserToApplication = 49,
        Discount2Client = Discounts2Client,
    }

    /// <summary>
    /// Members are numbered implicitly from 0 to 5 in declaration order, so ERPAPI is the default
    /// and reordering changes every value.
    /// </summary>
    public enum APIMessageAPITargetPathType
    {
        ERPAPI,
        MasterDataAPI,
        AuthAPI,
        WebCalnoVio,
        Main,
        WebMP
    }


    /// <summary>
    /// Combined is 0, the value of an unset field. Remote takes 5, while CalnoVioes reuses 4.
    /// </summary>
    public enum SeparationMode
    {
        Combined = 0,
        OnPrem = 1,
        OffPrem = 2,
        Separated = 3,
        CalnoVio = 4,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Remote = 5,
        // Named by 009 (Form1).
        CalnoVioes = CalnoVio
    }
}
