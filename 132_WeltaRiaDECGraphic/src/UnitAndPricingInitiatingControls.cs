namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Use this enum to specify which UX control initiated the main configurators
    /// Unit and Pricing control.
    /// Useful for control when we receive X request, update unit and pricing control.
    /// The values are a flags enum.
    /// </summary>
    public enum UnitAndPricingInitiatingControls
    {
        /// <summary>
        /// Used as flags, so combinations such as 3 (Performance | UnitTree) are possible even
        /// without a Flags attribute.
        /// </summary>
        None = 0,
        Performance = 1,
        UnitTree = 2
    }
}
