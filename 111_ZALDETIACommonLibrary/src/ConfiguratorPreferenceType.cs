// ConfiguratorPreferenceType: missing from the first commit; written from its callers. The kind of a configurator preference.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfiguratorPreferenceType
    {
        None = 0
    }
}
