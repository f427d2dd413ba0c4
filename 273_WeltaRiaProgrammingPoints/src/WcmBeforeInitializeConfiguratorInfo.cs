/*
 * Gives a programming point the configurator struct and a brand ID before the configurator is
 * initialized; both are stored as passed and can be replaced through their setters.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
namespace WeltaRia.ProgrammingPoints
{
    public class WcmBeforeInitializeConfiguratorInfo : BaseProgrammingPointParams 
    {
        public WcmBeforeInitializeConfiguratorInfo(clsApplicationObject appObject, ConfiguratorStruct config, int brandID) : base(appObject) 
        {
            ConfigStruct = config;
            BrandID = brandID;
        }

        public ConfiguratorStruct ConfigStruct { get; set; }
        public int BrandID { get; set; }
    }
}
