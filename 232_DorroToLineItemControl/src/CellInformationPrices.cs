namespace DorroTo.LineItemControl
{
    using ZALDETIA.CommonLibrary;

    /// <summary>
    /// This class is used to store a reference a price box within the line item data
    /// </summary>
    public class CellInformationPrices : CellInformation
    {
        /// <summary>
        /// This is a public constructor for the CellPrice class
        /// </summary>
        /// <param name="type">The Column this cell is in</param>
        /// <param name="priceType">The type of price being represented, ie Client, agency, effective etc.</param>
        /// <param name="lineItemMasterID">The GUID of the LineItemMaster this column belongs to</param>
        /// <param name="lineItemID">The GUID of the lineitem this column belongs to, optional, based off the value of Type</param>
        public CellInformationPrices(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, System.Guid lineItemMasterID, System.Guid lineItemID)
            : this(type, priceType, lineItemMasterID, lineItemID, 0)
        {
        }

        /// <summary>
        /// This is a public constructor for the CellPrice class
        /// </summary>
        /// <param name="type">The Column this cell is in</param>
        /// <param name="priceType">The type of price being represented, ie Client, agency, effective etc.</param>
        /// <param name="lineItemMasterID">The GUID of the LineItemMaster this column belongs to</param>
        /// <param name="lineItemID">The GUID of the lineitem this column belongs to, optional, based off the value of Type</param>
        /// <param name="gridRowNumber">When this is a grid, then which column is it in?  Must use the grid row to access the implied lower prices</param>
        public CellInformationPrices(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, System.Guid lineItemMasterID, System.Guid lineItemID, int gridRowNumber)
        {
            // A GridRowNumber of 0 means the cell is not in a grid, and the four-argument
            // constructor passes 0. PriceType is fixed here by its private setter. GridRowNumber
            // has a public setter, so it can change after construction.
            this.ColumnType = type;
            this.LineItemMasterID = lineItemMasterID;
            this.LineItemID = lineItemID;
            this.PriceType = priceType;
            this.GridRowNumber = gridRowNumber;
        }

        /// <summary>
        /// The type of price being represented, ie Client, agency, effective etc.
        /// </summary>
        public LineItemDisplayPriceTypes PriceType { get; private set; }

        /// <summary>
        /// When this is a grid, then which column/row is it in?  Must use the grid row to access the implied lower prices
        /// </summary>
        /// <remarks>This value will come back zero if this is not in a grid</remarks>
        public int GridRowNumber { get; set; }
    }
}
