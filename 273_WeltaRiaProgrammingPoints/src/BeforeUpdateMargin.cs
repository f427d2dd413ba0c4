using System;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Says which level the margin update applies to: the quote, a line item master or one line
    /// item.
    /// </summary>
    public enum BeforeUpdateMarginParametersTypes
    {
        Quote,
        LineItemMaster,
        LineItem,
        ORDER_PRICING = 3,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        AfterWndCalculation = 4, BeforeUpdateMarginParametersTypesAlways, Normal,
        // Named by 233's line item info global change.
        LineItemInfo,
        CallUpdateMargin = 8,
        // Named by 078 QuoteHeaderControl2 (the same number in AfterUpdateMarginParametersTypes).
        DuringQuoteHeaderUpdate = 11,
        // Named by 123 baseMainControl (the same numbers in AfterUpdateMarginParametersTypes).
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

    /// <summary>
    /// Results a hook returns before a margin update.
    /// </summary>
    public class BeforeUpdateMarginResults
    {
        public bool ApplyTieredPricing { get; set; }
        public string ExtraDataString { get; set; }
        public object ExtraDataObject { get; set; }

        public BeforeUpdateMarginResults()
        {
            // Tiered pricing is applied unless a hook sets this false.
            ApplyTieredPricing = true;
            ExtraDataString = string.Empty;
            ExtraDataObject = null;
        }
    }

    public class BeforeUpdateMarginParameters : BaseLineItemProgrammingPointParams
    {
        public BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes type, clsQuotation quote, clsLineItemMaster lim, clsLineItem li, clsApplicationObject appobject,
            bool promotionsModified, bool usingTieredPromotion)
            : base(appobject, quote, lim, li)
        {
            Type = type;
            PromotionsModified = promotionsModified;
            // A fresh result object is made on each construction, so the default values hold until
            // a hook changes them.
            Results = new BeforeUpdateMarginResults();
            UsingTieredPromotion = usingTieredPromotion;
        }

        /// <summary>
        /// Shorter overload; the tiered promotion flag defaults to false.
        /// </summary>
        public BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes type, clsQuotation quote, clsLineItemMaster lim, clsLineItem li,
            clsApplicationObject appobject, bool promotionsModified)
            : this(type, quote, lim, li, appobject, promotionsModified, false)
        {
        }

        /// <summary>
        /// Shortest overload; both the promotions flag and the tiered flag default to false.
        /// </summary>
        public BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes type, clsQuotation quote, clsLineItemMaster lim, clsLineItem li,
            clsApplicationObject appobject)
            : this(type, quote, lim, li, appobject, false)
        {
        }

        public BeforeUpdateMarginParametersTypes Type { get; private set; }
        public bool PromotionsModified { get; private set; }
        public BeforeUpdateMarginResults Results { get; set; }
        public bool UsingTieredPromotion { get; set; }
    }
}
