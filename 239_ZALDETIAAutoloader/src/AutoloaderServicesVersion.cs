using System;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Version number for the <b>AutoloaderServices</b> Web Service.
    /// <para>
    /// As new versions of the web service are created, update this class and the web method documentation with the new version changes
    /// </para>
    /// </summary>
    public enum AutoloaderServicesVersion
    {
        /// <summary>
        /// The first version of the AutoloaderServices webservice.
        /// <para>
        /// This is NOT an opened versioned webservice, so once this is released, any changes will be IMMEDIATELY released for everyone to use. 
        /// </para>
        /// </summary>
        Base = 1,

        //if your web services have changed, Add an extra version number here with a comment
        ///<summary>
        ///Version update for initial changes
        ///</summary>
        InitialChanges,

        /// <summary>
        /// Web service chances for performance optmizations for PK INFORMATION methods (GetServerConfiguratorManifest and GetCurrentConfiguratorPKInformation).
        /// </summary>
        PKInformationPerformanceChanges
    }

}
