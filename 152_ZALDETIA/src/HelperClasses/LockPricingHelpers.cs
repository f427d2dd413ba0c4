// LockPricingHelpers, used by 233 PricingGlobalChanges and 078 MasterControlQoute:
// whether a pricing change reprices a line of the given configurator type, which matters for lines with locked manufacturer prices.
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.HelperClasses
{
    public static class LockPricingHelpers
    {
        /// <summary>
        /// True when lines of this configurator type take their price from the manufacturer's pricing and so are repriced;
        /// blank, non-catalog and manual lines are priced by hand.
        /// </summary>
        public static bool UpdatePricingFor(ConfiguratorTypes configuratorType)
        {
            return configuratorType != ConfiguratorTypes.Blank && configuratorType != ConfiguratorTypes.NCPCatalog
                && configuratorType != ConfiguratorTypes.ManualLineType;
        }
    }
}
