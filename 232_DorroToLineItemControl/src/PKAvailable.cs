namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Enum for applying the PK Available Icon
    /// </summary>
    public enum PKAvailable
    {
        /// <summary>
        /// PKAvailable value is not set
        /// </summary>
        NotSet,
        /// <summary>
        /// PK is available by the manufacturer
        /// </summary>
        Available,
        /// <summary>
        /// PK is not available by the manufacturer
        /// </summary>
        NotAvailable
    }
}
