/*
 * Creates manual lines and the configurator view model behind the public interfaces, keeping the
 * concrete classes internal.
 */
namespace ZALDETIA.ManualLineConfigurator
{
    public static class ManualLineFactory
    {
        #region IManualLine

        public static IManualLine CreateManualLine()
        {
            return new ManualLine();
        }

        public static IManualLine BuildManualLine(string description = null, 
            double? customerPrice = null, 
            double? dealerPrice = null, 
            double? listPrice = null,
            int quantity = 0)
        {
            IManualLine manualLine = new ManualLine();

            manualLine.Description = description;
            manualLine.Quantity = quantity;
            // A null price argument leaves that property null. The default quantity of 0 fails the
            // line's own validation until it is changed.
            if (customerPrice.HasValue) manualLine.CustomerPrice = customerPrice.Value;
            if (dealerPrice.HasValue) manualLine.DealerPrice = dealerPrice.Value;
            if (listPrice.HasValue) manualLine.ListPrice = listPrice.Value;

            return manualLine;
        }

        #endregion

        #region IManualLineConfigurator

        public static IManualLineConfigurator CreateManualLineConfigurator(string directoryToConfigFiles, 
            int nextMinorLineNumber)
        {
            // The settings are read from the directory right away, so decryption or XML errors
            // surface from this call.
            return new ManualLineConfiguratorViewModel(new ManualLineConfigurationSettings(directoryToConfigFiles), nextMinorLineNumber);
        }

        #endregion

    }
}
