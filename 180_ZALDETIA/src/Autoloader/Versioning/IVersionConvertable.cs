using System;

namespace ZALDETIA.Autoloader.Versioning
{
    public interface IVersionConvertable
    {
        ///<summary>
        ///Returns the on disk name
        ///</summary>
        ///<remarks></remarks>
        string VersioningName { get; }

        ///<summary>
        ///Returns the version
        ///</summary>
        ///<remarks></remarks>
        int VersioningNumber { get; }

        ///<summary>
        ///a Conversion is a Serialization and versioning information and should be stored in the database as a seperate record from the Serialization. the conversion contains row data, and thus needs to be converted against the database records
        ///</summary>
        ///<remarks></remarks>
        string ConversionData { get; }

        ///<summary>
        ///The versioned serialization should serialize in the requested version, of simply return Serialization if its the current version for performance. Can throw ApplicationException if it cannot convert to the requested version, which would mean theres no previous version associated with the current version.
        ///</summary>
        ///<remarks>As object serializes itself, it deals with whatever property or serialization change +1 will bring us in which case it returns its Serialization functions</remarks>
        string GetVersionedSerialization();
        string GetVersionedSerialization(int? version);

        ///<summary>
        ///does the conversion deserializing the changes from the ConversionData and applying them to Serialization
        ///</summary>
        ///<remarks>1. assume the new deserialization and conversiondata, and the desired end point version of those parameters</remarks>
        void ConvertToPreviousVersion(int? previousVersion);

        ///<summary>
        ///does the conversion deserializing the changes from the ConversionData and applying them to Serialization
        ///</summary>
        ///<remarks>1. assume the new deserialization and conversiondata, and the desired end point version of those parameters</remarks>
        void RevertFromPreviousConversion(int? previousVersion);
    }
}
