namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Whether setup charges come from the system, are entered by hand, or both. Stored as integers in both XML and binary data, so the numeric values must not change.
    /// </summary>
    public enum CustomSetupChargeType
    {
        System,
        Manual,
        SystemAndManual,
        FreightPerPound,
        Other,
        // Named by 078 (CenterpointQuoteControls).
        VendorSetupCharge = 5, LocalDBSetupCharge, Value, Percentage
    }
}
