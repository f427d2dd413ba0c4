// AutoloaderManager's instance side (used by 009's main window and 019's PK management, which fetch PK versions a quote
// needs). It works through the Autoloader library (124) on the update server (remoteServer + autoloaderService) with
// the user's session, and through the local data access for what this machine already has. A PK download is done by the
// Autoloader itself (silently), as CheckForUpdates runs it.
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Brands;
using Lib = ZALDETIA.AutoloaderLib;

namespace ZALDETIA.AutoloaderMgr
{
    public partial class AutoloaderManager
    {
        private readonly Lib.AutoloaderLib m_oLib;
        private readonly clsDataAccess m_oLocalDataAccess;
        private readonly bool m_bRespectUserBrandAccess;
        private readonly Guid m_gUserID;
        private readonly string m_sSessionID;
        private readonly string m_sRemoteServer;
        private readonly string m_sAutoloaderService;
        private readonly string m_sSecureService;
        private readonly SessionCookie m_oSessionCookie;
        private readonly string m_sUserName;
        private readonly string m_sPassword;
        private bool m_bDownloadFailed;

        /// <summary>
        /// rootPKPath is where the PK versions live; the library works on the local database of the application's
        /// folder.
        /// </summary>
        public AutoloaderManager(string remoteServer, string autoloaderService, string secureService, string rootPKPath,
            clsDataAccess localDataAccess, Guid userID, string sessionID, string applicationName, bool respectUserBrandAccess,
            SessionCookie sessionCookie, string userName, string password)
        {
            m_oLocalDataAccess = localDataAccess;
            m_bRespectUserBrandAccess = respectUserBrandAccess;
            m_gUserID = userID;
            m_sSessionID = sessionID;
            m_sRemoteServer = remoteServer;
            m_sAutoloaderService = autoloaderService;
            m_sSecureService = secureService;
            m_oSessionCookie = sessionCookie;
            m_sUserName = userName;
            m_sPassword = password;

            m_oLib = new Lib.AutoloaderLib(AppDomain.CurrentDomain.BaseDirectory);
            m_oLib.RemoteServer1 = remoteServer;
            m_oLib.AutoloaderService = autoloaderService;
            m_oLib.SecureService = secureService;
            m_oLib.UpdateServer = remoteServer + autoloaderService;
            m_oLib.SessionID = sessionID;
            m_oLib.UserID = userID.ToString();
            m_oLib.Username = userName;
            m_oLib.Password = password;
            m_oLib.UpdateDataProviderType(false);
        }

        /// <summary>
        /// Puts the server's current transformation PK releases into the local database; false when the server could
        /// not be asked or the local table not written.
        /// </summary>
        public bool GetAndUpdateTransformationPKReleases()
        {
            Lib.SynchronizedPKBrandVersionInfoList releases;
            return m_oLib.GetCurrentTransformationPKInformation(out releases) && m_oLib.UpdateLocalSynchronizedPKBrandVersionInfo(releases);
        }

        /// <summary>The versions the server says the given versions depend on (the server's answer, versionIDs included).</summary>
        public bool GetAllRelatedVersions(List<Guid> versionsToProcess, ref List<Guid> versionIDList)
        {
            return m_oLib.GetAllRelatedVersions(versionsToProcess, ref versionIDList);
        }

        /// <summary>
        /// The packages the given PK versions need (each with its version ID when retrieveVersionIDs), as the server
        /// lists them; false (and the list null) when the server could not be asked.
        /// </summary>
        public bool GetAllRelatedVersions3(List<int> pkVersions, ref Lib.PKBrandDependenciesList dependencies, bool retrieveVersionIDs)
        {
            return m_oLib.GetAllRelatedVersions3(pkVersions.ToArray(), out dependencies, retrieveVersionIDs);
        }

        /// <summary>
        /// Closes the Autoloader log with its error summary when a download of this manager did not bring its PK.
        /// </summary>
        public void WriteErrorSummary()
        {
            if (m_bDownloadFailed)
                m_oLib.WriteErrorLogSummary();
        }

        /// <summary>
        /// Whether the version is on this machine with the brands asked for (all the user may use when brands is
        /// null); missingBrands gets the brands it lacks, null when the version itself is not here.
        /// </summary>
        public bool PKExists(Guid versionID, ref CPBrandList missingBrands, List<int> brands)
        {
            missingBrands = null;
            ZALDETIA.CommonLibrary.ConfiguratorStruct version = m_oLocalDataAccess.GetVersionInfo(versionID);
            if (version == null || version.Version != versionID)
                return false;
            CPBrandList missing;
            bool exists = m_oLocalDataAccess.CheckForPKVersion(version.ConfiguratorID, version.PKVersion, false, m_bRespectUserBrandAccess, brands, false, out missing);
            missingBrands = missing;
            return exists;
        }

        /// <summary>
        /// The server's version ID of PK pkVersion of the configurator; Guid.Empty and errorMessage set when the server
        /// has none or could not be asked.
        /// </summary>
        public Guid GetVersionID(Guid configuratorID, int configuratorVersion, int pkVersion, ref string errorMessage)
        {
            Guid versionID = Guid.Empty;
            string workingPath = string.Empty;
            int localDataAccessType = 0, pkType = 0, incrementalPKType = 0, compiledDLLType = 0;
            DateTime releaseDate = DateTime.MinValue;
            try
            {
                // IsSessionIdValid also sets up the library's server connection, which GetPKVersionInformation reads first.
                if (m_oLib.IsSessionIdValid() && m_oLib.GetPKVersionInformation(ref versionID, ref workingPath, configuratorID, configuratorVersion, pkVersion,
                        ref localDataAccessType, ref pkType, ref incrementalPKType, ref compiledDLLType, ref releaseDate) && versionID != Guid.Empty)
                    return versionID;
                errorMessage = "PK " + pkVersion + " was not found on " + m_oLib.UpdateServer;
            }
            catch (Exception ex)
            {
                errorMessage = "PK " + pkVersion + ": " + ex.Message;
            }
            return Guid.Empty;
        }

        /// <summary>
        /// Brings the version onto this machine: runs the Autoloader silently (it fetches the PK the user's quotes need
        /// from the server) and then looks for the version and brands. PKAlreadyExist when it was here before,
        /// NetworkFailure when the Autoloader could not run, VersionNotFound when it is still missing afterwards.
        /// </summary>
        public PKDownloadResult GetPKData(Guid versionID, CPBrandList missingBrands, List<int> brandsToDownload)
        {
            CPBrandList stillMissing = null;
            if (PKExists(versionID, ref stillMissing, brandsToDownload))
                return PKDownloadResult.PKAlreadyExist;

            bool complete, customDb;
            CheckForUpdates(null, AppDomain.CurrentDomain.BaseDirectory, m_sSessionID, m_sRemoteServer, m_sAutoloaderService, m_sSecureService,
                m_gUserID, false, "Centerpoint", false, false, out complete, out customDb, m_oSessionCookie, m_sUserName, m_sPassword);
            m_bDownloadFailed = true;
            if (!complete)
                return PKDownloadResult.NetworkFailure;

            m_oLocalDataAccess.ClearPKCache();
            m_bDownloadFailed = !PKExists(versionID, ref stillMissing, brandsToDownload);
            return !m_bDownloadFailed ? PKDownloadResult.Success : PKDownloadResult.VersionNotFound;
        }
    }
}
