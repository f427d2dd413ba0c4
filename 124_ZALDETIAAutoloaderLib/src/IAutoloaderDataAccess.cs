/*
 * Declares the calls an autoloader makes to its update servers. These calls authenticate, fetch
 * manifests and version data, download files whole or in chunks, and send machine, download,
 * throttle, session and logging records back. Most methods take the update server and session ID
 * as arguments on each call instead of keeping them as state. Most calls report status through an
 * AutoloaderReturnCode and hand their data back through ref or out parameters, so a caller reads
 * the code before relying on those values.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.AutoloaderLib
{
	public interface IAutoloaderDataAccess
	{
		/// <summary>
		/// Takes the list of web servers and the secure service name; it is the only member given a
		/// server list, while later calls name one server per call.
		/// </summary>
		void Init(List<string> WebServers, string secureService);

		/// <summary>
		/// Success is a bool, while the user ID, session ID and password expiry travel through ref
		/// parameters, so whatever the caller passes in can be replaced.
		/// </summary>
		bool AuthenticateUserSimple(string username, string password, ref Guid userID, ref string sessionID, string AuthenticationKey, ref DateTime passwordExpirationDate);
		/// <summary>
		/// Unlike the simple form, this takes a machine ID and the application to authenticate, and
		/// its results are out parameters, which any implementation must assign before returning
		/// normally, failures included.
		/// </summary>
		bool AuthenticateUserApp(string username, string password, Guid machineID, string AuthenticationKey, string applicationToAuthenticate, out Guid userID, out string sessionID, out string reasonForError);
		string GetUserSettings(String sUpdateServer, String sSessionID, string userID);
		/// <summary>
		/// Overloaded by IsAlive(string) below, which names the server to probe; this form takes no
		/// server at all.
		/// </summary>
		bool IsAlive();
		/// <summary>
		/// Returns nothing; the client data comes back only through the ref string oC.
		/// </summary>
		void GetClients(Guid UserID, ref string oC);
		string GetDataCacheOptions(Guid UserID, Guid MachineID);
		/// <summary>
		/// Takes no server or session; both input and output are single serialized strings.
		/// </summary>
		AutoloaderReturnCode InitializeVersioning(string inputParams, out string outputParams);
		AutoloaderReturnCode CanAutoloaderDownload(string UpdateServer, string SessionID, out bool canAutoload);
		bool IsAlive(string bestserver);
		bool IsLoggedInRemotely(string bestServer, string SessionID);
		AutoloaderReturnCode DownloadListOfApplicationInstalls(string UpdateServer, string SessionID, Guid userID, out string installs);
		AutoloaderReturnCode GetServerManifest(ref string serverManifest, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, Guid userID, string UpdateServer, string SessionID);
		/// <summary>
		/// The configurator is named by a string ID plus configurator and PK version numbers, and
		/// three results come back by ref: the manifest, the configurator path and the version
		/// Guid.
		/// </summary>
		AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID);
		/// <summary>
		/// The zipped, unzipped and patch PK manifest calls share one parameter list ending in the
		/// brand string, so switching between them needs no change to the arguments.
		/// </summary>
		AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand);
		AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand);
		AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand);
		/// <summary>
		/// Both this and GetTotalFileChunk give their number through a ref int and report status
		/// separately through the return code.
		/// </summary>
		AutoloaderReturnCode GetFileSize(ref int size, string filename, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer, string SessionID);
		/// <summary>
		/// Besides the chunk count, the out IsBase64 reports how the table data is encoded; the
		/// Base64 input of GetSqlToAccessFileChunkNZipFromServer is the matching flag for the chunk
		/// downloads that follow.
		/// </summary>
		AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, Boolean InternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, out Boolean IsBase64);
		/// <summary>
		/// The starting and ending table versions bound the range of row updates requested, and the
		/// result arrives as one string through IncrementalUpdates.
		/// </summary>
		AutoloaderReturnCode GetListOfXMLRowUpdates2(ref string IncrementalUpdates, string DatabaseName, string TableName, Boolean InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID, Boolean UTF8WithBOM);
		/// <summary>
		/// Returns raw bytes with no return code; the caller picks the slice by offset and length.
		/// </summary>
		byte[] GetFileChunk(string fileName, int offset, int length, string UpdateServer, string SessionID);
		/// <summary>
		/// The byte[] downloads differ in how they address data: a whole file by name, an
		/// incremental update by ID with or without a chunk number, a SQL-to-Access table by
		/// database, table, filter and version, or a compressed chunk by index.
		/// </summary>
		byte[] GetFileChunkNZip(string fileName, string UpdateServer, string SessionID);
		byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, Boolean Base64);
		byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, string UpdateServer, string SessionID);
		byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, string TableName, Boolean IsForInternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, Boolean Base64);
		/// <summary>
		/// FileZipType is a ref int, so the call can pass back the zip kind of the chunk it
		/// returns.
		/// </summary>
		byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion, string UpdateServer, string SessionID);
		/// <summary>
		/// The only call taking a session ID without any server argument; the password returns
		/// through an out parameter.
		/// </summary>
		AutoloaderReturnCode GetCenterpointDBPassword(out string Password, string SessionID);
		AutoloaderReturnCode GetReportingDBPassword(out string Password, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetAdditionalInformationNeededForManifestProcessing(string SerializedInputs, out string SerializedOutputs, string updateServer, string sessionID);
		/// <summary>
		/// Returns void and carries two separate results, each with its own AutoloaderReturnCode,
		/// so the reporting version and the vendor names are checked against their own codes.
		/// </summary>
		void GetReportingDBVersionAndPKVendors(ref AutoloaderReturnCode reportingReturnCode, ref int reportingVersion, ref AutoloaderReturnCode vendorReturnCode, ref string[] vendorBackendNames, string updateServer, string sessionID);
		/// <summary>
		/// One call returns several values by ref: the configurator version, working path, PK
		/// version, whether the user has all brands, and the brand array; CheckTestPK is an input
		/// switch, also taken by GetCurrentPKVersion.
		/// </summary>
		AutoloaderReturnCode GetCurrentConfiguratorPKInformation(
					ref Int32 configuratorVersion,
					ref string workingPath,
					ref Int32 pkVersion,
					ref Boolean UserHasAccessToAllBrands,
					ref int[] UserBrands,
					Guid ConfiguratorID,
					System.Guid UserID,
					Boolean CheckTestPK,
					string UpdateServer,
					string SessionID);
		AutoloaderReturnCode GetCurrentTransformationPKInformation(ref String SerializedSynchronizedPKBrandVersionInfoList, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetCurrentConfiguratorVersion(ref Int32 configuratorVersion, ref string workingPath, Guid configuratorID, Guid UserID, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetCurrentPKVersion(ref Int32 pkVersion, Guid configuratorID, Guid UserID, Boolean CheckTestPK, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetPKVersion2(ref string VersionXML, Guid versionID, string UpdateServer, string SessionID);
		/// <summary>
		/// Four XML strings come back by ref from one call: version, PK DLL list, PK DLL versions
		/// and PK dependencies, the last placed after SessionID in the parameter order.
		/// </summary>
		AutoloaderReturnCode GetVersionID3(Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, string UpdateServer, string SessionID, ref string PKDependenciesXML, Boolean UTF8WithBOM);
		AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetPKDLLList2(string InputParams, ref string OutputParams, string UpdateServer, string SessionID, Boolean UTF8WithBOM);
		AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, Guid gConfiguratorID, int iPKVersion, Guid gUserID, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetApplicationName(ref string applicationName, Guid applicationID, string UpdateServer, string SessionID);
		string GetFile(string fileName, string UpdateServer, string SessionID);
		AutoloaderReturnCode AddMachineInfo(Guid userID, Guid machineID, string machineName, string machineInfo, string UpdateServer, string SessionID, String internalIPAddress);
		/// <summary>
		/// This overload packs everything into one InputParams string instead of the separate user,
		/// machine, name, info and address fields of the first.
		/// </summary>
		AutoloaderReturnCode AddMachineInfo(string UpdateServer, string SessionID, string InputParams);
		AutoloaderReturnCode AddDownloadInfo(Guid userID, Guid machineID, int autoloaderStatus, float avgTransferRate, string UpdateServer, string SessionID, string AutoloaderErrorDetail, Int32 CacheRole, string UpgraderVersion);
		AutoloaderReturnCode GetServerConfigurator(ref string[] data, Guid configuratorID, string UpdateServer, string SessionID);
		bool AreFilesExist(string[] arFiles, bool autoloderFiles, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetServerConfigurators(ref string[] data, Guid UserID, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetAuthenticationTicket(ref string ticket, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions, string UpdateServer, string SessionID);
		AutoloaderReturnCode CheckDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID);
		AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID);
		AutoloaderReturnCode CheckSqlToAccessUpdate(ref string sUpdatesXML, string sManifestData, Boolean IsInternalUser, string UpdateServer, string SessionID, Boolean IsCachePopulator);
		/// <summary>
		/// The numbered form returns a serialized ID list for several PK versions and brands, while
		/// the two overloads below differ only by list type: an Int32 root PK version filling Int32
		/// IDs, or Guid versions to process filling Guid IDs, and the argument types pick between
		/// them at compile time.
		/// </summary>
		AutoloaderReturnCode GetAllRelatedVersions3(ref string VersionIDList, Guid ConfiguratorID, Int32[] PKVersions, string UpdateServer, string SessionID, Boolean RetrieveVersionIDs, int[] BrandsToCheck);
		AutoloaderReturnCode GetAllRelatedVersions(ref List<Int32> VersionIDList, Guid ConfiguratorID, Int32 RootPKVersionNumber, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetAllRelatedVersions(ref List<Guid> VersionIDList, Guid ConfiguratorID, List<Guid> VersionsToProcess, string UpdateServer, string SessionID);
		/// <summary>
		/// Getters and setters come in pairs keyed either by user or by machine, with the IDs
		/// passed as strings rather than Guid.
		/// </summary>
		AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref DateTime LastUpdate, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref DateTime LastUpdate, string UpdateServer, string SessionID);
		AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, DateTime LastUpdate, string UpdateServer, string SessionID);
		AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, DateTime LastUpdate, string UpdateServer, string SessionID);
		AutoloaderReturnCode IsUserInternal(string UserID, ref Boolean InternalUser, string UpdateServer, string SessionID);
		bool DoesDotNetVersionExist(string DotNetVersion, string UpdateServer, string SessionID);
		/// <summary>
		/// The saved file and zip names return through out parameters; UseThreadedDialog is passed
		/// by the caller, and DownloadApplicationInstaller adds a chunk total and application name.
		/// </summary>
		AutoloaderReturnCode DownloadDotNetFrameworkInstaller(string DotNetVersion, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog);
		AutoloaderReturnCode GetRequiredDotNetVersions(string UpdateServer, string SessionID, out string VersionData);
		AutoloaderReturnCode DownloadApplicationInstaller(int ApplicationID, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog, int TotalChunks, string ApplicationName);
		AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(string UpdateServer, string SessionID, System.Guid MachineID);
		/// <summary>
		/// Returns void; the connection limit, email, profile and throttled flag all come back
		/// through ref parameters.
		/// </summary>
		void GetAutoloaderThrottleSettings(String sUpdateServer, String sSessionID, ref Int32 iMaxSimultaneousConnections, ref String sEmail, ref String sProfile, ref Boolean bIsThrottled);
		bool GetAutoloaderThrottleClientExceptions(string sUpdateServer,
													string sSessionID,
													string sClientIds);

		void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer,
													string sSessionID,
													string sMacAddress,
													int iProgress);

		void InsertAutoloaderServerSideRecords(string updateServer,
												string sessionID,
												string recordsXml);

		/// <summary>
		/// Opens a session record with user, machine and start time; UpdateAutoloaderSession takes
		/// only a status and end time besides server and session, so it carries none of these
		/// fields.
		/// </summary>
		void InsertAutoloaderSession(string UpdateServer,
										string SessionID,
										Guid UserID,
										Guid MachineID,
										DateTime StartTime);

		void UpdateAutoloaderSession(string UpdateServer,
										string SessionID,
										Int32 Status,
										DateTime EndTime);

		Int32 GetAutoloaderThrottleRecordCount(string sUpdateServer,
												string sSessionID);

		string GetClientsForUser(string sUpdateServer,
									string sSessionID,
									Guid gUserID);

		void GetListOfAllowablePK(string sUpdateServer,
									string sSessionID,
									out List<Int32> lAllowable);
		/// <summary>
		/// Takes a base web services address and XML only, with no session ID.
		/// </summary>
		void ProcessPerformanceData(string BaseCampWebServices, string XML);

		AutoloaderReturnCode SaveAutoLoaderUpdateLogging(string UpdateServer, string SessionID, string RecordXml);
		AutoloaderReturnCode GetImageReleaseVersions(string zipFileNames, ref string serializedImageReleaseMappingList, string UpdateServer, string SessionID);
		AutoloaderReturnCode GetCacheManagerPKTargets(string inputParams, ref string outputParams, string UpdateServer, string SessionID);
		AutoloaderReturnCode WriteCacheManagerSessionData(DateTime startTime, DateTime endTime, Guid userID, Guid machineID, string cachePath, string UpdateServer, string SessionID);
	}
}
