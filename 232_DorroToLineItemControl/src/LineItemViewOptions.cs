namespace DorroTo.LineItemControl
{
    using ZALDETIA.CommonLibrary;

    /// <summary>
    /// This class is used to state the view currently being used as well as if the master lineitems need to show their child lineitems
    /// </summary>
    public class LineItemViewOptions
    {
        /// <summary>
        /// The view and child-line choice the user last left a quote with (WPFLineItemContainer.LineItemViewOption);
        /// held here, outside the WPF container, so that the main window clears it where WPF can't be loaded.
        /// </summary>
        public static LineItemViewOptions Kept { get; set; }

        /// <summary>
        /// LineItemControlView which is used for accessing an appropriate view SQL view of the appropriate LineItemMaster and LineItem data
        /// </summary>
        public LineItemControlViews LineItemControlView
        {
            get; 
            set; 
        }

        /// <summary>
        /// Whether or not LineItemMaster rows need to be displayed.  Since LineItemMaster rows contain all of the 
        /// data (or roll up all the data) for the children LineItems, in certain situations we don't need to show 
        /// the LineItemMaster because we only want to see the LineItem rows to avoid the duplication of data.
        /// </summary>
        public bool ShowLineItemChildren
        {
            // Both properties keep their defaults until set: false here, and the enum's zero value
            // for LineItemControlView.
            get; 
            set; 
        }
    }
}
