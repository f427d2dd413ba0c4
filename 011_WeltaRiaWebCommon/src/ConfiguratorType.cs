// The configurator types of the Configurators table: 0 is the window and door configurator whose brands carry PK
// versions (BrandVersions, SynchronizedPKBrandVersionInfo).
namespace WeltaRia.WebCommon
{
    public enum ConfiguratorType
    {
        ParadigmPlus = 0,
        // Named by 009 (Form1).
        EPCQuoter = 1
    }
}
