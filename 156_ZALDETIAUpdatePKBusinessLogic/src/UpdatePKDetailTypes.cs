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
        // The names the update window (154) gives them.
        AttributeChanges = AttributeChange,
        PricingChanges = PricingChange,
        Limitations = Limitation,
        Errors = Error,
        PromotionChanges = PromotionChange,
    }
    #endregion
}
