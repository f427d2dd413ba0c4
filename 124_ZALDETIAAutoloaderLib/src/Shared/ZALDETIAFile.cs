/*
 * Collects the fixed names of the XML manifest and status files as constants, so all code that
 * reads or writes those files uses one spelling.
 */
namespace ZALDETIA.AutoloaderLib.Shared
{
    public class ZALDETIAFile
    {
        public const string PKManifestFileName = "PKManifest.xml";
        public const string ZALDETIAManifestFileName = "ZALDETIAManifest.xml";
        public const string AutoloaderStatusFileName = "AutoloaderStatus.xml";
        public const string AutoloaderManifestFileName = "AutoloaderManifest.xml";
        public const string ConfiguratorManifestFileName = "ConfiguratorManifest.xml";
    }
}
