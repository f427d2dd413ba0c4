namespace ZALDETIA.ProductConfigurator360
{
    /// <summary>
    /// Creates ProductConfigurator360Line's
    /// </summary>
    /// <remarks>Using a factory pattern hides exactly how the objects are constructed from the client</remarks>
    public static class ProductConfigurator360LineFactory
    {
        /// <summary>
        /// Creates a ProductConfigurator360Line
        /// </summary>
        /// <returns></returns>
        public static IProductConfigurator360Line CreateProductConfigurator360Line()
        {
            return new ProductConfigurator360Line();
        }

        /// <summary>
        /// Null prices are left unset rather than assigned. The default quantity of 0 fails
        /// validation.
        /// </summary>
        public static IProductConfigurator360Line BuildProductConfigurator360Line(string description = null
            , double? customerPrice = null
            , double? dealerPrice = default(double?)
            , int quantity = 0
            , double? listPrice = default(double?))
        {
            IProductConfigurator360Line line = new ProductConfigurator360Line();
            line.Description = description;
            line.Quantity = quantity;
            if (customerPrice.HasValue)
            {
                line.CustomerPrice = customerPrice.Value;
            }
            if (dealerPrice.HasValue)
            {
                line.DealerPrice = dealerPrice.Value;
            }
            if (listPrice.HasValue)
            {
                line.ListPrice = listPrice.Value;
            }
            return line;
        }

        /// <summary>
        /// Creates an instance of the <see cref="IProductConfigurator360"/>
        /// </summary>
        /// <param name="directoryToConfigFiles">Path to the <see cref="ProductConfigurator360"/> config files</param>
        /// <param name="nextMinorLineNumber">The new line minor line number</param>
        /// <returns></returns>
        public static IProductConfigurator360 CreateProductConfigurator360(
            string directoryToConfigFiles,
            int nextMinorLineNumber)
        {
            // Building the settings reads and decrypts the config files right away, so a missing
            // directory or a bad file throws here.
            return new ProductConfigurator360ViewModel(new ProductConfigurator360Settings(directoryToConfigFiles), nextMinorLineNumber);
        }
    }
}
