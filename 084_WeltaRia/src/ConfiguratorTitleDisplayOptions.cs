using System;

namespace WeltaRia
{
    /// <summary>
    /// What the configurator's window title shows besides the application name (the setting
    /// ParadigmPlusAppConfig.ConfiguratorTitleDisplayOptions; combine the flags).
    /// </summary>
    [Flags]
    public enum ConfiguratorTitleDisplayOptions
    {
        None = 0,
        IncludeQuoteNumber = 1,
        IncludeQuoteName = 2,
        IncludeCSUser = 4,
        IncludeClientIntegrationID = 8,
        IncludeClientName = 16
    }
}
