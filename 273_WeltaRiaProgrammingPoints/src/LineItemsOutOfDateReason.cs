/*
 * Bit flags for why line items are out of date. Every member except None and Combinnation is a
 * single bit, from 0x1 up to 0x80000. That range fits easily in an int. Combinnation is not a bit
 * of its own: it equals ClientStockUnitOutOfDate | CentralizedProductFilterRuleOutOfDate.
 */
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
        /// 0x00C = 0x004 | 0x008, so setting Combinnation sets both reasons, and either one alone
        /// makes HasFlag(Combinnation) false.
        /// </summary>
        Combinnation = 0x00C,
        ClientStockUnitOutOfDate = 0x0004,
        CentralizedProductFilterRuleOutOfDate = 0x008,
        LocaleOutOfDate = 0x0010,
        DiscountEffectiveDateRangesChanged = 0x0020,
        LeadTimesOutOfDate = 0x0040,
        TouchQuoteBuild = 0x0080,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        IsDealerLine = 0x100, IsLeadTimePriceProjected = 0x200, IsLockedLine = 0x400, IsOOSLine = 0x800, IsOutOfDate = 0x1000, MIN_PKVERSION = 0x2000,
        DealerPricingLogicHasChanged = 0x4000,
        // Named by 009 (Form1).
        CultureChange = 0x8000, LineItemMissingPK = 0x10000, MissingPKDownload = 0x20000, PKVersionNotFound = 0x40000, Update = 0x80000
    }
}
