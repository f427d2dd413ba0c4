/*
 * Converts part types in both directions between the configurator's own PartType enum and the
 * ProgrammingPoints PartConfiguratorPartType enum, matching Stock, NonStock and Custom by name.
 */
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.PartsConfigurator
{
    public class PartTypeUtils
    {
        /// <summary>
        /// Starts from Stock, so any input value not listed in the switch also comes back as Stock.
        /// </summary>
        public static PartType PartConfiguratorPartTypeToPartType(PartConfiguratorPartType inType)
        {
            PartType retVal = PartType.Stock;
            switch (inType)
            {
                case PartConfiguratorPartType.Stock:
                    retVal = PartType.Stock;
                    break;
                case PartConfiguratorPartType.NonStock:
                    retVal = PartType.NonStock;
                    break;
                case PartConfiguratorPartType.Custom:
                    retVal = PartType.Custom;
                    break;
                default:
                    break;
            }

            return retVal;
        }


        /// <summary>
        /// Starts from Stock, so a PartType value outside the three cases also maps to Stock. This
        /// gives the same result as the private mapping used in Part.
        /// </summary>
        public static PartConfiguratorPartType PartTypeToPartConfiguratorPartType(PartType inType)
        {
            PartConfiguratorPartType retVal = PartConfiguratorPartType.Stock;

            switch (inType)
            {
                case PartType.Stock:
                    retVal = PartConfiguratorPartType.Stock;
                    break;
                case PartType.NonStock:
                    retVal = PartConfiguratorPartType.NonStock;
                    break;
                case PartType.Custom:
                    retVal = PartConfiguratorPartType.Custom;
                    break;
            }

            return retVal;
        }
    }
}
