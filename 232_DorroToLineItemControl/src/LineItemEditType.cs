namespace DorroTo.LineItemControl
{
    /// <summary>
    /// The type of edit in which the dependent control is interested in hearing about
    /// </summary>
    public enum LineItemEditType
    {
        /// <summary>
        /// No event interested in listening to is required
        /// </summary>
        None,

        /// <summary>
        /// Master line quantity edited
        /// </summary>
        MasterQuantity,

        /// <summary>
        /// Line Quantity edited
        /// </summary>
        Quantity,

        /// <summary>
        /// Comment edited
        /// </summary>
        Comment,

        /// <summary>
        /// Dealer price edited
        /// </summary>
        DealerPrice,

        /// <summary>
        /// Customer price edited
        /// </summary>
        CustomerPrice,

        /// <summary>
        /// Line Number edited
        /// </summary>
        LineNumber,

        /// <summary>
        /// Item rejected by Rep and price edited
        /// </summary>
        Rejected,

        /// <summary>
        /// SKU Identifier edited
        /// </summary>
        SKUIdentifier,
        ChildQuantityChanged = 9,
        RoomChanged = 10,
        SKUIdentityChanged = 11,
    }
}
