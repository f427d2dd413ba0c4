namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "BeforePartConfiguratorCustomConversion" programming point.
    /// Identifies direction we are converting specification data.
    /// </summary>
    public enum PartsConfiguratorCustomConversionDirection
    {
        /// <summary>
        /// Convert to custom specifications
        /// </summary>
        FromPartToLine,

        /// <summary>
        /// Convert from custom specifications
        /// </summary>
        FromLineToPart,
        // The configurator's screens (132) name the part-to-line conversion so.
        PartConfiguratorPartToLineItem = FromPartToLine
    }
}
