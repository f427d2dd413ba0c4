namespace ZALDETIA.Autoloader.sAutoloader {
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="AutoloaderServicesSoap", Namespace="http://tempuri.org/")]
    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;
        
        private System.Threading.SendOrPostCallback BandwidthTestOperationCompleted;
        
        private System.Threading.SendOrPostCallback DownloadListOfApplicationInstallsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetRequiredDotNetVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkForApplicationInstallOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllRelatedVersions3OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllRelatedVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllRelatedVersions2OperationCompleted;
        
        private System.Threading.SendOrPostCallback IsLoggedInRemotelyOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerZippedManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerConfiguratorManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerPKManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerUnzippedPKManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerZippedPKPatchManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerZippedPKManifestOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentConfiguratorPKInformationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentTransformationPKInformationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentConfiguratorVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentPKVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentPKVersion2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentPKVersionForBrandsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKVersion2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetVersionIDOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetVersionID2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKVersionInformationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKDLLListOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetBrandVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentCenterpointDBVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetReportingDBVersionAndPKVendorsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCurrentReportingDBVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetReportingDBPasswordOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAutoloaderFileSizeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKSizeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileSizeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTotalFileChunkOperationCompleted;
        
        private System.Threading.SendOrPostCallback AutoloaderUpdaterGetTotalFileChunkOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTotalFileChunkForSQLToAccess2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAutoloaderFileChunkOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNZipOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSqlToAccessFileFileChunkNZip2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSqlToAccessIncrementalUpdateNoChunkNZipOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSqlToAccessIncrementalUpdateChunkNZip2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserSettingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetListOfXMLRowUpdatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetXMLRowUpdatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNCompressOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNCompress2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNCompress3OperationCompleted;
        
        private System.Threading.SendOrPostCallback AutoloaderUpdaterGetFileChunkNCompress3OperationCompleted;
        
        private System.Threading.SendOrPostCallback AddMachineInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback AddMachineInfo2OperationCompleted;
        
        private System.Threading.SendOrPostCallback AddDownloadInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTotalFileChunk2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerConfiguratorsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerConfiguratorOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAuthenticationTicketOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerManifestForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetApplicationNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetListOfAutoloaderFilesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetListOfAutoloaderFilesWithVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback IsAliveOperationCompleted;
        
        private System.Threading.SendOrPostCallback AreFilesExistOperationCompleted;
        
        private System.Threading.SendOrPostCallback IsFileExistOperationCompleted;
        
        private System.Threading.SendOrPostCallback FilesCountOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDotNetFrameworkVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserPermissionListOperationCompleted;
        
        private System.Threading.SendOrPostCallback CheckDatabaseUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback CheckBrandedDatabaseUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback CheckSqlToAccessUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback CheckSqlToAccessUpdate2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomDBLastUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomDBLastUpdateForMachineOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetCustomDBLastUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetCustomDBLastUpdateForMachineOperationCompleted;
        
        private System.Threading.SendOrPostCallback IsUserInternalOperationCompleted;
        
        private System.Threading.SendOrPostCallback DoesDotNetVersionExistOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkForDotNetFrameWorkOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTotalFileChunksForDotNetFrameWorkOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateMachinesAutoloaderLastStartedOperationCompleted;
        
        private System.Threading.SendOrPostCallback CanAutoloaderDownloadOperationCompleted;
        
        private System.Threading.SendOrPostCallback CanAutoloaderDownloadImprovedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAutoloaderThrottleSettingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAutoloaderThrottleClientExceptionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback InsertOrUpdateAutoloaderThrottleRecordOperationCompleted;
        
        private System.Threading.SendOrPostCallback InsertAutoloaderServerSideRecordsOperationCompleted;
        
        private System.Threading.SendOrPostCallback InsertAutoloaderSessionOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateAutoloaderSessionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAutoloaderThrottleRecordCountOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetListOfAllowablePKOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
        /// <remarks/>
        public AutoloaderServices() {
            this.Url = "http://localhost/MELRILIXReleaseDWebServices/AutoloaderServices.asmx";
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public ZALDETIASoapHeader ZALDETIASoapHeaderValue {
            get {
                return this.zaldeTiaSoapHeaderValueField;
            }
            set {
                this.zaldeTiaSoapHeaderValueField = value;
            }
        }
        
        /// <remarks/>
        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }
        
        /// <remarks/>
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public event BandwidthTestCompletedEventHandler BandwidthTestCompleted;
        
        /// <remarks/>
        public event DownloadListOfApplicationInstallsCompletedEventHandler DownloadListOfApplicationInstallsCompleted;
        
        /// <remarks/>
        public event GetRequiredDotNetVersionsCompletedEventHandler GetRequiredDotNetVersionsCompleted;
        
        /// <remarks/>
        public event GetFileChunkForApplicationInstallCompletedEventHandler GetFileChunkForApplicationInstallCompleted;
        
        /// <remarks/>
        public event GetAllRelatedVersions3CompletedEventHandler GetAllRelatedVersions3Completed;
        
        /// <remarks/>
        public event GetAllRelatedVersionsCompletedEventHandler GetAllRelatedVersionsCompleted;
        
        /// <remarks/>
        public event GetAllRelatedVersions2CompletedEventHandler GetAllRelatedVersions2Completed;
        
        /// <remarks/>
        public event IsLoggedInRemotelyCompletedEventHandler IsLoggedInRemotelyCompleted;
        
        /// <remarks/>
        public event GetServerManifestCompletedEventHandler GetServerManifestCompleted;
        
        /// <remarks/>
        public event GetServerZippedManifestCompletedEventHandler GetServerZippedManifestCompleted;
        
        /// <remarks/>
        public event GetServerConfiguratorManifestCompletedEventHandler GetServerConfiguratorManifestCompleted;
        
        /// <remarks/>
        public event GetServerPKManifestCompletedEventHandler GetServerPKManifestCompleted;
        
        /// <remarks/>
        public event GetServerUnzippedPKManifestCompletedEventHandler GetServerUnzippedPKManifestCompleted;
        
        /// <remarks/>
        public event GetServerZippedPKPatchManifestCompletedEventHandler GetServerZippedPKPatchManifestCompleted;
        
        /// <remarks/>
        public event GetServerZippedPKManifestCompletedEventHandler GetServerZippedPKManifestCompleted;
        
        /// <remarks/>
        public event GetCurrentConfiguratorPKInformationCompletedEventHandler GetCurrentConfiguratorPKInformationCompleted;
        
        /// <remarks/>
        public event GetCurrentTransformationPKInformationCompletedEventHandler GetCurrentTransformationPKInformationCompleted;
        
        /// <remarks/>
        public event GetCurrentConfiguratorVersionCompletedEventHandler GetCurrentConfiguratorVersionCompleted;
        
        /// <remarks/>
        public event GetCurrentPKVersionCompletedEventHandler GetCurrentPKVersionCompleted;
        
        /// <remarks/>
        public event GetCurrentPKVersion2CompletedEventHandler GetCurrentPKVersion2Completed;
        
        /// <remarks/>
        public event GetCurrentPKVersionForBrandsCompletedEventHandler GetCurrentPKVersionForBrandsCompleted;
        
        /// <remarks/>
        public event GetPKVersionCompletedEventHandler GetPKVersionCompleted;
        
        /// <remarks/>
        public event GetPKVersion2CompletedEventHandler GetPKVersion2Completed;
        
        /// <remarks/>
        public event GetVersionIDCompletedEventHandler GetVersionIDCompleted;
        
        /// <remarks/>
        public event GetVersionID2CompletedEventHandler GetVersionID2Completed;
        
        /// <remarks/>
        public event GetPKVersionInformationCompletedEventHandler GetPKVersionInformationCompleted;
        
        /// <remarks/>
        public event GetPKDLLListCompletedEventHandler GetPKDLLListCompleted;
        
        /// <remarks/>
        public event GetBrandVersionsCompletedEventHandler GetBrandVersionsCompleted;
        
        /// <remarks/>
        public event GetCurrentCenterpointDBVersionCompletedEventHandler GetCurrentCenterpointDBVersionCompleted;
        
        /// <remarks/>
        public event GetReportingDBVersionAndPKVendorsCompletedEventHandler GetReportingDBVersionAndPKVendorsCompleted;
        
        /// <remarks/>
        public event GetCurrentReportingDBVersionCompletedEventHandler GetCurrentReportingDBVersionCompleted;
        
        /// <remarks/>
        public event GetReportingDBPasswordCompletedEventHandler GetReportingDBPasswordCompleted;
        
        /// <remarks/>
        public event GetAutoloaderFileSizeCompletedEventHandler GetAutoloaderFileSizeCompleted;
        
        /// <remarks/>
        public event GetPKSizeCompletedEventHandler GetPKSizeCompleted;
        
        /// <remarks/>
        public event GetFileSizeCompletedEventHandler GetFileSizeCompleted;
        
        /// <remarks/>
        public event GetTotalFileChunkCompletedEventHandler GetTotalFileChunkCompleted;
        
        /// <remarks/>
        public event AutoloaderUpdaterGetTotalFileChunkCompletedEventHandler AutoloaderUpdaterGetTotalFileChunkCompleted;
        
        /// <remarks/>
        public event GetTotalFileChunkForSQLToAccess2CompletedEventHandler GetTotalFileChunkForSQLToAccess2Completed;
        
        /// <remarks/>
        public event GetFileCompletedEventHandler GetFileCompleted;
        
        /// <remarks/>
        public event GetAutoloaderFileChunkCompletedEventHandler GetAutoloaderFileChunkCompleted;
        
        /// <remarks/>
        public event GetFileChunkCompletedEventHandler GetFileChunkCompleted;
        
        /// <remarks/>
        public event GetFileChunkNZipCompletedEventHandler GetFileChunkNZipCompleted;
        
        /// <remarks/>
        public event GetSqlToAccessFileFileChunkNZip2CompletedEventHandler GetSqlToAccessFileFileChunkNZip2Completed;
        
        /// <remarks/>
        public event GetSqlToAccessIncrementalUpdateNoChunkNZipCompletedEventHandler GetSqlToAccessIncrementalUpdateNoChunkNZipCompleted;
        
        /// <remarks/>
        public event GetSqlToAccessIncrementalUpdateChunkNZip2CompletedEventHandler GetSqlToAccessIncrementalUpdateChunkNZip2Completed;
        
        /// <remarks/>
        public event GetUserSettingsCompletedEventHandler GetUserSettingsCompleted;
        
        /// <remarks/>
        public event GetListOfXMLRowUpdatesCompletedEventHandler GetListOfXMLRowUpdatesCompleted;
        
        /// <remarks/>
        public event GetXMLRowUpdatesCompletedEventHandler GetXMLRowUpdatesCompleted;
        
        /// <remarks/>
        public event GetFileChunkNCompressCompletedEventHandler GetFileChunkNCompressCompleted;
        
        /// <remarks/>
        public event GetFileChunkNCompress2CompletedEventHandler GetFileChunkNCompress2Completed;
        
        /// <remarks/>
        public event GetFileChunkNCompress3CompletedEventHandler GetFileChunkNCompress3Completed;
        
        /// <remarks/>
        public event AutoloaderUpdaterGetFileChunkNCompress3CompletedEventHandler AutoloaderUpdaterGetFileChunkNCompress3Completed;
        
        /// <remarks/>
        public event AddMachineInfoCompletedEventHandler AddMachineInfoCompleted;
        
        /// <remarks/>
        public event AddMachineInfo2CompletedEventHandler AddMachineInfo2Completed;
        
        /// <remarks/>
        public event AddDownloadInfoCompletedEventHandler AddDownloadInfoCompleted;
        
        /// <remarks/>
        public event GetTotalFileChunk2CompletedEventHandler GetTotalFileChunk2Completed;
        
        /// <remarks/>
        public event GetServerConfiguratorsCompletedEventHandler GetServerConfiguratorsCompleted;
        
        /// <remarks/>
        public event GetServerConfiguratorCompletedEventHandler GetServerConfiguratorCompleted;
        
        /// <remarks/>
        public event GetAuthenticationTicketCompletedEventHandler GetAuthenticationTicketCompleted;
        
        /// <remarks/>
        public event GetServerManifestForUserCompletedEventHandler GetServerManifestForUserCompleted;
        
        /// <remarks/>
        public event GetApplicationNameCompletedEventHandler GetApplicationNameCompleted;
        
        /// <remarks/>
        public event GetListOfAutoloaderFilesCompletedEventHandler GetListOfAutoloaderFilesCompleted;
        
        /// <remarks/>
        public event GetListOfAutoloaderFilesWithVersionsCompletedEventHandler GetListOfAutoloaderFilesWithVersionsCompleted;
        
        /// <remarks/>
        public event IsAliveCompletedEventHandler IsAliveCompleted;
        
        /// <remarks/>
        public event AreFilesExistCompletedEventHandler AreFilesExistCompleted;
        
        /// <remarks/>
        public event IsFileExistCompletedEventHandler IsFileExistCompleted;
        
        /// <remarks/>
        public event FilesCountCompletedEventHandler FilesCountCompleted;
        
        /// <remarks/>
        public event GetDotNetFrameworkVersionCompletedEventHandler GetDotNetFrameworkVersionCompleted;
        
        /// <remarks/>
        public event GetUserPermissionListCompletedEventHandler GetUserPermissionListCompleted;
        
        /// <remarks/>
        public event CheckDatabaseUpdateCompletedEventHandler CheckDatabaseUpdateCompleted;
        
        /// <remarks/>
        public event CheckBrandedDatabaseUpdateCompletedEventHandler CheckBrandedDatabaseUpdateCompleted;
        
        /// <remarks/>
        public event CheckSqlToAccessUpdateCompletedEventHandler CheckSqlToAccessUpdateCompleted;
        
        /// <remarks/>
        public event CheckSqlToAccessUpdate2CompletedEventHandler CheckSqlToAccessUpdate2Completed;
        
        /// <remarks/>
        public event GetCustomDBLastUpdateCompletedEventHandler GetCustomDBLastUpdateCompleted;
        
        /// <remarks/>
        public event GetCustomDBLastUpdateForMachineCompletedEventHandler GetCustomDBLastUpdateForMachineCompleted;
        
        /// <remarks/>
        public event SetCustomDBLastUpdateCompletedEventHandler SetCustomDBLastUpdateCompleted;
        
        /// <remarks/>
        public event SetCustomDBLastUpdateForMachineCompletedEventHandler SetCustomDBLastUpdateForMachineCompleted;
        
        /// <remarks/>
        public event IsUserInternalCompletedEventHandler IsUserInternalCompleted;
        
        /// <remarks/>
        public event DoesDotNetVersionExistCompletedEventHandler DoesDotNetVersionExistCompleted;
        
        /// <remarks/>
        public event GetFileChunkForDotNetFrameWorkCompletedEventHandler GetFileChunkForDotNetFrameWorkCompleted;
        
        /// <remarks/>
        public event GetTotalFileChunksForDotNetFrameWorkCompletedEventHandler GetTotalFileChunksForDotNetFrameWorkCompleted;
        
        /// <remarks/>
        public event UpdateMachinesAutoloaderLastStartedCompletedEventHandler UpdateMachinesAutoloaderLastStartedCompleted;
        
        /// <remarks/>
        public event CanAutoloaderDownloadCompletedEventHandler CanAutoloaderDownloadCompleted;
        
        /// <remarks/>
        public event CanAutoloaderDownloadImprovedCompletedEventHandler CanAutoloaderDownloadImprovedCompleted;
        
        /// <remarks/>
        public event GetClientsForUserCompletedEventHandler GetClientsForUserCompleted;
        
        /// <remarks/>
        public event GetAutoloaderThrottleSettingsCompletedEventHandler GetAutoloaderThrottleSettingsCompleted;
        
        /// <remarks/>
        public event GetAutoloaderThrottleClientExceptionsCompletedEventHandler GetAutoloaderThrottleClientExceptionsCompleted;
        
        /// <remarks/>
        public event InsertOrUpdateAutoloaderThrottleRecordCompletedEventHandler InsertOrUpdateAutoloaderThrottleRecordCompleted;
        
        /// <remarks/>
        public event InsertAutoloaderServerSideRecordsCompletedEventHandler InsertAutoloaderServerSideRecordsCompleted;
        
        /// <remarks/>
        public event InsertAutoloaderSessionCompletedEventHandler InsertAutoloaderSessionCompleted;
        
        /// <remarks/>
        public event UpdateAutoloaderSessionCompletedEventHandler UpdateAutoloaderSessionCompleted;
        
        /// <remarks/>
        public event GetAutoloaderThrottleRecordCountCompletedEventHandler GetAutoloaderThrottleRecordCountCompleted;
        
        /// <remarks/>
        public event GetListOfAllowablePKCompletedEventHandler GetListOfAllowablePKCompleted;
    }
}
