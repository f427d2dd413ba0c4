// ConfiguratorPreferenceType: the kind of a configurator preference.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfiguratorPreferenceType
    {
        None = 0
    }
}
