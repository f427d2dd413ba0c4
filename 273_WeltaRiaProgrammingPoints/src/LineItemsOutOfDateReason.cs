namespace WeltaRia.ProgrammingPoints
{
    using System;

    [Flags]
    public enum LineItemsOutOfDateReason
    {
        None = 0,
        PKVersionOutOfDate = 0x001,
        PricingOutOfDate = 0x002,
        /// <summary>
        /// 0x00C equals ClientStockUnitOutOfDate | CentralizedProductFilterRuleOutOfDate (0x004 |
        /// 0x008).
        /// </summary>
        Combinnation = 0x00C,
        ClientStockUnitOutOfDate = 0x0004,
        CentralizedProductFilterRuleOutOfDate = 0x008,
        LocaleOutOfDate = 0x0010,
        DiscountEffectiveDateRangesChanged = 0x0020,
        LeadTimesOutOfDate = 0x0040,
        TouchQuoteBuild = 0x0080
    }
}
