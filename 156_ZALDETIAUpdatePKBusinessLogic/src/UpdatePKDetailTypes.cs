namespace ZALDETIA.UpdatePKBusinessLogic {
    #region UpdatePKDetailTypes
    /// <summary>
    /// Enumerated values of the different types of UpdatePKResult Details
    /// </summary>
    public enum UpdatePKDetailTypes {
        /// <summary>
        /// Order sets each member's numeric value, so append new kinds at the end.
        /// </summary>
        AttributeChange,
        PricingChange,
        Limitation,
        Error,
        PromotionChange,
    }
    #endregion
}
