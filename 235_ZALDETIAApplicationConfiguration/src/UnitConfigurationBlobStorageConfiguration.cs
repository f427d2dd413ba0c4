/*
 * Extends the base blob storage settings with a key, passing storage kind, location and token to
 * the base class.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    public class UnitConfigurationBlobStorageConfiguration : BlobStorageConfiguration
	{
		public UnitConfigurationBlobStorageConfiguration(BlobStorageType storageLocation, string location, string token, string key) : 
			base(storageLocation, location, token)
		{
			UnitConfigurationKey = key;
		}

		public string UnitConfigurationKey { get; }
	}
}
