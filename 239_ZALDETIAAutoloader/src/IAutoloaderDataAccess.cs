/*
 * Contract for the autoloader's calls to its remote web services: authentication, manifests,
 * chunked file and database downloads, version lookups, and usage reporting. Most members take the
 * target server and session explicitly as UpdateServer and SessionID, usually as the last two
 * arguments, so a caller can pick a server per call. Results mostly come back through ref or out
 * parameters while the AutoloaderReturnCode return value carries the outcome; members returning
 * bool, string, byte[] or void give no such code.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.Autoloader
{
    public interface IAutoloaderDataAccess
    {
        /// <summary>
        /// Takes the candidate server list and a secure service value; several members later take
        /// no server argument at all, such as GetCenterpointDBPassword, GetClients and the
        /// parameterless IsAlive.
        /// </summary>
        void Init(List<string> WebServers, string secureService);

        /// <summary>
        /// The caller must assign userID, sessionID and passwordExpirationDate before the call
        /// because they are ref; the result is only a bool, so reasons such as UserLocked or
        /// PasswordExpired cannot come back through this signature.
        /// </summary>
        bool AuthenticateUserSimple(string username, string password, ref Guid userID, ref string sessionID,
                                    string AuthenticationKey, ref DateTime passwordExpirationDate);

        /// <summary>
        /// Takes userID as a string while most other members take a Guid, so a Guid must be
        /// converted by the caller.
        /// </summary>
        string GetUserSettings(string sUpdateServer, string sSessionID, string userID);

        bool IsAlive();

        /// <summary>
        /// Returns nothing itself; the only result is the ref string, and no failure code is
        /// reported through the signature.
        /// </summary>
        void GetClients(Guid UserID, ref string oC);

        string GetDataCacheOptions(Guid UserID, Guid MachineID);


        /// <summary>
        /// this method exists because it isn't possible to have new methods on the old web services.
        /// what we do is pass an xml document to this web service, which is then parsed as necessary to call new methods in this interface
        /// </summary>
        /// <param name="inputParams">the xml input params</param>
        /// <param name="outputParams">the xml output params</param>
        AutoloaderReturnCode InitializeVersioning(string inputParams, out string outputParams);

        //checks an update server to see if the upate server is off quote
        AutoloaderReturnCode CanAutoloaderDownload(string UpdateServer, string SessionID, out bool canAutoload);
        bool IsAlive(string bestserver);
        //return whether user has an active session on the server: return false if user is not login or session expire
        bool IsLoggedInRemotely(string bestServer, string SessionID);

        /// <summary>
        /// Because installs is out, an implementation must assign it on every normal return, even
        /// when the code is not Success.
        /// </summary>
        AutoloaderReturnCode DownloadListOfApplicationInstalls(string UpdateServer, string SessionID, Guid userID, out string installs);

        AutoloaderReturnCode GetServerManifest(ref string serverManifest, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, Guid userID, string UpdateServer, string SessionID);

        /// <summary>
        /// Fills three ref outputs in one call; configuratorID is a string here although
        /// GetCurrentConfiguratorVersion and GetCurrentPKVersion take a Guid.
        /// </summary>
        AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion, string UpdateServer, string SessionID);

        /// <summary>
        /// Base of a family of four PK manifest calls; the other three add an sBrand argument after
        /// SessionID.
        /// </summary>
        AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID);
        /// <summary>
        /// Identical parameter list to the unzipped and patch variants, so calling the wrong one of
        /// the three compiles without error.
        /// </summary>
        AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand);
        AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand);
        AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand);

        /// <summary>
        /// size is an int, so the reported size is limited to 2,147,483,647 bytes.
        /// </summary>
        AutoloaderReturnCode GetFileSize(ref int size, string filename, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer, string SessionID);

        /// <summary>
        /// IsBase64 is out and so assigned on every normal return;
        /// GetSqlToAccessFileChunkNZipFromServer takes the same database, table, internal-user,
        /// filter and version arguments plus a Base64 flag and a ChunkNumber.
        /// </summary>
        AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, out bool IsBase64);

        /// <summary>
        /// Obsolete with no message, so uses still compile, with a warning rather than an error.
        /// </summary>
        [Obsolete()]
        AutoloaderReturnCode GetXMLRowUpdates(ref List<string> XMLUpdates, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID);

        /// <summary>
        /// Same inputs as GetXMLRowUpdates but returns the updates as one ref string instead of a
        /// List&lt;string&gt;.
        /// </summary>
        AutoloaderReturnCode GetListOfXMLRowUpdates(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID);

        /// <summary>
        /// Returns the bytes directly with no return code; offset and length are int, so a single
        /// request cannot address past 2,147,483,647.
        /// </summary>
        byte[] GetFileChunk(string fileName, int offset, int length, string UpdateServer, string SessionID);

        byte[] GetFileChunkNZip(string fileName, string UpdateServer, string SessionID);

        /// <summary>
        /// Addressed by update number and ChunkNumber; the NoChunk variant takes only the update
        /// number, server and session.
        /// </summary>
        byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, bool Base64);

        byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, string UpdateServer, string SessionID);

        /// <summary>
        /// Needs the same table selection arguments as GetTotalFileChunkForSQLToAccess, plus the
        /// chunk number and Base64 flag.
        /// </summary>
        byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, string TableName, bool IsForInternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, bool Base64);

        /// <summary>
        /// FileZipType is ref, so the caller supplies a value and the implementation may change it
        /// alongside the returned bytes.
        /// </summary>
        byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion, string UpdateServer, string SessionID);

        [Obsolete()]
        AutoloaderReturnCode GetCurrentReportingDBVersion(ref int dbVersion, string UpdateServer, string SessionID);

        /// <summary>
        /// Takes no UpdateServer, unlike GetReportingDBPassword, so the server it contacts is not
        /// chosen by this call.
        /// </summary>
        AutoloaderReturnCode GetCenterpointDBPassword(out string Password, string SessionID);

        AutoloaderReturnCode GetReportingDBPassword(out string Password, string UpdateServer, string SessionID);

        /// <summary>
        /// Carries two separate ref return codes, one for the reporting version and one for the
        /// vendor names, so each part can fail independently while the method itself returns void.
        /// </summary>
        void GetReportingDBVersionAndPKVendors(ref AutoloaderReturnCode reportingReturnCode, ref int reportingVersion, ref AutoloaderReturnCode vendorReturnCode, ref string[] vendorBackendNames, string updateServer, string sessionID);

        /// <summary>
        /// Combines in one call what GetCurrentConfiguratorVersion and GetCurrentPKVersion return
        /// separately for the same ConfiguratorID, UserID and CheckTestPK, and adds the user's
        /// brand access.
        /// </summary>
        AutoloaderReturnCode GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, Guid ConfiguratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, Guid configuratorID, Guid UserID, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, Guid configuratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetPKVersion2(ref string VersionXML, Guid versionID, string UpdateServer, string SessionID);

        /// <summary>
        /// SessionID is not last here: PKDependenciesXML follows it, so positional callers must
        /// pass it after the server and session.
        /// </summary>
        AutoloaderReturnCode GetVersionID2(Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, string UpdateServer, string SessionID, ref string PKDependenciesXML);

        AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams, string UpdateServer, string SessionID);
        AutoloaderReturnCode GetPKDLLList(string InputParams, ref string OutputParams, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, Guid gConfiguratorID, int iPKVersion,
                                              Guid gUserID, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetApplicationName(ref string applicationName, Guid applicationID, string UpdateServer,
                                                string SessionID);

        string GetFile(string fileName, string UpdateServer, string SessionID);
        AutoloaderReturnCode AddMachineInfo(Guid userID, Guid machineID, string machineName, string machineInfo, string UpdateServer, string SessionID, string internalIPAddress);
        /// <summary>
        /// Takes four more arguments after SessionID, so the usual server-and-session-last order
        /// does not hold.
        /// </summary>
        AutoloaderReturnCode AddDownloadInfo(Guid userID, Guid machineID, int autoloaderStatus, float avgTransferRate, string UpdateServer, string SessionID, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion);
        AutoloaderReturnCode GetServerConfigurator(ref string[] data, Guid configuratorID, string UpdateServer, string SessionID);

        /// <summary>
        /// Returns only bool, so its result does not say which file was missing or why.
        /// </summary>
        bool AreFilesExist(string[] arFiles, bool autoloderFiles, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetServerConfigurators(ref string[] data, Guid UserID, string UpdateServer, string SessionID);
        AutoloaderReturnCode GetAuthenticationTicket(ref string ticket, string UpdateServer, string SessionID);
        AutoloaderReturnCode GetListOfAutoloaderFiles(ref string[] autoloaderFiles, string UpdateServer, string SessionID);
        AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions, string UpdateServer, string SessionID);
        AutoloaderReturnCode CheckDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID);
        AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID);
        /// <summary>
        /// IsCachePopulator follows SessionID, after the usual server and session pair.
        /// </summary>
        AutoloaderReturnCode CheckSqlToAccessUpdate(ref string sUpdatesXML, string sManifestData, bool IsInternalUser, string UpdateServer, string SessionID, bool IsCachePopulator);

        /// <summary>
        /// Takes arrays of PK versions and brands, and returns its list as one ref string rather
        /// than the typed lists of the GetAllRelatedVersions overloads.
        /// </summary>
        AutoloaderReturnCode GetAllRelatedVersions3(ref string VersionIDList, Guid ConfiguratorID, int[] PKVersions, string UpdateServer, string SessionID, bool RetrieveVersionIDs, int[] BrandsToCheck);

        /// <summary>
        /// Overload chosen by argument types: an int root version fills a List&lt;int&gt;, while
        /// the other takes and fills Guid lists.
        /// </summary>
        AutoloaderReturnCode GetAllRelatedVersions(ref List<int> VersionIDList, Guid ConfiguratorID, int RootPKVersionNumber, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetAllRelatedVersions(ref List<Guid> VersionIDList, Guid ConfiguratorID, List<Guid> VersionsToProcess, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref DateTime LastUpdate, string UpdateServer, string SessionID);
        AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref DateTime LastUpdate, string UpdateServer, string SessionID);
        AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, DateTime LastUpdate, string UpdateServer, string SessionID);
        AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, DateTime LastUpdate, string UpdateServer, string SessionID);
        AutoloaderReturnCode IsUserInternal(string UserID, ref bool InternalUser, string UpdateServer, string SessionID);

        bool DoesDotNetVersionExist(string DotNetVersion, string UpdateServer, string SessionID);
        /// <summary>
        /// fileName and zipFileName are out, so both are assigned on every normal return; the file
        /// is saved under pathToSaveFileTo.
        /// </summary>
        AutoloaderReturnCode DownloadDotNetFrameworkInstaller(string DotNetVersion, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog);

        AutoloaderReturnCode GetRequiredDotNetVersions(string UpdateServer, string SessionID, out string VersionData);

        AutoloaderReturnCode DownloadApplicationInstaller(int ApplicationID, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog, int TotalChunks, string ApplicationName);

        AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(string UpdateServer, string SessionID, Guid MachineID);
        //gets the autoloader throttle settings (for the throttle functionality only)
        void GetAutoloaderThrottleSettings(string sUpdateServer, string sSessionID, ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled);

        //checks the autoloader throttle client exceptions (for the throttle functionality only)
        bool GetAutoloaderThrottleClientExceptions(string sUpdateServer, string sSessionID, string sClientIds);

        //Inserts or updates a record in the autoloader throttle table
        void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMacAddress, int iProgress);

        void InsertAutoloaderServerSideRecords(string updateServer, string sessionID, string recordsXml);

        void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime);

        void UpdateAutoloaderSession(string UpdateServer, string SessionID, int Status, DateTime EndTime);

        //gets the number of records in the autoloader throttle table
        int GetAutoloaderThrottleRecordCount(string sUpdateServer, string sSessionID);

        //gets the list of clients for a user
        string GetClientsForUser(string sUpdateServer, string sSessionID, Guid gUserID);

        //gets the list of allowable versions
        void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable);

        /// <summary>
        /// Takes a BaseCampWebServices string in place of the UpdateServer and SessionID pair the
        /// other members use.
        /// </summary>
        void ProcessPerformanceData(string BaseCampWebServices, string XML);
    }

}
