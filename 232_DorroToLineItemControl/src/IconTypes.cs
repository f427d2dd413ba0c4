namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Types of icons
    /// </summary>
    public enum IconTypes
    {
        /// <summary>
        /// No icons available
        /// </summary>
        NoEvent,
        /// <summary>
        /// Line item note
        /// </summary>
        LineItemNotes,
        /// <summary>
        /// Price lock available for the line item
        /// </summary>
        PriceLock,
        /// <summary>
        /// Value added products associated with this line
        /// </summary>
        ValueAdd,
        /// <summary>
        /// Backorder
        /// </summary>
        Backorder,
        /// <summary>
        /// Is this a dealer vendor product
        /// </summary>
        DealerVendor,
        /// <summary>
        /// Is this a service item
        /// </summary>
        ServiceLine,
        /// <summary>
        /// Is this a installation item
        /// </summary>
        InstallationCharges,
        /// <summary>
        /// Is this a held item
        /// </summary>
        HeldItems,
        /// <summary>
        /// Is there an attachment with this line
        /// </summary>
        Attachments,

        /// <summary>
        /// Brands icon
        /// </summary>
        BrandsIcon


    }
}
