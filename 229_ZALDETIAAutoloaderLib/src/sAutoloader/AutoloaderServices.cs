namespace ZALDETIA.AutoloaderLib.sAutoloader {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="AutoloaderServicesSoap", Namespace="http://tempuri.org/")]
    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private SessionToken m_oSession;
        private string m_sSessionID;
        
        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;
        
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
        
        private System.Threading.SendOrPostCallback SaveAutoLoaderUpdateLoggingOperationCompleted;
        
        private System.Threading.SendOrPostCallback BandwidthTestOperationCompleted;
        
        private System.Threading.SendOrPostCallback DownloadListOfLocalizationDBEntriesOperationCompleted;
        
        private System.Threading.SendOrPostCallback DownloadListOfApplicationInstallsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetRequiredDotNetVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetRequiredDotNetVersions2OperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetVersionID3OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKVersionInformationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKDLLListOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPKDLLList2OperationCompleted;
        
        private System.Threading.SendOrPostCallback WriteCacheManagerSessionDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCacheManagerPKTargetsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetImageReleaseVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetBrandVersionsOperationCompleted;

        private System.Threading.SendOrPostCallback GetCurrentCenterpointDBVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAdditionalInformationNeededForManifestProcessingOperationCompleted;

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
        
        private System.Threading.SendOrPostCallback GetListOfXMLRowUpdates2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetXMLRowUpdatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNCompressOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNCompress2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFileChunkNCompress3OperationCompleted;
        
        private System.Threading.SendOrPostCallback AutoloaderUpdaterGetFileChunkNCompress3OperationCompleted;
        
        private System.Threading.SendOrPostCallback AddMachineInfoWithParamsOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetAutoloaderFilesInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback IsAliveOperationCompleted;

        private System.Threading.SendOrPostCallback AreFilesExistOperationCompleted;

        private System.Threading.SendOrPostCallback IsFileExistOperationCompleted;

        private System.Threading.SendOrPostCallback FilesCountOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDotNetFrameworkVersionOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserPermissionListOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
		public AutoloaderServices(SessionToken session, string sessionID) {
			this.Url = global::ZALDETIA.AutoloaderLib.Properties.Settings.Default.AutoloaderUpdaterApp_sAutoloader_AutoloaderServices;
			if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
				this.UseDefaultCredentials = true;
				this.useDefaultCredentialsSetExplicitly = false;
			}
			else {
				this.useDefaultCredentialsSetExplicitly = true;
			}

			SetSessionCookie(session, sessionID);
		}

		public void SetSessionCookie(SessionToken session, string sessionID) {
			m_oSession = session;
			m_sSessionID = sessionID;
		}

		protected override System.Net.WebRequest GetWebRequest(Uri uri) {
			System.Net.WebRequest webRequest = base.GetWebRequest(uri);

			if (m_oSession != null) {
				webRequest.Headers.Add("FENMEROSessionID", m_oSession.FENMEROSessionCookie);
				webRequest.Headers.Add("SessionID", m_sSessionID);
			}

			return webRequest;
		}
			

        public AutoloaderServices() {
            this.Url = global::ZALDETIA.AutoloaderLib.Properties.Settings.Default.AutoloaderUpdaterApp_sAutoloader_AutoloaderServices;
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public ZALDETIASoapHeader ZALDETIASoapHeaderValue {
            get {
                return this.zaldeTiaSoapHeaderValueField;
            }
            set {
                this.zaldeTiaSoapHeaderValueField = value;
            }
        }
        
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
        
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public event CheckDatabaseUpdateCompletedEventHandler CheckDatabaseUpdateCompleted;
        
        public event CheckBrandedDatabaseUpdateCompletedEventHandler CheckBrandedDatabaseUpdateCompleted;
        
        public event CheckSqlToAccessUpdateCompletedEventHandler CheckSqlToAccessUpdateCompleted;
        
        public event CheckSqlToAccessUpdate2CompletedEventHandler CheckSqlToAccessUpdate2Completed;
        
        public event GetCustomDBLastUpdateCompletedEventHandler GetCustomDBLastUpdateCompleted;
        
        public event GetCustomDBLastUpdateForMachineCompletedEventHandler GetCustomDBLastUpdateForMachineCompleted;
        
        public event SetCustomDBLastUpdateCompletedEventHandler SetCustomDBLastUpdateCompleted;
        
        public event SetCustomDBLastUpdateForMachineCompletedEventHandler SetCustomDBLastUpdateForMachineCompleted;
        
        public event IsUserInternalCompletedEventHandler IsUserInternalCompleted;
        
        public event DoesDotNetVersionExistCompletedEventHandler DoesDotNetVersionExistCompleted;
        
        public event GetFileChunkForDotNetFrameWorkCompletedEventHandler GetFileChunkForDotNetFrameWorkCompleted;
        
        public event GetTotalFileChunksForDotNetFrameWorkCompletedEventHandler GetTotalFileChunksForDotNetFrameWorkCompleted;
        
        public event UpdateMachinesAutoloaderLastStartedCompletedEventHandler UpdateMachinesAutoloaderLastStartedCompleted;
        
        public event CanAutoloaderDownloadCompletedEventHandler CanAutoloaderDownloadCompleted;
        
        public event CanAutoloaderDownloadImprovedCompletedEventHandler CanAutoloaderDownloadImprovedCompleted;
        
        public event GetClientsForUserCompletedEventHandler GetClientsForUserCompleted;
        
        public event GetAutoloaderThrottleSettingsCompletedEventHandler GetAutoloaderThrottleSettingsCompleted;
        
        public event GetAutoloaderThrottleClientExceptionsCompletedEventHandler GetAutoloaderThrottleClientExceptionsCompleted;
        
        public event InsertOrUpdateAutoloaderThrottleRecordCompletedEventHandler InsertOrUpdateAutoloaderThrottleRecordCompleted;
        
        public event InsertAutoloaderServerSideRecordsCompletedEventHandler InsertAutoloaderServerSideRecordsCompleted;
        
        public event InsertAutoloaderSessionCompletedEventHandler InsertAutoloaderSessionCompleted;
        
        public event UpdateAutoloaderSessionCompletedEventHandler UpdateAutoloaderSessionCompleted;
        
        public event GetAutoloaderThrottleRecordCountCompletedEventHandler GetAutoloaderThrottleRecordCountCompleted;
        
        public event GetListOfAllowablePKCompletedEventHandler GetListOfAllowablePKCompleted;
        
        public event SaveAutoLoaderUpdateLoggingCompletedEventHandler SaveAutoLoaderUpdateLoggingCompleted;
        
        public event BandwidthTestCompletedEventHandler BandwidthTestCompleted;
        
        public event DownloadListOfLocalizationDBEntriesCompletedEventHandler DownloadListOfLocalizationDBEntriesCompleted;
        
        public event DownloadListOfApplicationInstallsCompletedEventHandler DownloadListOfApplicationInstallsCompleted;
        
        public event GetRequiredDotNetVersionsCompletedEventHandler GetRequiredDotNetVersionsCompleted;
        
        public event GetRequiredDotNetVersions2CompletedEventHandler GetRequiredDotNetVersions2Completed;
        
		public event GetFileChunkForApplicationInstallCompletedEventHandler GetFileChunkForApplicationInstallCompleted;
        
        public event GetAllRelatedVersions3CompletedEventHandler GetAllRelatedVersions3Completed;
        
        public event GetAllRelatedVersionsCompletedEventHandler GetAllRelatedVersionsCompleted;
        
        public event GetAllRelatedVersions2CompletedEventHandler GetAllRelatedVersions2Completed;
        
        public event IsLoggedInRemotelyCompletedEventHandler IsLoggedInRemotelyCompleted;
        
        public event GetServerManifestCompletedEventHandler GetServerManifestCompleted;
        
        public event GetServerZippedManifestCompletedEventHandler GetServerZippedManifestCompleted;
        
        public event GetServerConfiguratorManifestCompletedEventHandler GetServerConfiguratorManifestCompleted;
        
        public event GetServerPKManifestCompletedEventHandler GetServerPKManifestCompleted;
        
        public event GetServerUnzippedPKManifestCompletedEventHandler GetServerUnzippedPKManifestCompleted;
        
        public event GetServerZippedPKPatchManifestCompletedEventHandler GetServerZippedPKPatchManifestCompleted;
        
        public event GetServerZippedPKManifestCompletedEventHandler GetServerZippedPKManifestCompleted;
        
        public event GetCurrentConfiguratorPKInformationCompletedEventHandler GetCurrentConfiguratorPKInformationCompleted;
        
        public event GetCurrentTransformationPKInformationCompletedEventHandler GetCurrentTransformationPKInformationCompleted;
        
        public event GetCurrentConfiguratorVersionCompletedEventHandler GetCurrentConfiguratorVersionCompleted;
        
        public event GetCurrentPKVersionCompletedEventHandler GetCurrentPKVersionCompleted;
        
        public event GetCurrentPKVersion2CompletedEventHandler GetCurrentPKVersion2Completed;

        public event GetCurrentPKVersionForBrandsCompletedEventHandler GetCurrentPKVersionForBrandsCompleted;
        
        public event GetPKVersionCompletedEventHandler GetPKVersionCompleted;
        
        public event GetPKVersion2CompletedEventHandler GetPKVersion2Completed;
        
        public event GetVersionIDCompletedEventHandler GetVersionIDCompleted;
        
        public event GetVersionID2CompletedEventHandler GetVersionID2Completed;
        
        public event GetVersionID3CompletedEventHandler GetVersionID3Completed;
        
        public event GetPKVersionInformationCompletedEventHandler GetPKVersionInformationCompleted;
        
        public event GetPKDLLListCompletedEventHandler GetPKDLLListCompleted;
        
        public event GetPKDLLList2CompletedEventHandler GetPKDLLList2Completed;
        
        public event WriteCacheManagerSessionDataCompletedEventHandler WriteCacheManagerSessionDataCompleted;
        
        public event GetCacheManagerPKTargetsCompletedEventHandler GetCacheManagerPKTargetsCompleted;
        
        public event GetImageReleaseVersionsCompletedEventHandler GetImageReleaseVersionsCompleted;
        
        public event GetBrandVersionsCompletedEventHandler GetBrandVersionsCompleted;
        
        public event GetCurrentCenterpointDBVersionCompletedEventHandler GetCurrentCenterpointDBVersionCompleted;
        
        public event GetAdditionalInformationNeededForManifestProcessingCompletedEventHandler GetAdditionalInformationNeededForManifestProcessingCompleted;
        
        public event GetReportingDBVersionAndPKVendorsCompletedEventHandler GetReportingDBVersionAndPKVendorsCompleted;
        
        public event GetCurrentReportingDBVersionCompletedEventHandler GetCurrentReportingDBVersionCompleted;
        
        public event GetReportingDBPasswordCompletedEventHandler GetReportingDBPasswordCompleted;
        
        public event GetAutoloaderFileSizeCompletedEventHandler GetAutoloaderFileSizeCompleted;
        
        public event GetPKSizeCompletedEventHandler GetPKSizeCompleted;
        
        public event GetFileSizeCompletedEventHandler GetFileSizeCompleted;
        
        public event GetTotalFileChunkCompletedEventHandler GetTotalFileChunkCompleted;
        
        public event AutoloaderUpdaterGetTotalFileChunkCompletedEventHandler AutoloaderUpdaterGetTotalFileChunkCompleted;
        
        public event GetTotalFileChunkForSQLToAccess2CompletedEventHandler GetTotalFileChunkForSQLToAccess2Completed;
        
        public event GetFileCompletedEventHandler GetFileCompleted;
        
        public event GetAutoloaderFileChunkCompletedEventHandler GetAutoloaderFileChunkCompleted;
        
        public event GetFileChunkCompletedEventHandler GetFileChunkCompleted;
        
        public event GetFileChunkNZipCompletedEventHandler GetFileChunkNZipCompleted;
        
        public event GetSqlToAccessFileFileChunkNZip2CompletedEventHandler GetSqlToAccessFileFileChunkNZip2Completed;
        
        public event GetSqlToAccessIncrementalUpdateNoChunkNZipCompletedEventHandler GetSqlToAccessIncrementalUpdateNoChunkNZipCompleted;
        
		public event GetSqlToAccessIncrementalUpdateChunkNZip2CompletedEventHandler GetSqlToAccessIncrementalUpdateChunkNZip2Completed;

        public event GetUserSettingsCompletedEventHandler GetUserSettingsCompleted;
        
        public event GetListOfXMLRowUpdatesCompletedEventHandler GetListOfXMLRowUpdatesCompleted;
        
        public event GetListOfXMLRowUpdates2CompletedEventHandler GetListOfXMLRowUpdates2Completed;
        
        public event GetXMLRowUpdatesCompletedEventHandler GetXMLRowUpdatesCompleted;
        
        public event GetFileChunkNCompressCompletedEventHandler GetFileChunkNCompressCompleted;
        
        public event GetFileChunkNCompress2CompletedEventHandler GetFileChunkNCompress2Completed;
        
        public event GetFileChunkNCompress3CompletedEventHandler GetFileChunkNCompress3Completed;
        
        public event AutoloaderUpdaterGetFileChunkNCompress3CompletedEventHandler AutoloaderUpdaterGetFileChunkNCompress3Completed;
        
        public event AddMachineInfoWithParamsCompletedEventHandler AddMachineInfoWithParamsCompleted;
        
        public event AddMachineInfoCompletedEventHandler AddMachineInfoCompleted;
        
        public event AddMachineInfo2CompletedEventHandler AddMachineInfo2Completed;
        
        public event AddDownloadInfoCompletedEventHandler AddDownloadInfoCompleted;
        
        public event GetTotalFileChunk2CompletedEventHandler GetTotalFileChunk2Completed;
        
        public event GetServerConfiguratorsCompletedEventHandler GetServerConfiguratorsCompleted;
        
        public event GetServerConfiguratorCompletedEventHandler GetServerConfiguratorCompleted;
        
        public event GetAuthenticationTicketCompletedEventHandler GetAuthenticationTicketCompleted;
        
        public event GetServerManifestForUserCompletedEventHandler GetServerManifestForUserCompleted;
        
        public event GetApplicationNameCompletedEventHandler GetApplicationNameCompleted;
        
        public event GetListOfAutoloaderFilesCompletedEventHandler GetListOfAutoloaderFilesCompleted;
        
        public event GetListOfAutoloaderFilesWithVersionsCompletedEventHandler GetListOfAutoloaderFilesWithVersionsCompleted;
        
        public event GetAutoloaderFilesInfoCompletedEventHandler GetAutoloaderFilesInfoCompleted;
        
        public event IsAliveCompletedEventHandler IsAliveCompleted;

        public event AreFilesExistCompletedEventHandler AreFilesExistCompleted;

        public event IsFileExistCompletedEventHandler IsFileExistCompleted;

        public event FilesCountCompletedEventHandler FilesCountCompleted;
        
        public event GetDotNetFrameworkVersionCompletedEventHandler GetDotNetFrameworkVersionCompleted;
        
        public event GetUserPermissionListCompletedEventHandler GetUserPermissionListCompleted;
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckDatabaseUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CheckDatabaseUpdate(ref string ReturnXML, string ManifestXML) {
            object[] results = this.Invoke("CheckDatabaseUpdate", new object[] {
                        ReturnXML,
                        ManifestXML});
            ReturnXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void CheckDatabaseUpdateAsync(string ReturnXML, string ManifestXML) {
            this.CheckDatabaseUpdateAsync(ReturnXML, ManifestXML, null);
        }
        
        public void CheckDatabaseUpdateAsync(string ReturnXML, string ManifestXML, object userState) {
            if ((this.CheckDatabaseUpdateOperationCompleted == null)) {
                this.CheckDatabaseUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCheckDatabaseUpdateOperationCompleted);
            }
            this.InvokeAsync("CheckDatabaseUpdate", new object[] {
                        ReturnXML,
                        ManifestXML}, this.CheckDatabaseUpdateOperationCompleted, userState);
        }
        
        private void OnCheckDatabaseUpdateOperationCompleted(object arg) {
            if ((this.CheckDatabaseUpdateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CheckDatabaseUpdateCompleted(this, new CheckDatabaseUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckBrandedDatabaseUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CheckBrandedDatabaseUpdate(ref string ReturnXML, string ManifestXML) {
            object[] results = this.Invoke("CheckBrandedDatabaseUpdate", new object[] {
                        ReturnXML,
                        ManifestXML});
            ReturnXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void CheckBrandedDatabaseUpdateAsync(string ReturnXML, string ManifestXML) {
            this.CheckBrandedDatabaseUpdateAsync(ReturnXML, ManifestXML, null);
        }
        
        public void CheckBrandedDatabaseUpdateAsync(string ReturnXML, string ManifestXML, object userState) {
            if ((this.CheckBrandedDatabaseUpdateOperationCompleted == null)) {
                this.CheckBrandedDatabaseUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCheckBrandedDatabaseUpdateOperationCompleted);
            }
            this.InvokeAsync("CheckBrandedDatabaseUpdate", new object[] {
                        ReturnXML,
                        ManifestXML}, this.CheckBrandedDatabaseUpdateOperationCompleted, userState);
        }
        
        private void OnCheckBrandedDatabaseUpdateOperationCompleted(object arg) {
            if ((this.CheckBrandedDatabaseUpdateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CheckBrandedDatabaseUpdateCompleted(this, new CheckBrandedDatabaseUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSqlToAccessUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CheckSqlToAccessUpdate(ref string ReturnXML, string ManifestXML, bool IsInternalUser, bool IsCachePopulator) {
            object[] results = this.Invoke("CheckSqlToAccessUpdate", new object[] {
                        ReturnXML,
                        ManifestXML,
                        IsInternalUser,
                        IsCachePopulator});
            ReturnXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void CheckSqlToAccessUpdateAsync(string ReturnXML, string ManifestXML, bool IsInternalUser, bool IsCachePopulator) {
            this.CheckSqlToAccessUpdateAsync(ReturnXML, ManifestXML, IsInternalUser, IsCachePopulator, null);
        }
        
        public void CheckSqlToAccessUpdateAsync(string ReturnXML, string ManifestXML, bool IsInternalUser, bool IsCachePopulator, object userState) {
            if ((this.CheckSqlToAccessUpdateOperationCompleted == null)) {
                this.CheckSqlToAccessUpdateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCheckSqlToAccessUpdateOperationCompleted);
            }
            this.InvokeAsync("CheckSqlToAccessUpdate", new object[] {
                        ReturnXML,
                        ManifestXML,
                        IsInternalUser,
                        IsCachePopulator}, this.CheckSqlToAccessUpdateOperationCompleted, userState);
        }
        
        private void OnCheckSqlToAccessUpdateOperationCompleted(object arg) {
            if ((this.CheckSqlToAccessUpdateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CheckSqlToAccessUpdateCompleted(this, new CheckSqlToAccessUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSqlToAccessUpdate2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CheckSqlToAccessUpdate2(ref string ReturnXML, string ManifestXML, bool IsCachePopulator) {
            object[] results = this.Invoke("CheckSqlToAccessUpdate2", new object[] {
                        ReturnXML,
                        ManifestXML,
                        IsCachePopulator});
            ReturnXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void CheckSqlToAccessUpdate2Async(string ReturnXML, string ManifestXML, bool IsCachePopulator) {
            this.CheckSqlToAccessUpdate2Async(ReturnXML, ManifestXML, IsCachePopulator, null);
        }
        
        public void CheckSqlToAccessUpdate2Async(string ReturnXML, string ManifestXML, bool IsCachePopulator, object userState) {
            if ((this.CheckSqlToAccessUpdate2OperationCompleted == null)) {
                this.CheckSqlToAccessUpdate2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnCheckSqlToAccessUpdate2OperationCompleted);
            }
            this.InvokeAsync("CheckSqlToAccessUpdate2", new object[] {
                        ReturnXML,
                        ManifestXML,
                        IsCachePopulator}, this.CheckSqlToAccessUpdate2OperationCompleted, userState);
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveAutoLoaderUpdateLogging", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SaveAutoLoaderUpdateLogging(string RecordXml) {
            this.Invoke("SaveAutoLoaderUpdateLogging", new object[] {
                        RecordXml});
        }
    }
}
