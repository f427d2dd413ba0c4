using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using System.Net;
using System.Threading;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccess.sAutoloader
{
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
	[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name = "AutoloaderServicesSoap", Namespace = "http://tempuri.org/")]
    public partial class AutoloaderServices: System.Web.Services.Protocols.SoapHttpClientProtocol
    {
        private SessionToken m_oSession = null;
        private string m_sSessionID;

        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;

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

        private bool useDefaultCredentialsSetExplicitly;

        public void SetSessionCookie(SessionToken session, string sessionID)
        {
            m_oSession = session;
            m_sSessionID = sessionID;
        }
        protected override WebRequest GetWebRequest(Uri uri)
        {
            WebRequest wr = base.GetWebRequest(uri);
            if (m_oSession != null)
            {
                wr.Headers.Add("FENMEROSessionID", m_oSession.FENMEROSessionCookie);
                wr.Headers.Add("SessionID", m_sSessionID);
            }
            return wr;
        }

		public AutoloaderServices() {
			this.Url = "http://localhost/FENMEROWebServices/autoloaderservices.asmx";
			if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
				this.UseDefaultCredentials = true;
				this.useDefaultCredentialsSetExplicitly = false;
			}
			else {
				this.useDefaultCredentialsSetExplicitly = true;
			}
		}

        public AutoloaderServices(SessionToken session, string sessionID)
		{
			this.Url = global::ZALDETIA.RemoteDataAccess.Properties.Settings.Default.RemoteDataAccess_sAutoloader_AutoloaderServices;
			if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
				this.UseDefaultCredentials = true;
				this.useDefaultCredentialsSetExplicitly = false;
			}
			else {
				this.useDefaultCredentialsSetExplicitly = true;
			}
            SetSessionCookie(session, sessionID);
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
        
        public event DownloadListOfApplicationInstallsCompletedEventHandler DownloadListOfApplicationInstallsCompleted;
        
        public event GetRequiredDotNetVersionsCompletedEventHandler GetRequiredDotNetVersionsCompleted;
        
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
        
        public event GetPKVersionInformationCompletedEventHandler GetPKVersionInformationCompleted;
        
        public event GetPKDLLListCompletedEventHandler GetPKDLLListCompleted;
        
        public event GetBrandVersionsCompletedEventHandler GetBrandVersionsCompleted;
        
        public event GetCurrentCenterpointDBVersionCompletedEventHandler GetCurrentCenterpointDBVersionCompleted;
        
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
        
        public event GetXMLRowUpdatesCompletedEventHandler GetXMLRowUpdatesCompleted;
        
        public event GetFileChunkNCompressCompletedEventHandler GetFileChunkNCompressCompleted;
        
        public event GetFileChunkNCompress2CompletedEventHandler GetFileChunkNCompress2Completed;
        
        public event GetFileChunkNCompress3CompletedEventHandler GetFileChunkNCompress3Completed;
        
        public event AutoloaderUpdaterGetFileChunkNCompress3CompletedEventHandler AutoloaderUpdaterGetFileChunkNCompress3Completed;
        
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
        
        public event IsAliveCompletedEventHandler IsAliveCompleted;
        
        public event AreFilesExistCompletedEventHandler AreFilesExistCompleted;
        
        public event IsFileExistCompletedEventHandler IsFileExistCompleted;
        
        public event FilesCountCompletedEventHandler FilesCountCompleted;
        
        public event GetDotNetFrameworkVersionCompletedEventHandler GetDotNetFrameworkVersionCompleted;
        
        public event GetUserPermissionListCompletedEventHandler GetUserPermissionListCompleted;
        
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
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateMachinesAutoloaderLastStarted", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateMachinesAutoloaderLastStarted(System.Guid MachineID) {
            object[] results = this.Invoke("UpdateMachinesAutoloaderLastStarted", new object[] {
                        MachineID});
            return ((ReturnCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginUpdateMachinesAutoloaderLastStarted(System.Guid MachineID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateMachinesAutoloaderLastStarted", new object[] {
                        MachineID}, callback, asyncState);
        }
        
        public ReturnCodes EndUpdateMachinesAutoloaderLastStarted(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReturnCodes)(results[0]));
        }
        
        public void UpdateMachinesAutoloaderLastStartedAsync(System.Guid MachineID) {
            this.UpdateMachinesAutoloaderLastStartedAsync(MachineID, null);
        }
        
        public void UpdateMachinesAutoloaderLastStartedAsync(System.Guid MachineID, object userState) {
            if ((this.UpdateMachinesAutoloaderLastStartedOperationCompleted == null)) {
                this.UpdateMachinesAutoloaderLastStartedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateMachinesAutoloaderLastStartedOperationCompleted);
            }
            this.InvokeAsync("UpdateMachinesAutoloaderLastStarted", new object[] {
                        MachineID}, this.UpdateMachinesAutoloaderLastStartedOperationCompleted, userState);
        }
        
        private void OnUpdateMachinesAutoloaderLastStartedOperationCompleted(object arg) {
            if ((this.UpdateMachinesAutoloaderLastStartedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateMachinesAutoloaderLastStartedCompleted(this, new UpdateMachinesAutoloaderLastStartedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanAutoloaderDownload", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool CanAutoloaderDownload() {
            object[] results = this.Invoke("CanAutoloaderDownload", new object[0]);
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginCanAutoloaderDownload(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CanAutoloaderDownload", new object[0], callback, asyncState);
        }
        
        public bool EndCanAutoloaderDownload(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        public void CanAutoloaderDownloadAsync() {
            this.CanAutoloaderDownloadAsync(null);
        }
        
        public void CanAutoloaderDownloadAsync(object userState) {
            if ((this.CanAutoloaderDownloadOperationCompleted == null)) {
                this.CanAutoloaderDownloadOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCanAutoloaderDownloadOperationCompleted);
            }
            this.InvokeAsync("CanAutoloaderDownload", new object[0], this.CanAutoloaderDownloadOperationCompleted, userState);
        }
        
        private void OnCanAutoloaderDownloadOperationCompleted(object arg) {
            if ((this.CanAutoloaderDownloadCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CanAutoloaderDownloadCompleted(this, new CanAutoloaderDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanAutoloaderDownloadImproved", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CanAutoloaderDownloadImproved(out bool canAutoload) {
            object[] results = this.Invoke("CanAutoloaderDownloadImproved", new object[0]);
            canAutoload = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginCanAutoloaderDownloadImproved(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CanAutoloaderDownloadImproved", new object[0], callback, asyncState);
        }
        
        public ReturnCodes EndCanAutoloaderDownloadImproved(System.IAsyncResult asyncResult, out bool canAutoload) {
            object[] results = this.EndInvoke(asyncResult);
            canAutoload = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        public void CanAutoloaderDownloadImprovedAsync() {
            this.CanAutoloaderDownloadImprovedAsync(null);
        }
        
        public void CanAutoloaderDownloadImprovedAsync(object userState) {
            if ((this.CanAutoloaderDownloadImprovedOperationCompleted == null)) {
                this.CanAutoloaderDownloadImprovedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCanAutoloaderDownloadImprovedOperationCompleted);
            }
            this.InvokeAsync("CanAutoloaderDownloadImproved", new object[0], this.CanAutoloaderDownloadImprovedOperationCompleted, userState);
        }
        
        private void OnCanAutoloaderDownloadImprovedOperationCompleted(object arg) {
            if ((this.CanAutoloaderDownloadImprovedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CanAutoloaderDownloadImprovedCompleted(this, new CanAutoloaderDownloadImprovedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetClientsForUser(System.Guid gUserId) {
            object[] results = this.Invoke("GetClientsForUser", new object[] {
                        gUserId});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginGetClientsForUser(System.Guid gUserId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientsForUser", new object[] {
                        gUserId}, callback, asyncState);
        }
        
        public string EndGetClientsForUser(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        public void GetClientsForUserAsync(System.Guid gUserId) {
            this.GetClientsForUserAsync(gUserId, null);
        }
        
        public void GetClientsForUserAsync(System.Guid gUserId, object userState) {
            if ((this.GetClientsForUserOperationCompleted == null)) {
                this.GetClientsForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientsForUserOperationCompleted);
            }
            this.InvokeAsync("GetClientsForUser", new object[] {
                        gUserId}, this.GetClientsForUserOperationCompleted, userState);
        }
        
        private void OnGetClientsForUserOperationCompleted(object arg) {
            if ((this.GetClientsForUserCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientsForUserCompleted(this, new GetClientsForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAutoloaderThrottleSettings", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void GetAutoloaderThrottleSettings(ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled) {
            object[] results = this.Invoke("GetAutoloaderThrottleSettings", new object[] {
                        iMaxSimultaneousConnections,
                        sEmail,
                        sProfile,
                        bIsThrottled});
            iMaxSimultaneousConnections = ((int)(results[0]));
            sEmail = ((string)(results[1]));
            sProfile = ((string)(results[2]));
            bIsThrottled = ((bool)(results[3]));
        }
        
        public System.IAsyncResult BeginGetAutoloaderThrottleSettings(int iMaxSimultaneousConnections, string sEmail, string sProfile, bool bIsThrottled, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAutoloaderThrottleSettings", new object[] {
                        iMaxSimultaneousConnections,
                        sEmail,
                        sProfile,
                        bIsThrottled}, callback, asyncState);
        }
	}
}
