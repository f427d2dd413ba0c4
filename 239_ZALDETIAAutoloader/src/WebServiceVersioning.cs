/*
 * Holds the names that identify the two versioned web services.
 */
namespace ZALDETIA.Autoloader
{
    public class WebServiceVersioning
    {
        public const string AutoloaderServicesVersioningName = "AutoloaderServices";
        public const string SecureServicesVersioningName = "SecureServices";
    }
}
