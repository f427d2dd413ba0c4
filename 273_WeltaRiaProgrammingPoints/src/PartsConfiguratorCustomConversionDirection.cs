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
        FromLineToPart
    }
}
