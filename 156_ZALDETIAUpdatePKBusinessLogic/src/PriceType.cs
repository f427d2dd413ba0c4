namespace ZALDETIA.UpdatePKBusinessLogic {
    #region PriceType

    /// <summary>
    /// Stores the attribute value "PriceType" for PriceCode elements
    /// </summary>
    public enum PriceType {
        /// <summary>
        /// Members take their numeric value from position, so append new ones last.
        /// </summary>
        List,
        Manufacturer,
        Dealer,
        Customer,
        TwoStep,
        SummaryPrice,
    }

    #endregion
}
