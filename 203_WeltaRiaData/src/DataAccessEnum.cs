namespace WeltaRia.Data
{
    /// <summary>
    /// Local mode is used by the developer
    /// Local mode occurs when a web service accesses the database locally
    /// </summary>
    public enum DataAccessModes
    {
        Local,

        Remote,
        
        Mixed,

        None
    }

    public enum EdgeInterpolation
    {
        RoundUpLowerMaxValueUpper,

        InterpolateLowerMaxValueUpper,

        MaxValueLowerAndUpper,

        NoEdgeInterpolation,
        AllDims,
        Banned,
        BestFit,
        Closest,
        ZeroPad,
        NoInterpolation = NoEdgeInterpolation
    }

    public enum DeferredConversion
    {
        /// <summary>
        /// Numbering starts at 1, so the default value 0 matches no member.
        /// </summary>
        LineItemsIdentity = 1,
        LineItemPriceMods,
        LineItemCustomerPriceMods,
        MD5Hash
    }
}
