namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// The default result leaves ForceUpdatePricingCall false, so the skip flag applies unless an
    /// add-in sets it.
    /// </summary>
    public class BeforeSpecialOrderUnitUpdatePricingResult
    {
        /// <summary>
        /// Used to override "pkData.lSkipPriceUpdateOnThisEdit" when it is set to True
        ///   This is useful when you need to simulate multi-group price updates, but with only a single group
        /// </summary>
        public bool ForceUpdatePricingCall { get; set; }
    }
}
