/*
 * Holds the connection string and blob settings that HistoryService passes to both its SQL and
 * blob data-access classes.
 */
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.History
{
    public class HistoryServiceConfiguration
    {
        public clsApplicationConfiguration AppConfig { get; set; }
        /// <summary>
        /// Set only by a constructor.
        /// </summary>
        public string ConnectionString { get; private set; }
        public BlobStorageType StorageType { get; set; }
        public string Location { get; set; }
        public string Token { get; set; }

        /// <summary>
        /// Copies storage type, location and token from appConfig.HistoryConfiguration. With a null
        /// appConfig, Location and Token stay null, so blob setup would throw when building its
        /// Uri.
        /// </summary>
        public HistoryServiceConfiguration(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, string connectionString)
        {
            this.AppConfig = appConfig;
            this.ConnectionString = connectionString;
            if (appConfig != null)
            {
                StorageType = appConfig.HistoryConfiguration.StorageType;
                Location = appConfig.HistoryConfiguration.StorageLocation;
                Token = appConfig.HistoryConfiguration.Token;
            }
        }

        public HistoryServiceConfiguration(string connectionString, BlobStorageType blobStorageType, string location, string token)
        {
            this.ConnectionString = connectionString;
            this.StorageType = blobStorageType;
            Location = location;
            Token = token;
        }
    }
}
