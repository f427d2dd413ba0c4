namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum ReturnCodes {
        
        /// <remarks/>
        BadUserNameOrPassword,
        
        /// <remarks/>
        NetworkProblems,
        
        /// <remarks/>
        InvalidSessionID,
        
        /// <remarks/>
        BadUserID,
        
        /// <remarks/>
        Success,
        
        /// <remarks/>
        SystemClosed,
        
        /// <remarks/>
        UserLocked,
        
        /// <remarks/>
        SystemError,
        
        /// <remarks/>
        QuoteExpired,
        
        /// <remarks/>
        QuoteInvalid,
        
        /// <remarks/>
        ServerError,
        
        /// <remarks/>
        DataConcurrencyError,
        
        /// <remarks/>
        DBNull,
        
        /// <remarks/>
        AccessServerDatabaseError,
        
        /// <remarks/>
        InvalidDirectory,
        
        /// <remarks/>
        InvalidFile,
        
        /// <remarks/>
        QuoteLocked,
        
        /// <remarks/>
        UserNotFound,
        
        /// <remarks/>
        Canceled,
        
        /// <remarks/>
        SupportIssue,
        
        /// <remarks/>
        SuccessButPasswordAboutToExpire,
        
        /// <remarks/>
        PasswordExpired,
        
        /// <remarks/>
        DataNotFoundInDatabase,
        
        /// <remarks/>
        NotFinished,
        
        /// <remarks/>
        InvalidUserForApplication,
        
        /// <remarks/>
        InvalidAuthenticationKey,
        
        /// <remarks/>
        InactiveUser,
        
        /// <remarks/>
        QuoteHasBeenArchived,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="sAutoloader.AutoloaderServicesSoap")]
    public interface AutoloaderServicesSoap
    {
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/BandwidthTest", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        void BandwidthTest(int size, ref string outputString);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/DownloadListOfApplicationInstalls", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        DownloadListOfApplicationInstallsResponse DownloadListOfApplicationInstalls(DownloadListOfApplicationInstallsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetRequiredDotNetVersions", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetRequiredDotNetVersionsResponse GetRequiredDotNetVersions(GetRequiredDotNetVersionsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunkForApplicationInstall", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkForApplicationInstallResponse GetFileChunkForApplicationInstall(GetFileChunkForApplicationInstallRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAllRelatedVersions3", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAllRelatedVersions3Response GetAllRelatedVersions3(GetAllRelatedVersions3Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAllRelatedVersions", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAllRelatedVersionsResponse GetAllRelatedVersions(GetAllRelatedVersionsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAllRelatedVersions2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAllRelatedVersions2Response GetAllRelatedVersions2(GetAllRelatedVersions2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IsLoggedInRemotely", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        IsLoggedInRemotelyResponse IsLoggedInRemotely(IsLoggedInRemotelyRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerManifest", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerManifestResponse GetServerManifest(GetServerManifestRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerZippedManifest", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerZippedManifestResponse GetServerZippedManifest(GetServerZippedManifestRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerConfiguratorManifest", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerConfiguratorManifestResponse GetServerConfiguratorManifest(GetServerConfiguratorManifestRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerPKManifest", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerPKManifestResponse GetServerPKManifest(GetServerPKManifestRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerZippedPKManifest", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerZippedPKManifestResponse GetServerZippedPKManifest(GetServerZippedPKManifestRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCurrentConfiguratorPKInformation", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCurrentConfiguratorPKInformationResponse GetCurrentConfiguratorPKInformation(GetCurrentConfiguratorPKInformationRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCurrentConfiguratorVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCurrentConfiguratorVersionResponse GetCurrentConfiguratorVersion(GetCurrentConfiguratorVersionRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCurrentPKVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCurrentPKVersionResponse GetCurrentPKVersion(GetCurrentPKVersionRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCurrentPKVersion2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCurrentPKVersion2Response GetCurrentPKVersion2(GetCurrentPKVersion2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetPKVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetPKVersionResponse GetPKVersion(GetPKVersionRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetPKVersion2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetPKVersion2Response GetPKVersion2(GetPKVersion2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetVersionID", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetVersionIDResponse GetVersionID(GetVersionIDRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetVersionID2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetVersionID2Response GetVersionID2(GetVersionID2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetBrandVersions", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetBrandVersionsResponse GetBrandVersions(GetBrandVersionsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCurrentCenterpointDBVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCurrentCenterpointDBVersionResponse GetCurrentCenterpointDBVersion(GetCurrentCenterpointDBVersionRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetReportingDBVersionAndPKVendors", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetReportingDBVersionAndPKVendorsResponse GetReportingDBVersionAndPKVendors(GetReportingDBVersionAndPKVendorsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCurrentReportingDBVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCurrentReportingDBVersionResponse GetCurrentReportingDBVersion(GetCurrentReportingDBVersionRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAutoloaderFileSize", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        ReturnCodes GetAutoloaderFileSize(ref int size, string filename);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetPKSize", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetPKSizeResponse GetPKSize(GetPKSizeRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileSize", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileSizeResponse GetFileSize(GetFileSizeRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTotalFileChunk", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetTotalFileChunkResponse GetTotalFileChunk(GetTotalFileChunkRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/AutoloaderUpdaterGetTotalFileChunk", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        AutoloaderUpdaterGetTotalFileChunkResponse AutoloaderUpdaterGetTotalFileChunk(AutoloaderUpdaterGetTotalFileChunkRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTotalFileChunkForSQLToAccess2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetTotalFileChunkForSQLToAccess2Response GetTotalFileChunkForSQLToAccess2(GetTotalFileChunkForSQLToAccess2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFile", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileResponse GetFile(GetFileRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAutoloaderFileChunk", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        string GetAutoloaderFileChunk(string fileName, int offset, int length);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunk", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkResponse GetFileChunk(GetFileChunkRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunkNZip", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkNZipResponse GetFileChunkNZip(GetFileChunkNZipRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetSqlToAccessFileFileChunkNZip2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetSqlToAccessFileFileChunkNZip2Response GetSqlToAccessFileFileChunkNZip2(GetSqlToAccessFileFileChunkNZip2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetSqlToAccessIncrementalUpdateNoChunkNZip", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetSqlToAccessIncrementalUpdateNoChunkNZipResponse GetSqlToAccessIncrementalUpdateNoChunkNZip(GetSqlToAccessIncrementalUpdateNoChunkNZipRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetSqlToAccessIncrementalUpdateChunkNZip2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetSqlToAccessIncrementalUpdateChunkNZip2Response GetSqlToAccessIncrementalUpdateChunkNZip2(GetSqlToAccessIncrementalUpdateChunkNZip2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetListOfXMLRowUpdates", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetListOfXMLRowUpdatesResponse GetListOfXMLRowUpdates(GetListOfXMLRowUpdatesRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetXMLRowUpdates", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetXMLRowUpdatesResponse GetXMLRowUpdates(GetXMLRowUpdatesRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunkNCompress", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkNCompressResponse GetFileChunkNCompress(GetFileChunkNCompressRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunkNCompress2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkNCompress2Response GetFileChunkNCompress2(GetFileChunkNCompress2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunkNCompress3", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkNCompress3Response GetFileChunkNCompress3(GetFileChunkNCompress3Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/AutoloaderUpdaterGetFileChunkNCompress3", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        AutoloaderUpdaterGetFileChunkNCompress3Response AutoloaderUpdaterGetFileChunkNCompress3(AutoloaderUpdaterGetFileChunkNCompress3Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/AddMachineInfo", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        AddMachineInfoResponse AddMachineInfo(AddMachineInfoRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/AddDownloadInfo", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        AddDownloadInfoResponse AddDownloadInfo(AddDownloadInfoRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTotalFileChunk2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetTotalFileChunk2Response GetTotalFileChunk2(GetTotalFileChunk2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerConfigurators", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerConfiguratorsResponse GetServerConfigurators(GetServerConfiguratorsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerConfigurator", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerConfiguratorResponse GetServerConfigurator(GetServerConfiguratorRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAuthenticationTicket", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAuthenticationTicketResponse GetAuthenticationTicket(GetAuthenticationTicketRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetServerManifestForUser", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetServerManifestForUserResponse GetServerManifestForUser(GetServerManifestForUserRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetApplicationName", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetApplicationNameResponse GetApplicationName(GetApplicationNameRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetListOfAutoloaderFiles", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        ReturnCodes GetListOfAutoloaderFiles(ref string[] autoloaderFiles);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetListOfAutoloaderFilesWithVersions", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        ReturnCodes GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IsAlive", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        bool IsAlive();

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/AreFilesExist", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        bool AreFilesExist(string[] arFiles, bool autoloderFiles);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IsFileExist", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        bool IsFileExist(string file, bool autoloderFile);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/FilesCount", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        int FilesCount(string folder);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetDotNetFrameworkVersion", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetDotNetFrameworkVersionResponse GetDotNetFrameworkVersion(GetDotNetFrameworkVersionRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetUserPermissionList", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetUserPermissionListResponse GetUserPermissionList(GetUserPermissionListRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CheckDatabaseUpdate", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        CheckDatabaseUpdateResponse CheckDatabaseUpdate(CheckDatabaseUpdateRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CheckBrandedDatabaseUpdate", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        CheckBrandedDatabaseUpdateResponse CheckBrandedDatabaseUpdate(CheckBrandedDatabaseUpdateRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CheckSqlToAccessUpdate", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        CheckSqlToAccessUpdateResponse CheckSqlToAccessUpdate(CheckSqlToAccessUpdateRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CheckSqlToAccessUpdate2", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        CheckSqlToAccessUpdate2Response CheckSqlToAccessUpdate2(CheckSqlToAccessUpdate2Request request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCustomDBLastUpdate", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCustomDBLastUpdateResponse GetCustomDBLastUpdate(GetCustomDBLastUpdateRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetCustomDBLastUpdateForMachine", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetCustomDBLastUpdateForMachineResponse GetCustomDBLastUpdateForMachine(GetCustomDBLastUpdateForMachineRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SetCustomDBLastUpdate", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        SetCustomDBLastUpdateResponse SetCustomDBLastUpdate(SetCustomDBLastUpdateRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/SetCustomDBLastUpdateForMachine", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        SetCustomDBLastUpdateForMachineResponse SetCustomDBLastUpdateForMachine(SetCustomDBLastUpdateForMachineRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IsUserInternal", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        IsUserInternalResponse IsUserInternal(IsUserInternalRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/DoesDotNetVersionExist", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        DoesDotNetVersionExistResponse DoesDotNetVersionExist(DoesDotNetVersionExistRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetFileChunkForDotNetFrameWork", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetFileChunkForDotNetFrameWorkResponse GetFileChunkForDotNetFrameWork(GetFileChunkForDotNetFrameWorkRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetTotalFileChunksForDotNetFrameWork", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetTotalFileChunksForDotNetFrameWorkResponse GetTotalFileChunksForDotNetFrameWork(GetTotalFileChunksForDotNetFrameWorkRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/UpdateMachinesAutoloaderLastStarted", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        UpdateMachinesAutoloaderLastStartedResponse UpdateMachinesAutoloaderLastStarted(UpdateMachinesAutoloaderLastStartedRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/CanAutoloaderDownload", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        CanAutoloaderDownloadResponse CanAutoloaderDownload(CanAutoloaderDownloadRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetClientsForUser", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetClientsForUserResponse GetClientsForUser(GetClientsForUserRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAutoloaderThrottleSettings", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAutoloaderThrottleSettingsResponse GetAutoloaderThrottleSettings(GetAutoloaderThrottleSettingsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAutoloaderThrottleClientExceptions", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAutoloaderThrottleClientExceptionsResponse GetAutoloaderThrottleClientExceptions(GetAutoloaderThrottleClientExceptionsRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/InsertOrUpdateAutoloaderThrottleRecord", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        InsertOrUpdateAutoloaderThrottleRecordResponse InsertOrUpdateAutoloaderThrottleRecord(InsertOrUpdateAutoloaderThrottleRecordRequest request);

        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/GetAutoloaderThrottleRecordCount", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute()]
        GetAutoloaderThrottleRecordCountResponse GetAutoloaderThrottleRecordCount(GetAutoloaderThrottleRecordCountRequest request);
    }
}
