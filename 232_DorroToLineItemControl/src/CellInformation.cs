namespace DorroTo.LineItemControl
{
    using ZALDETIA.CommonLibrary;

    /// <summary>
    /// This class is used to hold references to a particular cell of LineItem data
    /// </summary>
    public class CellInformation : LineItemDisplayInformation
    {
        /// <summary>
        /// Constructor used by derived classes that set the column data themselves
        /// </summary>
        protected CellInformation()
        {
        }

        /// <summary>
        /// Constructor used to create LineItemDisplayObject that contains column specific data
        /// </summary>
        /// <param name="type">Type of column the data resides in</param>
        /// <param name="lineItemMasterID">GUID for LineItemMaster</param>
        /// <param name="lineItemID">GUID for LineItem</param>
        public CellInformation(LineItemDisplayColumns type, System.Guid lineItemMasterID, System.Guid lineItemID)
        {
            // The protected parameterless constructor leaves ColumnType at its enum default and
            // both IDs at Guid.Empty until a derived class sets them. ColumnType can only be set
            // here or in derived classes.
            this.ColumnType = type;
            this.LineItemMasterID = lineItemMasterID;
            this.LineItemID = lineItemID;
        }

        /// <summary>
        /// Type of column the data resides in
        /// </summary>
        public LineItemDisplayColumns ColumnType { get; protected set; }
    }
}
