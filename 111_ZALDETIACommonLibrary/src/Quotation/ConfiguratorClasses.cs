// Which configurator class loads a line or a test; the primary one is the default.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfiguratorClasses
    {
        Primary = 0,
        Main = Primary,
        // The configurator's second class (ConfiguratorStruct.SecondaryClassName), as the configurator call loads it.
        Secondary = 1,
        LocalConfigurator = 2,
        // Named by 269 (PK testing: a test or group's configurator class).
        Undefined = 3, PKLIM, Configurator_NoPricing, ConfiguratorAssembly, Catalog, Blank
    }
}
