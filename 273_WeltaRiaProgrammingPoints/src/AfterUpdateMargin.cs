using System;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Says which level the finished margin update applied to: the quote, a line item master or one
    /// line item.
    /// </summary>
    public enum AfterUpdateMarginParametersTypes
    {
        Quote,
        LineItemMaster,
        LineItem,
        ORDER_PRICING = 3,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        AfterUpdateMarginParametersTypesAlways = 4, AfterWndCalculation, Normal,
        // Named by 123 baseShippingControl (the margin update around the shipping change).
        BEFOR_UPDATES, AFTER_UPDATES,
        // Named by 233's line item info global change.
        LineItemInfo,
        CallUpdateMargin = 10,
        // Named by 078 QuoteHeaderControl2 (the same number in BeforeUpdateMarginParametersTypes).
        DuringQuoteHeaderUpdate = 11,
        // Named by 123 baseMainControl (the same numbers in BeforeUpdateMarginParametersTypes).
        OnMarkupTypeChange = 12, RunningUpdatePK = 13,
        // Named by 009 (WeltaRia.ClientApplication).
        CopyLineItemMaster = 14, CopyLineItem = 15, NEWITEM = 16,
        // Named by 009 (WeltaRia.ClientApplication).
        TouchQuoteAddQuantity = 34,
        // Named by 078 (MasterControl: the margin of a child line).
        UpdateMarginForChildLineItem = 35,
        // Named by 078 (FormSpecialOrder: a special order line's price).
        QuoteSpecialOrder = 36,
        CtrCustomPricing = 37,
        GlobalPricingChanges = 38,
        LinePriceChanged = 39,
        UpdateMarginSingleLIM = 40,
        // Named by 070 (LineItemInfo: a margin update from the line item info window).
        UpdateMarginFromQuote_LineItem = 41,
        UpdateMarginFromQuote_LineItemMaster = 42,
    }

    public class AfterUpdateMarginParameters : BaseLineItemProgrammingPointParams
    {
        public AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes type, clsQuotation quote, clsLineItemMaster lim, clsLineItem li,
            clsApplicationObject appobject, bool usingTieredPromotion)
            : base(appobject, quote, lim, li)
        {
            Type = type;
            UsingTieredPromotion = usingTieredPromotion;
        }

        /// <summary>
        /// Shorter overload; the tiered promotion flag defaults to false.
        /// </summary>
        public AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes type, clsQuotation quote, clsLineItemMaster lim, clsLineItem li,
            clsApplicationObject appobject)
            : this(type, quote, lim, li, appobject, false)
        {
        }

        public AfterUpdateMarginParametersTypes Type { get; private set; }
        public bool UsingTieredPromotion { get; set; }
    }
}
