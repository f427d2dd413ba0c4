/*
 * Holds the inputs given to custom client and client shipping tab pages: the client one wraps an
 * application object, and the shipping one a remote SQL data access object plus application
 * configuration.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.AdministrativeUI.CustomUI
{
    public class CustomClientParameters
    {
        public CustomClientParameters(clsApplicationObject appObject)
        {
            AppObject = appObject;
        }
        public clsApplicationObject AppObject { get; set; }
        public string TabPageDisplayName { get; set; }
    }

    public class CustomClientShippingParameters
    {
        public CustomClientShippingParameters(ARemoteDataAccessSQL remoteDataAccess, clsApplicationConfiguration appConfig)
        {
            this.RemoteDataAccess = remoteDataAccess;
            AppConfig = appConfig;
        }

        public ARemoteDataAccessSQL RemoteDataAccess { get; set; }
        public clsApplicationConfiguration AppConfig { get; set; }
        /// <summary>
        /// Neither constructor sets the display name, so it stays null until assigned.
        /// </summary>
        public string TabPageDisplayName { get; set; }
    }
}
