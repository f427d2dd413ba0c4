namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "AfterPartConfiguratorFormLoaded" programming point.
    /// This is the enum value that will be passed back by ref in the event parameters object
    /// to indicate the type of part being configured.
    /// </summary>
    public enum PartConfiguratorPartType
    {
        /// <summary>
        /// Stock Part
        /// </summary>
        Stock,

        /// <summary>
        /// Non-Stock Part
        /// </summary>
        NonStock,

        /// <summary>
        /// Custom part (custom programming point)
        /// </summary>
        Custom
    }
}
