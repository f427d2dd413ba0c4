namespace ZALDETIA.CommonLibrary.DealerVendor
{
    /// <summary>
    /// Active is 0, so the default value is Active.
    /// </summary>
    public enum DealerVendorStatus
    {
        Active = 0,
        InActive = 1
    }

    public enum DealerVendorType
    {
        /// <summary>
        /// FENMERO is 0, so the default vendor type is FENMERO.
        /// </summary>
        FENMERO = 0,
        Other = 1,
        Remote = 2,
        TwoStepDealer = 3,
        Integrated = Remote,
        None = 4,
        CachingOnly = 5,
        Own = 6,
        Parameters = 7,
        Service = 8,
        Vendor = 9,
        WorkTalk = 10,
        DealerQuote = 11,
    }
}
