using System;

namespace ZALDETIA.AutoloaderLib.Versioning
{
	/// <summary>
	/// Elements that are dependent on versioning can implement this interface
	/// so that they can be consumed by code that might need to serialize the object
	/// in order to send it over a service.
	/// In using this interface, developers need to be aware that the serialization of the object
	/// somewhere in this stream of manifest files may be affected, so they should take care to 
	/// modify the correct locations.
	/// This interface should NOT be used for manifest components common with QuotingApps 
	/// (Cultures, Pricing Rules, and HTMLTranslations)
	/// </summary>
	public interface IVersionConvertable
	{
		/// <summary>
		/// This is the assembly name for this class as it will unwrap on the client side.
		/// </summary>
		string VersioningName { get; }

		/// <summary>
		/// This is the number representing the current levle of this assembly name.
		/// Our implementation requires that the number start at 1 and increment
		/// by 1 every time there is a change to the method which returns the versowed
		/// serialization
		/// </summary>
		Int32 VersioningNumber { get; }

		/// <summary>
		/// This is the ConversionData, which should have a consistent serialization in both the past and present
		/// so that the web service can determine whether they want to convert the data to the past for a certain
		/// older client for backward compatibility.
		/// This is in no way required for the implementations of IVersionConvertable
		/// </summary>
		string ConversionData { get; }

		/// <summary>
		/// This method should be used to extract the correct unwrapped serialization for a given version.
		/// This version should match the VersioningNumber property.
		/// </summary>
		/// <returns></returns>
		string GetVersionedSerialization();

		/// <summary>
		/// This method should be used to extract the correct unwrapped serialization for a given version.
		/// This version should match the VersioningNumber property.
		/// </summary>
		/// <returns></returns>
		string GetVersionedSerialization(Int32? version);

		/// <summary>
		/// This method is used to convert the data to a non-current version on the webserver before we send it to clients
		/// that are unable to handle the new world.
		/// </summary>
		void ConvertToPreviousVersion(Int32? previousVersion);

		/// <summary>
		/// Counterpart of ConvertToPreviousVersion, taking the same nullable version.
		/// Implementations must handle a null previousVersion, since the signature permits it.
		/// VersioningNumber rises by one for every change to the versioned serialization, so the
		/// number passed here names the older form the object was converted to. Passing the same
		/// number given to the earlier conversion keeps the two steps matched.
		/// </summary>
		void RevertFromPreviousConversion(Int32? previousVersion);
	}
}
