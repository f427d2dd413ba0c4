namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Status of the line item while being edited
    /// </summary>
    public enum LineItemDisplayStatus
    {
        /// <summary>
        /// Everything OK
        /// </summary>
        OK,
        
        /// <summary>
        /// Error
        /// </summary>
        Error,
        Collapsed = 2,
        Older = 3,
    }
}
