/*
 * Result holder with one settable configurator struct and no base class.
 */
using ZALDETIA.CommonLibrary;
namespace WeltaRia.ProgrammingPoints
{
    public class WcmBeforeInitializeConfiguratorResult 
    {
        public ConfiguratorStruct ConfigStruct { get; set; }
    }
}
