/*
 * Declares IAutoloaderDataAccess, the set of calls the autoloader makes against its web servers,
 * together with enums that tag logged operations, performance data, service levels and IPC
 * results. Nearly every call takes an update server address and a session ID string and sends its
 * results back through ref or out parameters, with an AutoloaderReturnCode as the status. Several
 * calls exchange serialized strings rather than typed objects, so both sides must agree on the
 * string format. The interface fixes only signatures; all behavior lies in its implementers.
 */
namespace ZALDETIA.AutoloaderLib {
    using System;
    using System.Collections.Generic;
    
    
    /// <summary>
    /// Results mostly come back through ref and out parameters. A ref argument must be assigned
    /// before the call, while an out argument does not need to be; callers should read either only
    /// after checking the returned code.
    /// </summary>
    public interface IAutoloaderDataAccess {
        
        /// <summary>
        /// Takes a list of web server addresses and a secure service string; no other member takes
        /// this list.
        /// </summary>
        void Init(List<string> WebServers, string secureService);
        
        /// <summary>
        /// Reports success as a bool and returns the user ID, session ID and password expiry date
        /// through ref parameters, so the caller's variables must be initialized first.
        /// </summary>
        bool AuthenticateUserSimple(string username, string password, ref System.Guid userID, ref string sessionID, string AuthenticationKey, ref System.DateTime passwordExpirationDate);
        
        /// <summary>
        /// Unlike AuthenticateUserSimple, this takes a machine ID and an application name, uses out
        /// parameters, and returns a reason string on failure along with the bool.
        /// </summary>
        bool AuthenticateUserApp(string username, string password, System.Guid machineID, string AuthenticationKey, string applicationToAuthenticate, out System.Guid userID, out string sessionID, out string reasonForError);
        
        /// <summary>
        /// Returns settings as a plain string, with no return code; the user ID is passed as a
        /// string here, not a Guid.
        /// </summary>
        string GetUserSettings(string sUpdateServer, string sSessionID, string userID);
        
        /// <summary>
        /// Overloaded with IsAlive(string bestserver) below; this form takes no server argument.
        /// </summary>
        bool IsAlive();
        
        /// <summary>
        /// Returns its result only through the ref string oC.
        /// </summary>
        void GetClients(System.Guid UserID, ref string oC);
        
        /// <summary>
        /// Keyed by user and machine; returns the options as a string.
        /// </summary>
        string GetDataCacheOptions(System.Guid UserID, System.Guid MachineID);
        
        /// <summary>
        /// Takes and returns serialized parameter strings and reports status as an
        /// AutoloaderReturnCode.
        /// </summary>
        AutoloaderReturnCode InitializeVersioning(string inputParams, out string outputParams);
        
        /// <summary>
        /// The yes/no answer comes back through canAutoload; the return code only tells whether the
        /// query itself worked.
        /// </summary>
        AutoloaderReturnCode CanAutoloaderDownload(string UpdateServer, string SessionID, out bool canAutoload);
        
        bool IsAlive(string bestserver);

        /// <summary>
        /// Takes the session ID to check against the given server and returns a bool.
        /// </summary>
        bool IsLoggedInRemotely(string bestServer, string SessionID);

        /// <summary>
        /// Returns the installs list as a string through an out parameter.
        /// </summary>
        AutoloaderReturnCode DownloadListOfApplicationInstalls(
            string UpdateServer, 
            string SessionID, 
            System.Guid userID,
            out string installs);
        
        /// <summary>
        /// The manifest string is passed by ref, so the caller's variable must hold a value, even
        /// an empty one, before the call.
        /// </summary>
        AutoloaderReturnCode GetServerManifest(ref string serverManifest, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Like GetServerManifest, but also names the file to fetch.
        /// </summary>
        AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Returns an applications XML string through ref for the given user ID.
        /// </summary>
        AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, System.Guid userID, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Returns the manifest, configurator path and configurator version ID together by ref;
        /// inputs are the configurator ID string and the configurator and PK version numbers.
        /// </summary>
        AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, 
            ref string configuratorPath, 
            ref System.Guid configuratorVersionID, 
            string configuratorID, 
            int configuratorVersion, 
            int pkVersion, 
            string UpdateServer,
            string SessionID);
        
        /// <summary>
        /// The PK manifest calls from here to GetServerZippedPKPatchManifest share the same inputs;
        /// the zipped, unzipped and patch forms add a brand string.
        /// </summary>
        AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest,  
            int configuratorVersion,  
            string configuratorID,  
            int pkVersion,  
            string UpdateServer,  
            string SessionID);
        
        AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest,  
            int configuratorVersion,  
            string configuratorID,  
            int pkVersion,  
            string UpdateServer,  
            string SessionID,  
            string sBrand);
        
        AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest,  
            int configuratorVersion,  
            string configuratorID,  
            int pkVersion,  
            string UpdateServer,  
            string SessionID,  
            string sBrand);
        
        AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest,  
            int configuratorVersion,  
            string configuratorID,  
            int pkVersion,  
            string UpdateServer,  
            string SessionID,  
            string sBrand);
        
        /// <summary>
        /// File size and chunk count come back as ints by ref.
        /// </summary>
        AutoloaderReturnCode GetFileSize(ref int size, string filename, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Besides the chunk count, reports through IsBase64 whether the data is Base64; the chunk
        /// download methods below take a Base64 flag of the same kind.
        /// </summary>
        AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, string Version, string UpdateServer, string SessionID, out bool IsBase64);
        
        /// <summary>
        /// The table version range is given by StartingTableVersion and EndingTableVersion;
        /// UTF8WithBOM is passed on each call.
        /// </summary>
        AutoloaderReturnCode GetListOfXMLRowUpdates2(
            ref string IncrementalUpdates, 
            string DatabaseName, 
            string TableName, 
            bool InternalUser, 
            System.Guid FilterRecord, 
            int StartingTableVersion, 
            int EndingTableVersion, 
            string UpdateServer, 
            string SessionID,
            bool UTF8WithBOM);
        
        /// <summary>
        /// The byte-array methods from here to GetFileChunkNCompress return raw data with no
        /// AutoloaderReturnCode.
        /// </summary>
        byte[] GetFileChunk(string fileName, int offset, int length, string UpdateServer, string SessionID);
        
        byte[] GetFileChunkNZip(string fileName, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Incremental update data is fetched by update ID and chunk number; the next method
        /// fetches a whole update without chunking.
        /// </summary>
        byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, bool Base64);
        
        byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, string UpdateServer, string SessionID);
        
        byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, string TableName, bool IsForInternalUser, System.Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, bool Base64);
        
        /// <summary>
        /// Besides the bytes, returns a zip type code through the ref FileZipType.
        /// </summary>
        byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Unlike its neighbors, takes only the session ID and no update server.
        /// </summary>
        AutoloaderReturnCode GetCenterpointDBPassword(out string Password, string SessionID);
        
        AutoloaderReturnCode GetReportingDBPassword(out string Password, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Exchanges serialized strings in both directions.
        /// </summary>
        AutoloaderReturnCode GetAdditionalInformationNeededForManifestProcessing(string SerializedInputs, out string SerializedOutputs, string updateServer, string sessionID);
        
        /// <summary>
        /// Returns void and reports two separate codes by ref, one for the reporting version and
        /// one for the vendor names, so each must be checked by itself.
        /// </summary>
        void GetReportingDBVersionAndPKVendors(
            ref AutoloaderReturnCode reportingReturnCode,
            ref int reportingVersion,
            ref AutoloaderReturnCode vendorReturnCode,
            ref string[] vendorBackendNames,
            string updateServer, 
            string sessionID);
        
        /// <summary>
        /// Returns configurator version, working path, PK version and brand access together; when
        /// UserHasAccessToAllBrands is false, UserBrands holds the brand numbers.
        /// </summary>
        AutoloaderReturnCode GetCurrentConfiguratorPKInformation(
            ref int configuratorVersion,
            ref string workingPath,
            ref int pkVersion,
            ref bool UserHasAccessToAllBrands,
            ref int[] UserBrands,
            System.Guid ConfiguratorID, 
            System.Guid UserID, 
            bool CheckTestPK, 
            string UpdateServer,
            string SessionID);
        
        /// <summary>
        /// Returns a single serialized list string by ref.
        /// </summary>
        AutoloaderReturnCode GetCurrentTransformationPKInformation(
            ref string SerializedSynchronizedPKBrandVersionInfoList, 
            string UpdateServer,
            string SessionID);
        
        /// <summary>
        /// This call and GetCurrentPKVersion return the configurator and PK versions separately.
        /// </summary>
        AutoloaderReturnCode GetCurrentConfiguratorVersion(
            ref int configuratorVersion, 
            ref string workingPath, 
            System.Guid configuratorID, 
            System.Guid UserID, 
            string UpdateServer, 
            string SessionID);
        
        /// <summary>
        /// CheckTestPK is passed through to the server.
        /// </summary>
        AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, 
            System.Guid configuratorID, 
            System.Guid UserID, 
            bool CheckTestPK, 
            string UpdateServer, 
            string SessionID);
        
        AutoloaderReturnCode GetPKVersion2(ref string VersionXML, 
            System.Guid versionID, 
            string UpdateServer, 
            string SessionID);
        
        /// <summary>
        /// Fills four XML strings by ref in one call: version, PK DLL list, PK DLL versions and PK
        /// dependencies.
        /// </summary>
        AutoloaderReturnCode GetVersionID3(
            System.Guid configuratorID,
            int configuratorVersion, 
            int pkVersion, 
            ref string VersionXML, 
            ref string PKDLLListXML, 
            ref string PKDLLVersionsXML, 
            string UpdateServer,  
            string SessionID,
            ref string PKDependenciesXML,
            bool UTF8WithBOM);

        /// <summary>
        /// This call and GetPKDLLList2 take serialized input and return serialized output by ref;
        /// only GetPKDLLList2 takes the UTF8WithBOM flag.
        /// </summary>
        AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetPKDLLList2(string InputParams, ref string OutputParams, string UpdateServer, string SessionID, bool UTF8WithBOM);

        /// <summary>
        /// Returns brand versions as one serialized string by ref.
        /// </summary>
        AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, System.Guid gConfiguratorID, int iPKVersion, System.Guid gUserID, string UpdateServer, string SessionID);

        AutoloaderReturnCode GetApplicationName(ref string applicationName, System.Guid applicationID, string UpdateServer, string SessionID);

        /// <summary>
        /// Returns the file content as a string, with no return code.
        /// </summary>
        string GetFile(string fileName, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Overloaded: this form takes the machine fields one by one, while the next takes them as
        /// one serialized InputParams string.
        /// </summary>
        AutoloaderReturnCode AddMachineInfo(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string UpdateServer, string SessionID, string internalIPAddress);

        AutoloaderReturnCode AddMachineInfo(string UpdateServer, string SessionID, string InputParams);
        
        /// <summary>
        /// Sends download statistics: status code, average transfer rate, error detail, cache role
        /// and upgrader version.
        /// </summary>
        AutoloaderReturnCode AddDownloadInfo(System.Guid userID, 
            System.Guid machineID, 
            int autoloaderStatus, 
            float avgTransferRate, 
            string UpdateServer, 
            string SessionID, 
            string AutoloaderErrorDetail,
            int CacheRole,
            string UpgraderVersion);
        
        AutoloaderReturnCode GetServerConfigurator(ref string[] data, System.Guid configuratorID, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Checks a whole array of file names and returns one bool; autoloderFiles selects which
        /// set of files is checked.
        /// </summary>
        bool AreFilesExist(string[] arFiles, bool autoloderFiles, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetServerConfigurators(ref string[] data, System.Guid UserID, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetAuthenticationTicket(ref string ticket, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Returns two arrays by ref: file names and a matching array of versions.
        /// </summary>
        AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions, string UpdateServer, string SessionID);
        
        /// <summary>
        /// The three Check*Update calls take manifest data and return update XML by ref;
        /// CheckSqlToAccessUpdate also takes internal-user and cache-populator flags.
        /// </summary>
        AutoloaderReturnCode CheckDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode CheckSqlToAccessUpdate(ref string sUpdatesXML, string sManifestData, bool IsInternalUser, string UpdateServer, string SessionID, bool IsCachePopulator);
        
        /// <summary>
        /// Takes arrays of PK versions and brands to check; RetrieveVersionIDs is passed through,
        /// and the result comes back by ref as one string.
        /// </summary>
        AutoloaderReturnCode GetAllRelatedVersions3(
            ref string VersionIDList,
            System.Guid ConfiguratorID, 
            int[] PKVersions,
            string UpdateServer, 
            string SessionID,
            bool RetrieveVersionIDs,
            int[] BrandsToCheck);

        /// <summary>
        /// Overloaded by list element type: this form returns int IDs for one root PK version,
        /// while the next returns Guid IDs for a list of versions to process.
        /// </summary>
        AutoloaderReturnCode GetAllRelatedVersions(ref List<int> VersionIDList, System.Guid ConfiguratorID, int RootPKVersionNumber, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetAllRelatedVersions(ref List<System.Guid> VersionIDList, System.Guid ConfiguratorID, List<System.Guid> VersionsToProcess, string UpdateServer, string SessionID);
        
        /// <summary>
        /// The Get and Set calls come in user and machine pairs; the IDs are strings here, not
        /// Guids.
        /// </summary>
        AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref System.DateTime LastUpdate, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref System.DateTime LastUpdate, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, System.DateTime LastUpdate, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, System.DateTime LastUpdate, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode IsUserInternal(string UserID, ref bool InternalUser, string UpdateServer, string SessionID);
        
        bool DoesDotNetVersionExist(string DotNetVersion, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Saves the installer under pathToSaveFileTo and returns both the file name and the zip
        /// file name through out parameters.
        /// </summary>
        AutoloaderReturnCode DownloadDotNetFrameworkInstaller(
            string DotNetVersion, 
            string UpdateServer, 
            string SessionID, 
            string pathToSaveFileTo, 
            out string fileName, 
            out string zipFileName, 
            bool UseThreadedDialog);
        
        AutoloaderReturnCode GetRequiredDotNetVersions(string UpdateServer, string SessionID, out string VersionData);
        
        /// <summary>
        /// Like DownloadDotNetFrameworkInstaller, but selects by integer ApplicationID and also
        /// takes the total chunk count and application name.
        /// </summary>
        AutoloaderReturnCode DownloadApplicationInstaller(
            int ApplicationID, 
            string UpdateServer, 
            string SessionID, 
            string pathToSaveFileTo, 
            out string fileName, 
            out string zipFileName, 
            bool UseThreadedDialog,
            int TotalChunks,
            string ApplicationName);
        
        AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(string UpdateServer, string SessionID, System.Guid MachineID);
        
        /// <summary>
        /// Returns void; all four settings come back by ref.
        /// </summary>
        void GetAutoloaderThrottleSettings(
            string sUpdateServer, 
            string sSessionID, 
            ref int iMaxSimultaneousConnections, 
            ref string sEmail, 
            ref string sProfile, 
            ref bool bIsThrottled);
        
        bool GetAutoloaderThrottleClientExceptions(string sUpdateServer, string sSessionID, string sClientIds);
        
        /// <summary>
        /// Recorded by MAC address together with an integer progress value.
        /// </summary>
        void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMacAddress, int iProgress);
        
        void InsertAutoloaderServerSideRecords(string updateServer, string sessionID, string recordsXml);
        
        /// <summary>
        /// This call and UpdateAutoloaderSession return void; the update sets an integer status and
        /// an end time.
        /// </summary>
        void InsertAutoloaderSession(string UpdateServer, string SessionID, System.Guid UserID, System.Guid MachineID, System.DateTime StartTime);
        
        void UpdateAutoloaderSession(string UpdateServer, string SessionID, int Status, System.DateTime EndTime);
        
        int GetAutoloaderThrottleRecordCount(string sUpdateServer, string sSessionID);
        
        string GetClientsForUser(string sUpdateServer, string sSessionID, System.Guid gUserID);
        
        /// <summary>
        /// Returns the allowed PK numbers as a List&lt;int&gt; through an out parameter.
        /// </summary>
        void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable);

        /// <summary>
        /// Takes a BaseCamp web services address and an XML string rather than an update server and
        /// session ID.
        /// </summary>
        void ProcessPerformanceData(string BaseCampWebServices, string XML);
        
        AutoloaderReturnCode SaveAutoLoaderUpdateLogging(string UpdateServer, string SessionID, string RecordXml);
        
        /// <summary>
        /// Takes zip file names in one string and returns the serialized mapping list by ref.
        /// </summary>
        AutoloaderReturnCode GetImageReleaseVersions(string zipFileNames, ref string serializedImageReleaseMappingList, string UpdateServer, string SessionID);
        
        AutoloaderReturnCode GetCacheManagerPKTargets(string inputParams, ref string outputParams, string UpdateServer, string SessionID);
        
        /// <summary>
        /// Sends the cache manager session's start and end times, user, machine and cache path.
        /// </summary>
        AutoloaderReturnCode WriteCacheManagerSessionData(System.DateTime startTime, System.DateTime endTime, System.Guid userID, System.Guid machineID, string cachePath, string UpdateServer, string SessionID);
    }
    
    /// <summary>
    /// Same Run and Failure values as AutoloaderUpdaterOperationSubTypeOffset, plus Cancel at 300.
    /// </summary>
    public enum AutoloaderOperationSubTypeOffset {
        
        Run = 100,
        
        Failure = 200,
        
        Cancel = 300,
    }
    
    /// <summary>
    /// None is 0; the other four kinds are numbered 1 to 4.
    /// </summary>
    public enum PerformanceDataFileType {
        
        None = 0,
        
        Autoloader = 1,
        
        ParadigmPlus = 2,
        
        Configurator = 3,
        
        Integration = 4,
    }

    /// <summary>
    /// Values rise by one from Base (1) to UTF8WithBOMInsteadOfDefaultEncoding (9), so two levels
    /// can be compared numerically.
    /// </summary>
    public enum AutoloaderServicesVersion {
        
        Base = 1,
        
        InitialChanges = 2,
        
        PKInformationPerformanceChanges = 3,
        
        UpdateLoggingChanges = 4,
        
        OptionalPKVendorClientDatabases = 5,
        
        DotNetFrameworkInstallChanges = 6,
        
        AlwaysReportCacheRole = 7,
        
        ObtainLocalizations = 8,
        
        UTF8WithBOMInsteadOfDefaultEncoding = 9,
    }

    /// <summary>
    /// Unspecified is 0, the default value of the enum.
    /// </summary>
    public enum QuotingApplicationUI {
        
        Unspecified = 0,
        
        CenterPoint = 1,
        
        TouchQuoteForWindows = 2,
    }
    
    public enum PreferenceTypes {
        
        None = 0,
        
        Product = 1,
        
        Pricing = 2,
    }
    
    /// <summary>
    /// Values fall into separate ranges: 1 to 24, 10000 to 10039, and 20000 and 20005; a new member
    /// should keep to its range and not reuse a number.
    /// </summary>
    public enum OperationType {
        
        None = 0,
        
        LineCreated = 1,
        
        QuoteCreated = 2,
        
        QuoteOrdered = 3,
        
        PreferencesUsed = 4,
        
        GlobalChangesUsed = 5,
        
        GlobalChangesFindAndReplaceUsed = 6,
        
        GlobalChangesPricingUsed = 7,
        
        QuoteCopyCreated = 8,
        
        QuoteAlternateCreated = 9,
        
        TrainingLinkUsed = 10,
        
        AttributeDisplayUsed = 11,
        
        QuoteEditedByAnotherUser = 12,
        
        ContactDropDown = 13,
        
        ContactDraggingDropping = 14,
        
        QuoteReportPrinted = 15,
        
        QuoteReportEmailed = 16,
        
        QuoteReportFaxed = 17,
        
        QuoteReportExported = 18,
        
        InstallationChargesUsed = 19,
        
        ActiveQuoteEffectiveDateField = 20,
        
        QuoteReportViewed = 21,
        
        QuoteReportFaxEmailWorkflow = 22,
        
        QuoteReportPagesPrinted = 23,
        
        QuoteReportOptionSelected = 24,
        
        /// <summary>
        /// A second range starts at 10000 and rises by one through
        /// VisualizationDrawingButtonSelected (10039).
        /// </summary>
        Accept = 10000,
        
        AcceptAndCopy = 10001,
        
        AcceptAndNew = 10002,
        
        LimitationDoubleClick = 10003,
        
        PricingTab = 10004,
        
        DescriptionTab = 10005,
        
        ChangeButton = 10006,
        
        ViewDataBOM = 10007,
        
        ViewDataPricing = 10008,
        
        QuestionsAnsweredByPref = 10009,
        
        QuestionDefaultedByPK = 10010,
        
        QuestionsUnanswered = 10011,
        
        PKCacheWindowMiss = 10012,
        
        PKCacheWindowHit = 10013,
        
        PKCacheGrilleAppMiss = 10014,
        
        PKCacheGrilleAppHit = 10015,
        
        PKCacheGrillePatternMiss = 10016,
        
        PKCacheGrillePatternHit = 10017,
        
        PKCachePKLibraryMiss = 10018,
        
        PKCachePKLibraryHit = 10019,
        
        QuickCodeApplied = 10020,
        
        FinishSelected = 10021,
        
        FinishAndCopySelected = 10022,
        
        FinishAndNewSelected = 10023,
        
        ZeroSearchResult = 10024,
        
        PickingNomenclature = 10025,
        
        MyFavorite = 10026,
        
        LookDimensionWorkflowFinished = 10027,
        
        StandardSizedRecommendationUsed = 10028,
        
        FeatureSearch = 10029,
        
        SortByPrice = 10030,
        
        InfoLinkLaunched = 10031,
        
        ApplyEditsGloballySelected = 10032,
        
        ApplyEditsGloballyRejected = 10033,
        
        ApplyLineDefaultsSelected = 10034,
        
        ApplyLineDefaultsRejected = 10035,
        
        WarmStartErrorOrWarning = 10036,
        
        UsedGuidedProductSelection = 10037,
        
        AssessmentQuestionMultipleSelectChangeCount = 10038,
        
        VisualizationDrawingButtonSelected = 10039,
        
        /// <summary>
        /// Only two values are used in the 20000 range: 20000 and 20005.
        /// </summary>
        ApplyAutoloaderUpdates = 20000,
        
        ApplyAutoloaderUpdaterUpdates = 20005,
    }

    /// <summary>
    /// A three-state result; Error (2) is kept separate from False (0) so a failed check is not
    /// read as a no.
    /// </summary>
    public enum IPCStatus {
        
        False = 0,
        
        True = 1,
        
        Error = 2,
    }
}
