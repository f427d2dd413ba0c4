namespace WeltaRia
{
    /// <summary>
    /// Specifies the type of window and door configurator
    /// </summary>
    public enum WindowAndDoorConfiguratorTypes
    {
        /// <summary>
        /// Not specified
        /// </summary>
        NotSpecified = 0,

        /// <summary>
        /// Standard configurator
        /// </summary>
        Standard = 1,

        /// <summary>
        /// Sunroom configurator
        /// </summary>
        Sunroom = 2,
    }
}
