namespace DorroTo.LineItemControl
{
    using ZALDETIA.CommonLibrary;

    /// <summary>
    /// This class is used to hold references to a particular cell of LineItem data
    /// </summary>
    /// <remarks>
    /// Currently used for button controls on LineItem display
    /// </remarks>
    public class CellInformationButtons : CellInformation
    {
        /// <summary>
        /// This is a public constructor for the CellButton class
        /// </summary>
        /// <param name="type">The Column this cell is in</param>
        /// <param name="buttonType">The type of button</param>
        /// <param name="lineItemMasterID">The GUID of the LineItemMaster the cell is references to.</param>
        /// <param name="lineItemID">The GUID of the lineItem the button references, if applicable</param>
        public CellInformationButtons(LineItemDisplayColumns type, ButtonTypes buttonType, System.Guid lineItemMasterID, System.Guid lineItemID )
        {
            // ButtonType has a private setter, so it is fixed here. ColumnType and both IDs come
            // from the base classes, and the IDs stay publicly settable afterwards.
            this.ColumnType = type;
            this.LineItemMasterID = lineItemMasterID;
            this.LineItemID = lineItemID;
            this.ButtonType = buttonType;
        }

        /// <summary>
        /// The type of button represented
        /// </summary>
        public ButtonTypes ButtonType { get; private set; }
    }
}
