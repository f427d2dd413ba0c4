/*
 * Contract for objects serialized under a named, numbered version, which can convert themselves to
 * an earlier version and revert that conversion.
 */
namespace ZALDETIA.Versioning
{
    public interface IVersionConvertable
    {
        string VersioningName { get; }
        int VersioningNumber { get; }
        string ConversionData { get; }
        string GetVersionedSerialization();
        string GetVersionedSerialization(int? version);

        void ConvertToPreviousVersion(int? previousVersion);
        void RevertFromPreviousConversion(int? previousVersion);
    }
}
