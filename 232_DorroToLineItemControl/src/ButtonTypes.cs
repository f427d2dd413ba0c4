namespace DorroTo.LineItemControl
{
    /// <summary>
    /// The type of button
    /// </summary>
    public enum ButtonTypes
    {
        /// <summary>
        /// No configured button
        /// </summary>
        None,
        /// <summary>
        /// Display the custom price for manufacturer cost
        /// </summary>
        ManufacturerCustomPriceForm,

        /// <summary>
        /// Display the custom price for dealer cost
        /// </summary>
        DealerCustomPriceForm,

        /// <summary>
        /// Display the custom price for customer cost
        /// </summary>
        CustomerCustomPriceForm,

        /// <summary>
        /// Expanded the line item control
        /// </summary>
        Expander,

        /// <summary>
        /// Expands the custom control
        /// </summary>
        CustomControlExpander
    }
}
