/*
 * Holds a blob storage type with an optional location and token, and reports through HasSettings
 * whether the values that type needs are present.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// <para>Stores the configuration details required for storing file blobs.</para>
    /// <para>Not all types require all arguments.</para>
    /// </summary>
    public class BlobStorageConfiguration
    {
        public BlobStorageConfiguration(BlobStorageType blobStorageType, string storageLocation, string token)
        {
            StorageType = blobStorageType;
            StorageLocation = storageLocation;
            Token = token;
        }

        public BlobStorageType StorageType { get; protected set; }

        public string StorageLocation { get; protected set; }

        public string Token { get; protected set; }

        /// <summary>
        /// NotSpecified gives false, and Azure needs both location and token to be non-blank, so an
        /// Azure entry with only a location gives false. Any other storage type throws
        /// NotImplementedException.
        /// </summary>
        public bool HasSettings
        {
            get
            {
                switch (StorageType)
                {
                    case BlobStorageType.NotSpecified:
                        return false;
                    case BlobStorageType.Azure:
                        return !string.IsNullOrWhiteSpace(StorageLocation) && !string.IsNullOrWhiteSpace(Token);

                    default:
                        throw new System.NotImplementedException(string.Format("{0}", StorageType));
                }
            }
        }
    }
}
