namespace DorroTo.LineItemControl
{
    /// <summary>
    /// This class is used to hold references to a particular cell of LineItem data
    /// </summary>
    public class LineItemDisplayInformation
    {
        /// <summary>
        /// The LineItemMaster ID which the cell corresponds to
        /// </summary>
        public System.Guid LineItemMasterID { get; set; }

        /// <summary>
        /// The LineItem ID of the item in the LineItemMaster which the cell corresponds to
        /// </summary>
        public System.Guid LineItemID { get; set; }
    }
}
