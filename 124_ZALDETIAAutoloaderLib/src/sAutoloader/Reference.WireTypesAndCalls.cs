// The rest of the web reference that the proxy class uses: the wire types (the server's ReturnCodes, as
// WeltaRia.WebCommon declares them), the session header, and the delegates and event-args classes of its
// asynchronous calls, and the calls that the data access makes.
namespace ZALDETIA.AutoloaderLib.sAutoloader {
    using System;

    public partial class AutoloaderServices : System.Web.Services.Protocols.SoapHttpClientProtocol {

        /// <summary>
        /// Completion callback for the asynchronous CheckSqlToAccessUpdate2 call. The proxy base
        /// class hands it the outcome boxed as object, so it casts arg to InvokeCompletedEventArgs.
        /// It then passes the results array, error, cancelled flag and user state on to
        /// subscribers. An arg of any other type would throw InvalidCastException on the cast.
        /// </summary>
        private void OnCheckSqlToAccessUpdate2OperationCompleted(object arg) {
            // Raising an event that has no subscribers would throw NullReferenceException, so the
            // outcome is dropped when no handler is attached.
            if ((this.CheckSqlToAccessUpdate2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The new event args read Result from results[0] only after checking Error and
                // Cancelled. A failed or cancelled call therefore reaches the handler as an
                // exception thrown from Result, not as a ReturnCodes value.
                this.CheckSqlToAccessUpdate2Completed(this, new CheckSqlToAccessUpdate2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        private bool IsLocalFileSystemWebService(string url) {
            // Null and empty addresses return false before parsing, because the Uri constructor
            // would throw on them.
            if (url == null || url == string.Empty) {
                return false;
            }
            // A relative or malformed address still throws UriFormatException here. Only null and
            // empty are caught above.
            System.Uri wsUri = new System.Uri(url);
            return wsUri.Port >= 1024 && string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0;
        }

        /// <summary>
        /// Every synchronous call below follows one pattern. The InOut header attribute sends the
        /// header member it names with the request and refreshes that member from the response. The
        /// wrapped literal attribute makes the request an element named after the operation, with
        /// children named after the C# parameters. Renaming a parameter therefore changes the
        /// element the server receives. This call reports one download outcome: user and machine
        /// IDs, a status, a float rate, detail text, a cache role and an upgrader version.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddDownloadInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddDownloadInfo(System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion) {
            // Invoke finds this proxy method by the name string, so the string must match the
            // method name exactly. The array holds the outgoing values in signature order. A SOAP
            // fault or transport failure surfaces as an exception from Invoke, never as a
            // ReturnCodes value.
            object[] results = this.Invoke("AddDownloadInfo", new object[] { userID, machineID, autoloaderStatus, avgTransferRate, AutoloaderErrorDetail, CacheRole, UpgraderVersion });
            // results[0] always holds the return value. Success is member 4 of ReturnCodes, so a
            // zero or default value means BadUserNameOrPassword, not success.
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Sends a machine's name, details and internal IP address for a user and machine pair. The
        /// only reply is a status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMachineInfo2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddMachineInfo2(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string internalIPAddress) {
            // Values are matched to element names by array position. Swapping machineName and
            // machineInfo here would still compile but send each string under the other's element
            // name.
            object[] results = this.Invoke("AddMachineInfo2", new object[] { userID, machineID, machineName, machineInfo, internalIPAddress });
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Takes every input as a single string, so the layout of InputParams is defined only by
        /// the server. The proxy sends it unchanged.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMachineInfoWithParams", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddMachineInfoWithParams(string InputParams) {
            object[] results = this.Invoke("AddMachineInfoWithParams", new object[] { InputParams });
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Asks about a batch of names in one request; the autoloderFiles flag is sent as given.
        /// The reply is one bool for the whole batch, with no status code. A server-side problem
        /// can therefore only appear as false or as an exception.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AreFilesExist", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AreFilesExist(string[] arFiles, bool autoloderFiles) {
            object[] results = this.Invoke("AreFilesExist", new object[] { arFiles, autoloderFiles });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Fetches one chunk of a file by index. FileZipType goes out with its current value and
        /// comes back replaced, so the caller learns how the returned chunk text is packed.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AutoloaderUpdaterGetFileChunkNCompress3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string AutoloaderUpdaterGetFileChunkNCompress3(string Filename, int Index, ref int FileZipType) {
            // With one ref parameter, the response holds the return value at index 0 and the ref
            // value at index 1, wherever the ref sits in the signature.
            object[] results = this.Invoke("AutoloaderUpdaterGetFileChunkNCompress3", new object[] { Filename, Index, FileZipType });
            // FileZipType is overwritten before the chunk is returned. If the unboxing fails, an
            // exception is thrown and the chunk is lost as well.
            FileZipType = ((int)(results[1]));
            return ((string)(results[0]));
        }
        /// <summary>
        /// Gets a file's chunk count. totalChunk comes first in the signature, yet it arrives at
        /// results[1] because results[0] is the status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AutoloaderUpdaterGetTotalFileChunk", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AutoloaderUpdaterGetTotalFileChunk(ref int totalChunk, string filename) {
            // Because totalChunk is ref rather than out, its current value goes into the request
            // too.
            object[] results = this.Invoke("AutoloaderUpdaterGetTotalFileChunk", new object[] { totalChunk, filename });
            totalChunk = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Takes no arguments and returns a bare bool. Invoke still needs an array, so an empty one
        /// is passed.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanAutoloaderDownload", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool CanAutoloaderDownload() {
            object[] results = this.Invoke("CanAutoloaderDownload", new object[] {  });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Same question as CanAutoloaderDownload, answered with a status code. The answer travels
        /// in an out parameter, and out values are never sent, which is why the request array is
        /// empty.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanAutoloaderDownloadImproved", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CanAutoloaderDownloadImproved(out bool canAutoload) {
            object[] results = this.Invoke("CanAutoloaderDownloadImproved", new object[] {  });
            // C# requires an out parameter to be set before return. Here it is set from results[1]
            // on every path that does not throw.
            canAutoload = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Sends one version string and gets a bool back, with no status code. A server failure
        /// shows only as an exception.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DoesDotNetVersionExist", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool DoesDotNetVersionExist(string DotNetVersion) {
            object[] results = this.Invoke("DoesDotNetVersionExist", new object[] { DotNetVersion });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// The user ID goes out. The list comes back as one string at results[1], in a format the
        /// proxy does not parse.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadListOfApplicationInstalls", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DownloadListOfApplicationInstalls(System.Guid userID, out string installs) {
            object[] results = this.Invoke("DownloadListOfApplicationInstalls", new object[] { userID });
            installs = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Nothing is sent. The whole culture list arrives as one string in data at results[1],
        /// with the status at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadListOfLocalizationDBEntries", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DownloadListOfLocalizationDBEntries(out string data) {
            object[] results = this.Invoke("DownloadListOfLocalizationDBEntries", new object[] {  });
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Sends one serialized string and receives another. Both are opaque to the proxy, which
        /// only moves them.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAdditionalInformationNeededForManifestProcessing", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAdditionalInformationNeededForManifestProcessing(string SerializedInputs, out string SerializedOutputs) {
            object[] results = this.Invoke("GetAdditionalInformationNeededForManifestProcessing", new object[] { SerializedInputs });
            SerializedOutputs = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Versions is sent with its current contents and then replaced by the array at results[1].
        /// RootPKVersionNumber and ConfiguratorID only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllRelatedVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllRelatedVersions(ref int[] Versions, int RootPKVersionNumber, System.Guid ConfiguratorID) {
            object[] results = this.Invoke("GetAllRelatedVersions", new object[] { Versions, RootPKVersionNumber, ConfiguratorID });
            Versions = ((int[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same shape as GetAllRelatedVersions, keyed by Guid arrays instead. guids is input only.
        /// outguids is sent and then replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllRelatedVersions2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllRelatedVersions2(ref Guid[] outguids, Guid[] guids, System.Guid ConfiguratorID) {
            object[] results = this.Invoke("GetAllRelatedVersions2", new object[] { outguids, guids, ConfiguratorID });
            outguids = ((Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// VersionIDList is sent and then overwritten from results[1]. The PK version array,
        /// configurator ID, RetrieveVersionIDs flag and BrandsToCheck array only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllRelatedVersions3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllRelatedVersions3(ref string VersionIDList, int[] PKVersions, System.Guid ConfiguratorID, bool RetrieveVersionIDs, int[] BrandsToCheck) {
            object[] results = this.Invoke("GetAllRelatedVersions3", new object[] { VersionIDList, PKVersions, ConfiguratorID, RetrieveVersionIDs, BrandsToCheck });
            VersionIDList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// applicationName travels both ways; its starting value is sent and replaced from
        /// results[1]. applicationID only goes out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetApplicationName", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetApplicationName(ref string applicationName, System.Guid applicationID) {
            object[] results = this.Invoke("GetApplicationName", new object[] { applicationName, applicationID });
            applicationName = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// The single ref ticket is sent with its current text and replaced by the server's reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAuthenticationTicket", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAuthenticationTicket(ref string ticket) {
            object[] results = this.Invoke("GetAuthenticationTicket", new object[] { ticket });
            ticket = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// The argument named Empty is sent exactly as the caller passes it.
        /// serializedAutoloaderFiles is out, so it is set only from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAutoloaderFilesInfo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAutoloaderFilesInfo(string Empty, out string serializedAutoloaderFiles) {
            object[] results = this.Invoke("GetAutoloaderFilesInfo", new object[] { Empty });
            serializedAutoloaderFiles = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// One string of client IDs goes out and a bare bool comes back, with no status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAutoloaderThrottleClientExceptions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetAutoloaderThrottleClientExceptions(string sClientIDs) {
            object[] results = this.Invoke("GetAutoloaderThrottleClientExceptions", new object[] { sClientIDs });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Returns an int directly at results[0]. No status code comes with it, so only an
        /// exception signals failure.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAutoloaderThrottleRecordCount", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int GetAutoloaderThrottleRecordCount() {
            object[] results = this.Invoke("GetAutoloaderThrottleRecordCount", new object[] {  });
            return ((int)(results[0]));
        }
        /// <summary>
        /// This method returns nothing, so its four ref values fill results[0] through results[3]
        /// instead of starting at 1. All four also go out with the caller's current values.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAutoloaderThrottleSettings", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void GetAutoloaderThrottleSettings(ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled) {
            object[] results = this.Invoke("GetAutoloaderThrottleSettings", new object[] { iMaxSimultaneousConnections, sEmail, sProfile, bIsThrottled });
            // Index 0 here is the first ref value, not a status code. Following the pattern of the
            // other methods and starting at 1 would shift every value and mismatch the types.
            iMaxSimultaneousConnections = ((int)(results[0]));
            sEmail = ((string)(results[1]));
            sProfile = ((string)(results[2]));
            // The last ref is unboxed from results[3]. A null in that slot would throw
            // NullReferenceException during unboxing.
            bIsThrottled = ((bool)(results[3]));
        }
        /// <summary>
        /// sBrandVersionsSerial is sent and replaced from results[1]. The configurator ID, PK
        /// version and user ID only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetBrandVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetBrandVersions(ref string sBrandVersionsSerial, System.Guid gConfiguratorID, int iPKVersion, System.Guid gUserID) {
            object[] results = this.Invoke("GetBrandVersions", new object[] { sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID });
            sBrandVersionsSerial = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// outputParams is ref, not out, so its starting text goes into the request before being
        /// replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCacheManagerPKTargets", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCacheManagerPKTargets(string inputParams, ref string outputParams) {
            object[] results = this.Invoke("GetCacheManagerPKTargets", new object[] { inputParams, outputParams });
            outputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns the string directly at results[0], with no status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetClientsForUser(System.Guid gUserID) {
            object[] results = this.Invoke("GetClientsForUser", new object[] { gUserID });
            return ((string)(results[0]));
        }
        /// <summary>
        /// dbVersion is sent with its current value and replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentCenterpointDBVersion", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentCenterpointDBVersion(ref int dbVersion) {
            object[] results = this.Invoke("GetCurrentCenterpointDBVersion", new object[] { dbVersion });
            dbVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns five values at once: configuratorVersion, workingPath, pkVersion, the all-brands
        /// flag and the brand array arrive at results[1] through results[5], in signature order.
        /// ConfiguratorID, UserID and CheckTestPK only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentConfiguratorPKInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK) {
            // All eight values are sent, including the five refs with whatever the caller put in
            // them beforehand.
            object[] results = this.Invoke("GetCurrentConfiguratorPKInformation", new object[] { configuratorVersion, workingPath, pkVersion, UserHasAccessToAllBrands, UserBrands, ConfiguratorID, UserID, CheckTestPK });
            configuratorVersion = ((int)(results[1]));
            workingPath = ((string)(results[2]));
            pkVersion = ((int)(results[3]));
            UserHasAccessToAllBrands = ((bool)(results[4]));
            // UserBrands is reassigned to the array at results[5]. The caller's variable then
            // refers to that array, not the one it passed in.
            UserBrands = ((int[])(results[5]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// configuratorVersion and workingPath come back at results[1] and results[2]. The
        /// configurator and user Guids only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentConfiguratorVersion", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, System.Guid configuratorID, System.Guid UserID) {
            object[] results = this.Invoke("GetCurrentConfiguratorVersion", new object[] { configuratorVersion, workingPath, configuratorID, UserID });
            configuratorVersion = ((int)(results[1]));
            workingPath = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// pkVersion is sent and replaced from results[1]. The two Guids, CheckTestPK and the p4
        /// flag only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentPKVersion2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentPKVersion2(ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool p4) {
            object[] results = this.Invoke("GetCurrentPKVersion2", new object[] { pkVersion, configuratorID, UserID, CheckTestPK, p4 });
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// A single ref string round trip: the current text goes out and the server's text replaces
        /// it.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentTransformationPKInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList) {
            object[] results = this.Invoke("GetCurrentTransformationPKInformation", new object[] { SerializedSynchronizedPKBrandVersionInfoList });
            SerializedSynchronizedPKBrandVersionInfoList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// LastUpdate goes out as a DateTime and comes back replaced from results[1]. UserID is a
        /// string here, not a Guid.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomDBLastUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCustomDBLastUpdate(string UserID, ref System.DateTime LastUpdate) {
            object[] results = this.Invoke("GetCustomDBLastUpdate", new object[] { UserID, LastUpdate });
            LastUpdate = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same as GetCustomDBLastUpdate but keyed by a machine ID string. LastUpdate is replaced
        /// from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustomDBLastUpdateForMachine", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCustomDBLastUpdateForMachine(string MachineID, ref System.DateTime LastUpdate) {
            object[] results = this.Invoke("GetCustomDBLastUpdateForMachine", new object[] { MachineID, LastUpdate });
            LastUpdate = ((System.DateTime)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns the whole named file as one string at results[0], with no status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFile", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetFile(string fileName) {
            object[] results = this.Invoke("GetFile", new object[] { fileName });
            return ((string)(results[0]));
        }
        /// <summary>
        /// offset and length are int, so one request can address at most int.MaxValue
        /// (2,147,483,647) bytes into a file. Positions beyond about 2 GiB cannot be reached with
        /// this call.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileChunk", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetFileChunk(string fileName, int offset, int length) {
            object[] results = this.Invoke("GetFileChunk", new object[] { fileName, offset, length });
            return ((string)(results[0]));
        }
        /// <summary>
        /// Fetches one numbered chunk for an application install. The chunk text comes back
        /// directly at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileChunkForApplicationInstall", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetFileChunkForApplicationInstall(int ApplicationID, int chunk) {
            object[] results = this.Invoke("GetFileChunkForApplicationInstall", new object[] { ApplicationID, chunk });
            return ((string)(results[0]));
        }
        /// <summary>
        /// Fetches one numbered chunk by integer file ID and chunk number. The text comes back
        /// directly at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileChunkForDotNetFrameWork", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetFileChunkForDotNetFrameWork(int fileID, int chunk) {
            object[] results = this.Invoke("GetFileChunkForDotNetFrameWork", new object[] { fileID, chunk });
            return ((string)(results[0]));
        }
        /// <summary>
        /// Same contract as AutoloaderUpdaterGetFileChunkNCompress3 under a different operation
        /// name. index selects the chunk, and FileZipType comes back replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileChunkNCompress3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetFileChunkNCompress3(string fileName, int index, ref int FileZipType) {
            object[] results = this.Invoke("GetFileChunkNCompress3", new object[] { fileName, index, FileZipType });
            FileZipType = ((int)(results[1]));
            return ((string)(results[0]));
        }
        /// <summary>
        /// Takes only a file name, with no chunk index. The packed text comes back directly at
        /// results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileChunkNZip", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetFileChunkNZip(string fileName) {
            object[] results = this.Invoke("GetFileChunkNZip", new object[] { fileName });
            return ((string)(results[0]));
        }
        /// <summary>
        /// size is an int ref, replaced from results[1]. A file longer than 2,147,483,647 bytes
        /// cannot be reported through it.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileSize", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetFileSize(ref int size, string filename) {
            object[] results = this.Invoke("GetFileSize", new object[] { size, filename });
            size = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// zipFileNames goes out as one string. serializedImageReleaseMappingList is sent with its
        /// current value and replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetImageReleaseVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetImageReleaseVersions(string zipFileNames, ref string serializedImageReleaseMappingList) {
            object[] results = this.Invoke("GetImageReleaseVersions", new object[] { zipFileNames, serializedImageReleaseMappingList });
            serializedImageReleaseMappingList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns an int array directly at results[0], with no status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListOfAllowablePK", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int[] GetListOfAllowablePK() {
            object[] results = this.Invoke("GetListOfAllowablePK", new object[] {  });
            return ((int[])(results[0]));
        }
        /// <summary>
        /// Both arrays are ref, so both are sent and both are replaced: AutoloaderFiles from
        /// results[1], Versions from results[2].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListOfAutoloaderFilesWithVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions) {
            object[] results = this.Invoke("GetListOfAutoloaderFilesWithVersions", new object[] { AutoloaderFiles, Versions });
            AutoloaderFiles = ((string[])(results[1]));
            Versions = ((string[])(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// IncrementalUpdates is sent and replaced from results[1]. The database, table,
        /// internal-user flag, filter Guid and the starting and ending table versions only go out,
        /// exactly as given.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListOfXMLRowUpdates", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetListOfXMLRowUpdates(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion) {
            object[] results = this.Invoke("GetListOfXMLRowUpdates", new object[] { IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion });
            IncrementalUpdates = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same signature as GetListOfXMLRowUpdates. Only the operation name string decides that
        /// the second server operation runs.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListOfXMLRowUpdates2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetListOfXMLRowUpdates2(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion) {
            object[] results = this.Invoke("GetListOfXMLRowUpdates2", new object[] { IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion });
            IncrementalUpdates = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// One input string goes out. OutputParams is sent with its current text and replaced from
        /// results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKDLLList", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKDLLList(string InputParams, ref string OutputParams) {
            object[] results = this.Invoke("GetPKDLLList", new object[] { InputParams, OutputParams });
            OutputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same shape as GetPKDLLList, sent to the second operation. Confusing the two names would
        /// still compile.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKDLLList2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKDLLList2(string InputParams, ref string OutputParams) {
            object[] results = this.Invoke("GetPKDLLList2", new object[] { InputParams, OutputParams });
            OutputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// VersionXML is sent and replaced from results[1]. versionID only goes out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKVersion2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKVersion2(ref string VersionXML, System.Guid versionID) {
            object[] results = this.Invoke("GetPKVersion2", new object[] { VersionXML, versionID });
            VersionXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// One opaque input string goes out. OutputParams is sent and replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPKVersionInformation", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKVersionInformation(string InputParams, ref string OutputParams) {
            object[] results = this.Invoke("GetPKVersionInformation", new object[] { InputParams, OutputParams });
            OutputParams = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Nothing is sent. Password is out, so it is set only from results[1], and the status is
        /// at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportingDBPassword", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetReportingDBPassword(out string Password) {
            object[] results = this.Invoke("GetReportingDBPassword", new object[] {  });
            Password = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns nothing and has four refs. results[0] and results[2] are two separate
        /// ReturnCodes, one for each part of the reply, rather than one overall status.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportingDBVersionAndPKVendors", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void GetReportingDBVersionAndPKVendors(ref ReturnCodes returnCodeReporting, ref int reportingVersion, ref ReturnCodes returnCodeVendor, ref string[] vendorBackendNames) {
            object[] results = this.Invoke("GetReportingDBVersionAndPKVendors", new object[] { returnCodeReporting, reportingVersion, returnCodeVendor, vendorBackendNames });
            // The first status comes from index 0. Each of the two statuses must be checked on its
            // own, because one part can succeed while the other fails.
            returnCodeReporting = ((ReturnCodes)(results[0]));
            reportingVersion = ((int)(results[1]));
            returnCodeVendor = ((ReturnCodes)(results[2]));
            // vendorBackendNames is replaced by the string array at results[3].
            vendorBackendNames = ((string[])(results[3]));
        }
        /// <summary>
        /// Nothing is sent. VersionData is out, taken from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRequiredDotNetVersions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetRequiredDotNetVersions(out string VersionData) {
            object[] results = this.Invoke("GetRequiredDotNetVersions", new object[] {  });
            VersionData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same shape as GetRequiredDotNetVersions, sent to the second operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRequiredDotNetVersions2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetRequiredDotNetVersions2(out string VersionData) {
            object[] results = this.Invoke("GetRequiredDotNetVersions2", new object[] {  });
            VersionData = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// data is a ref string array, sent and replaced from results[1]. configuratorID only goes
        /// out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerConfigurator", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerConfigurator(ref string[] data, System.Guid configuratorID) {
            object[] results = this.Invoke("GetServerConfigurator", new object[] { data, configuratorID });
            data = ((string[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Three refs come back at results[1] to results[3]: the manifest text, the path and a
        /// version Guid. configuratorID is a string here, while other calls take a Guid.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerConfiguratorManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion) {
            object[] results = this.Invoke("GetServerConfiguratorManifest", new object[] { manifest, configuratorPath, configuratorVersionID, configuratorID, configuratorVersion, pkVersion });
            manifest = ((string)(results[1]));
            configuratorPath = ((string)(results[2]));
            // The Guid is unboxed from results[3].
            configuratorVersionID = ((System.Guid)(results[3]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// data is sent and replaced from results[1]. UserID only goes out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerConfigurators", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerConfigurators(ref string[] data, System.Guid UserID) {
            object[] results = this.Invoke("GetServerConfigurators", new object[] { data, UserID });
            data = ((string[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// A single ref round trip: the manifest text replaces whatever the caller held.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerManifest(ref string serverManifest) {
            object[] results = this.Invoke("GetServerManifest", new object[] { serverManifest });
            serverManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// xmlApplications is sent and replaced from results[1]. userID only goes out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerManifestForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerManifestForUser(ref string xmlApplications, System.Guid userID) {
            object[] results = this.Invoke("GetServerManifestForUser", new object[] { xmlApplications, userID });
            xmlApplications = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// serverPKManifest is replaced from results[1]. configuratorVersion, the string
        /// configuratorID and pkVersion only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerPKManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion) {
            object[] results = this.Invoke("GetServerPKManifest", new object[] { serverPKManifest, configuratorVersion, configuratorID, pkVersion });
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same five-argument shape as GetServerZippedPKManifest and
        /// GetServerZippedPKPatchManifest. Only the operation name tells these three apart, so the
        /// compiler cannot catch a mix-up.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerUnzippedPKManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            object[] results = this.Invoke("GetServerUnzippedPKManifest", new object[] { serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand });
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// serverManifest is sent and replaced from results[1]. fileName only goes out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerZippedManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerZippedManifest(ref string serverManifest, string fileName) {
            object[] results = this.Invoke("GetServerZippedManifest", new object[] { serverManifest, fileName });
            serverManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same shape as GetServerUnzippedPKManifest, with sBrand as the last input. The manifest
        /// text arrives at results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerZippedPKManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            object[] results = this.Invoke("GetServerZippedPKManifest", new object[] { serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand });
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same shape again, sent to the patch-manifest operation. The reply replaces
        /// serverPKManifest from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerZippedPKPatchManifest", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            object[] results = this.Invoke("GetServerZippedPKPatchManifest", new object[] { serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand });
            serverPKManifest = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Seven inputs go out and one chunk string returns at results[0]. Version is a string
        /// here, and Base64 is sent as given to pick the form of the returned text.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSqlToAccessFileFileChunkNZip2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetSqlToAccessFileFileChunkNZip2(string DatabaseName, string TableName, bool IsForInternalUser, System.Guid FilterRecord, string Version, int ChunkNumber, bool Base64) {
            // Its first five inputs match those of GetTotalFileChunkForSQLToAccess2, and Base64 is
            // the value that call returns. A caller can pass those values through unchanged.
            object[] results = this.Invoke("GetSqlToAccessFileFileChunkNZip2", new object[] { DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, ChunkNumber, Base64 });
            return ((string)(results[0]));
        }
        /// <summary>
        /// Fetches one chunk of an incremental update by UpdateID and ChunkNumber. Base64 is sent
        /// as given.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSqlToAccessIncrementalUpdateChunkNZip2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetSqlToAccessIncrementalUpdateChunkNZip2(int UpdateID, int ChunkNumber, bool Base64) {
            object[] results = this.Invoke("GetSqlToAccessIncrementalUpdateChunkNZip2", new object[] { UpdateID, ChunkNumber, Base64 });
            return ((string)(results[0]));
        }
        /// <summary>
        /// Returns the whole update for UpdateID in one string, with no chunk number.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSqlToAccessIncrementalUpdateNoChunkNZip", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID) {
            object[] results = this.Invoke("GetSqlToAccessIncrementalUpdateNoChunkNZip", new object[] { UpdateID });
            return ((string)(results[0]));
        }
        /// <summary>
        /// totalChunk is sent and replaced from results[1].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTotalFileChunk", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTotalFileChunk(ref int totalChunk, string filename) {
            object[] results = this.Invoke("GetTotalFileChunk", new object[] { totalChunk, filename });
            totalChunk = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// The request holds six values, because out Base64 is never sent. The reply carries the
        /// chunk count at results[1] and the Base64 flag at results[2].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTotalFileChunkForSQLToAccess2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTotalFileChunkForSQLToAccess2(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, string Version, out bool Base64) {
            object[] results = this.Invoke("GetTotalFileChunkForSQLToAccess2", new object[] { totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version });
            totalChunk = ((int)(results[1]));
            // Base64 is an out parameter, so it must be assigned here before the method returns.
            Base64 = ((bool)(results[2]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns the chunk count directly as an int at results[0], not as a status code. The two
        /// out values follow at results[1] and results[2].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTotalFileChunksForDotNetFrameWork", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int GetTotalFileChunksForDotNetFrameWork(string DotNetVersion, out string installerFileName, out int fileID) {
            object[] results = this.Invoke("GetTotalFileChunksForDotNetFrameWork", new object[] { DotNetVersion });
            installerFileName = ((string)(results[1]));
            // fileID is unboxed from results[2]. A null in that slot would throw during unboxing.
            fileID = ((int)(results[2]));
            return ((int)(results[0]));
        }
        /// <summary>
        /// Returns four XML strings in one reply, at results[1] through results[4] in signature
        /// order. The configurator ID and the two version ints only go out.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionID2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetVersionID2(System.Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, ref string PKDependenciesXML) {
            // The four refs are sent with their current values after the three inputs, in
            // signature order.
            object[] results = this.Invoke("GetVersionID2", new object[] { configuratorID, configuratorVersion, pkVersion, VersionXML, PKDLLListXML, PKDLLVersionsXML, PKDependenciesXML });
            VersionXML = ((string)(results[1]));
            PKDLLListXML = ((string)(results[2]));
            PKDLLVersionsXML = ((string)(results[3]));
            PKDependenciesXML = ((string)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same shape as GetVersionID2, sent to the third operation. The four XML strings again
        /// come from results[1] to results[4].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionID3", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetVersionID3(System.Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, ref string PKDependenciesXML) {
            object[] results = this.Invoke("GetVersionID3", new object[] { configuratorID, configuratorVersion, pkVersion, VersionXML, PKDLLListXML, PKDLLVersionsXML, PKDependenciesXML });
            VersionXML = ((string)(results[1]));
            PKDLLListXML = ((string)(results[2]));
            PKDLLVersionsXML = ((string)(results[3]));
            PKDependenciesXML = ((string)(results[4]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Returns nothing. The records string goes out, and only an exception from Invoke signals
        /// a failure.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertAutoloaderServerSideRecords", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void InsertAutoloaderServerSideRecords(string recordsXml) {
            object[] results = this.Invoke("InsertAutoloaderServerSideRecords", new object[] { recordsXml });
        }
        /// <summary>
        /// Records a session start from a string session ID, user and machine Guids and a start
        /// time. Nothing comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertAutoloaderSession", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void InsertAutoloaderSession(string SessionID, System.Guid UserID, System.Guid MachineID, System.DateTime StartTime) {
            object[] results = this.Invoke("InsertAutoloaderSession", new object[] { SessionID, UserID, MachineID, StartTime });
        }
        /// <summary>
        /// Sends a MAC address string and an int progress value. Nothing comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertOrUpdateAutoloaderThrottleRecord", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void InsertOrUpdateAutoloaderThrottleRecord(string sMacAddress, int iProgress) {
            object[] results = this.Invoke("InsertOrUpdateAutoloaderThrottleRecord", new object[] { sMacAddress, iProgress });
        }
        /// <summary>
        /// A bare bool reply. An unreachable service makes Invoke throw rather than return false,
        /// so callers need to catch that exception.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsAlive", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsAlive() {
            object[] results = this.Invoke("IsAlive", new object[] {  });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// Takes no arguments and returns a bare bool at results[0].
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsLoggedInRemotely", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsLoggedInRemotely() {
            object[] results = this.Invoke("IsLoggedInRemotely", new object[] {  });
            return ((bool)(results[0]));
        }
        /// <summary>
        /// InternalUser is a ref bool, sent and replaced from results[1]. UserID is a string here.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsUserInternal", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes IsUserInternal(string UserID, ref bool InternalUser) {
            object[] results = this.Invoke("IsUserInternal", new object[] { UserID, InternalUser });
            InternalUser = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Sends a user ID string and a DateTime. Only a status code comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetCustomDBLastUpdate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SetCustomDBLastUpdate(string UserID, System.DateTime LastUpdate) {
            object[] results = this.Invoke("SetCustomDBLastUpdate", new object[] { UserID, LastUpdate });
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Same as SetCustomDBLastUpdate but keyed by a machine ID string.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetCustomDBLastUpdateForMachine", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SetCustomDBLastUpdateForMachine(string MachineID, System.DateTime LastUpdate) {
            object[] results = this.Invoke("SetCustomDBLastUpdateForMachine", new object[] { MachineID, LastUpdate });
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Closes a session with an int status and an end time. Nothing comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateAutoloaderSession", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateAutoloaderSession(string SessionID, int Status, System.DateTime EndTime) {
            object[] results = this.Invoke("UpdateAutoloaderSession", new object[] { SessionID, Status, EndTime });
        }
        /// <summary>
        /// Sends one machine Guid and gets back a status code.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateMachinesAutoloaderLastStarted", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateMachinesAutoloaderLastStarted(System.Guid MachineID) {
            object[] results = this.Invoke("UpdateMachinesAutoloaderLastStarted", new object[] { MachineID });
            return ((ReturnCodes)(results[0]));
        }
        /// <summary>
        /// Sends two DateTimes, the user and machine Guids and a cache path string, in that order.
        /// Only a status code comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WriteCacheManagerSessionData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes WriteCacheManagerSessionData(System.DateTime startTime, System.DateTime endTime, System.Guid userID, System.Guid machineID, string cachePath) {
            object[] results = this.Invoke("WriteCacheManagerSessionData", new object[] { startTime, endTime, userID, machineID, cachePath });
            return ((ReturnCodes)(results[0]));
        }

    }

    /// <summary>
    /// Status codes shared by the calls above. No member has an explicit value, so they count up
    /// from 0 in declaration order, 32 members from 0 to 31. XmlSerializer writes enums by member
    /// name, so the wire uses names. Reordering members changes only their numeric values in this
    /// process. A name the server sends that is not listed here makes deserialization fail.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum ReturnCodes {
        /// <summary>
        /// Values 0 to 7: BadUserNameOrPassword is 0, NetworkProblems 1, InvalidSessionID 2,
        /// BadUserID 3, Success 4, SystemClosed 5, UserLocked 6, SystemError 7.
        /// </summary>
        BadUserNameOrPassword, NetworkProblems, InvalidSessionID, BadUserID, Success, SystemClosed, UserLocked, SystemError,
        /// <summary>
        /// Values 8 to 14, from QuoteExpired 8 to InvalidDirectory 14.
        /// </summary>
        QuoteExpired, QuoteInvalid, ServerError, DataConcurrencyError, DBNull, AccessServerDatabaseError, InvalidDirectory,
        /// <summary>
        /// Values 15 to 21. SuccessButPasswordAboutToExpire is 20 and differs from Success, so a
        /// test for equality with Success alone rejects it.
        /// </summary>
        InvalidFile, QuoteLocked, UserNotFound, Canceled, SupportIssue, SuccessButPasswordAboutToExpire, PasswordExpired,
        /// <summary>
        /// Values 22 to 26, from DataNotFoundInDatabase 22 to InactiveUser 26.
        /// </summary>
        DataNotFoundInDatabase, NotFinished, InvalidUserForApplication, InvalidAuthenticationKey, InactiveUser,
        /// <summary>
        /// Values 27 to 31, ending with FileNotFound at 31.
        /// </summary>
        QuoteHasBeenArchived, InvalidDeviceForUser, ServerUpdating, IncompatibleVersion, FileNotFound
    }
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ZALDETIASoapHeader : System.Web.Services.Protocols.SoapHeader {
        /// <summary>
        /// The session ID carried in the header of every call above. Since each call's header is
        /// InOut, the server's reply can overwrite it.
        /// </summary>
        public string SessionID;
    }
    /// <summary>
    /// The completion handler types for the asynchronous calls. A few take their own event-args
    /// class carrying a typed Result. The rest take the base AsyncCompletedEventArgs, which carries
    /// only the error, cancelled flag and user state.
    /// </summary>
    public delegate void CheckDatabaseUpdateCompletedEventHandler(object sender, CheckDatabaseUpdateCompletedEventArgs e);
    /// <summary>
    /// Uses CheckSqlToAccessUpdateCompletedEventArgs, whose Result gives the ReturnCodes from
    /// results[0].
    /// </summary>
    public delegate void CheckSqlToAccessUpdateCompletedEventHandler(object sender, CheckSqlToAccessUpdateCompletedEventArgs e);
    /// <summary>
    /// Matches the event raised by the completion callback of the CheckSqlToAccessUpdate2 call.
    /// </summary>
    public delegate void CheckSqlToAccessUpdate2CompletedEventHandler(object sender, CheckSqlToAccessUpdate2CompletedEventArgs e);
    /// <summary>
    /// Handlers of this base-args type get no typed result, only the error, the cancelled flag and
    /// the user state.
    /// </summary>
    public delegate void DoesDotNetVersionExistCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DownloadListOfApplicationInstallsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DownloadListOfLocalizationDBEntriesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Takes its own FilesCountCompletedEventArgs class rather than the base type.
    /// </summary>
    public delegate void FilesCountCompletedEventHandler(object sender, FilesCountCompletedEventArgs e);
    public delegate void GetAdditionalInformationNeededForManifestProcessingCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllRelatedVersionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllRelatedVersions2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAllRelatedVersions3CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetApplicationNameCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAuthenticationTicketCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderFileChunkCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderFileSizeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderFilesInfoCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderThrottleClientExceptionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderThrottleRecordCountCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderThrottleSettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetBrandVersionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCacheManagerPKTargetsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetClientsForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentCenterpointDBVersionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentConfiguratorPKInformationCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentConfiguratorVersionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentPKVersionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentPKVersion2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentPKVersionForBrandsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentReportingDBVersionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCurrentTransformationPKInformationCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomDBLastUpdateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetCustomDBLastUpdateForMachineCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Takes its own GetDotNetFrameworkVersionCompletedEventArgs class.
    /// </summary>
    public delegate void GetDotNetFrameworkVersionCompletedEventHandler(object sender, GetDotNetFrameworkVersionCompletedEventArgs e);
    public delegate void GetFileCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkForApplicationInstallCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkForDotNetFrameWorkCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkNCompressCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkNCompress2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkNCompress3CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileChunkNZipCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetFileSizeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetImageReleaseVersionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetListOfAllowablePKCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetListOfAutoloaderFilesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetListOfAutoloaderFilesWithVersionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetListOfXMLRowUpdatesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetListOfXMLRowUpdates2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKDLLListCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKDLLList2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKSizeCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKVersionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKVersion2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetPKVersionInformationCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetReportingDBPasswordCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetReportingDBVersionAndPKVendorsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetRequiredDotNetVersionsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetRequiredDotNetVersions2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerConfiguratorCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerConfiguratorManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerConfiguratorsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerManifestForUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerPKManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerUnzippedPKManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerZippedManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerZippedPKManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetServerZippedPKPatchManifestCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSqlToAccessFileFileChunkNZip2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSqlToAccessIncrementalUpdateChunkNZip2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetSqlToAccessIncrementalUpdateNoChunkNZipCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTotalFileChunkCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTotalFileChunk2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTotalFileChunkForSQLToAccess2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetTotalFileChunksForDotNetFrameWorkCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Takes its own GetUserPermissionListCompletedEventArgs class.
    /// </summary>
    public delegate void GetUserPermissionListCompletedEventHandler(object sender, GetUserPermissionListCompletedEventArgs e);
    public delegate void GetUserSettingsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetVersionIDCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetVersionID2CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetVersionID3CompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void GetXMLRowUpdatesCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void InsertAutoloaderServerSideRecordsCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void InsertAutoloaderSessionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void InsertOrUpdateAutoloaderThrottleRecordCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Takes its own IsAliveCompletedEventArgs class.
    /// </summary>
    public delegate void IsAliveCompletedEventHandler(object sender, IsAliveCompletedEventArgs e);
    /// <summary>
    /// Takes its own IsFileExistCompletedEventArgs class.
    /// </summary>
    public delegate void IsFileExistCompletedEventHandler(object sender, IsFileExistCompletedEventArgs e);
    public delegate void IsLoggedInRemotelyCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void IsUserInternalCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SaveAutoLoaderUpdateLoggingCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SetCustomDBLastUpdateCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void SetCustomDBLastUpdateForMachineCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void UpdateAutoloaderSessionCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void UpdateMachinesAutoloaderLastStartedCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// The last handler type, again with the base event args.
    /// </summary>
    public delegate void WriteCacheManagerSessionDataCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public partial class AddDownloadInfoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// The raw reply values, stored as given; index 0 would hold the return value.
        /// </summary>
        private object[] results;
        /// <summary>
        /// The constructor is internal, so only this assembly creates these args. The base class
        /// keeps the error, cancelled flag and user state, and the array reference is stored as is.
        /// </summary>
        internal AddDownloadInfoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class AddMachineInfoCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same pattern: the results array is kept, and the base class holds the error, cancelled
        /// flag and user state.
        /// </summary>
        internal AddMachineInfoCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class AddMachineInfo2CompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern as the other event-args classes.
        /// </summary>
        internal AddMachineInfo2CompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class AddMachineInfoWithParamsCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern; the wrapped outcome comes from the proxy's completion
        /// callback.
        /// </summary>
        internal AddMachineInfoWithParamsCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern. For this operation, index 0 is the chunk string and index 1 is
        /// the zip type.
        /// </summary>
        internal AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class AutoloaderUpdaterGetTotalFileChunkCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern. For this operation, index 0 is the status code and index 1 is
        /// the chunk count.
        /// </summary>
        internal AutoloaderUpdaterGetTotalFileChunkCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class BandwidthTestCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern as the other event-args classes.
        /// </summary>
        internal BandwidthTestCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class CanAutoloaderDownloadCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern. For this operation, index 0 would be the bool answer.
        /// </summary>
        internal CanAutoloaderDownloadCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class CanAutoloaderDownloadImprovedCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern. For this operation, index 0 is the status code and index 1 is
        /// the bool answer.
        /// </summary>
        internal CanAutoloaderDownloadImprovedCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
    public partial class CheckBrandedDatabaseUpdateCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        /// <summary>
        /// Same constructor pattern as the classes above.
        /// </summary>
        internal CheckBrandedDatabaseUpdateCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// RaiseExceptionIfNecessary throws InvalidOperationException if the call was cancelled, or
        /// TargetInvocationException wrapping Error if it failed. Only then is results[0] unboxed
        /// as ReturnCodes, so reading Result on a failed call never returns a made-up code.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class CheckDatabaseUpdateCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        internal CheckDatabaseUpdateCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Same guarded read: the cancel and error checks come first, then results[0] is unboxed as
        /// ReturnCodes.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class CheckSqlToAccessUpdateCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        internal CheckSqlToAccessUpdateCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Same guarded read of results[0] as the other Result properties.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
    public partial class CheckSqlToAccessUpdate2CompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        internal CheckSqlToAccessUpdate2CompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// Read by handlers of the CheckSqlToAccessUpdate2Completed event. A call that failed
        /// throws here instead of returning a code.
        /// </summary>
        public ReturnCodes Result { get { this.RaiseExceptionIfNecessary(); return ((ReturnCodes)(this.results[0])); } }
    }
}
