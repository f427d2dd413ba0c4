// The configuration status of a line (missing from the first commit); stored as its number.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfigurationStatus
    {
        None = 0,
        Opened,
        // Members the business logic names (appended).
        CompletedNormally = 2
    }
}
