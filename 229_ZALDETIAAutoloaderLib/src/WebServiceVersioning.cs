/*
 * Holds the fixed names that identify each of the two web services for versioning.
 */
namespace ZALDETIA.AutoloaderLib
{
  public class WebServiceVersioning
  {
    public const string AutoloaderServicesVersioningName = "AutoloaderServices";
    public const string SecureServicesVersioningName = "SecureServices";
  }
}
