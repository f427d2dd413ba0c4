#pragma warning disable 1591

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class AutoloaderServicesSoapClient : System.ServiceModel.ClientBase<AutoloaderServicesSoap>, AutoloaderServicesSoap {
        
        public AutoloaderServicesSoapClient() {
        }
        
        public AutoloaderServicesSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public AutoloaderServicesSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public AutoloaderServicesSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public AutoloaderServicesSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public void BandwidthTest(int size, ref string outputString) {
            base.Channel.BandwidthTest(size, ref outputString);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        DownloadListOfApplicationInstallsResponse AutoloaderServicesSoap.DownloadListOfApplicationInstalls(DownloadListOfApplicationInstallsRequest request) {
            return base.Channel.DownloadListOfApplicationInstalls(request);
        }
        
        public ReturnCodes DownloadListOfApplicationInstalls(ref ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid userID, out string installs) {
            DownloadListOfApplicationInstallsRequest inValue = new DownloadListOfApplicationInstallsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.userID = userID;
            DownloadListOfApplicationInstallsResponse retVal = ((AutoloaderServicesSoap)(this)).DownloadListOfApplicationInstalls(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            installs = retVal.installs;
            return retVal.DownloadListOfApplicationInstallsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetRequiredDotNetVersionsResponse AutoloaderServicesSoap.GetRequiredDotNetVersions(GetRequiredDotNetVersionsRequest request) {
            return base.Channel.GetRequiredDotNetVersions(request);
        }
        
        public ReturnCodes GetRequiredDotNetVersions(ref ZALDETIASoapHeader ZALDETIASoapHeader, out string VersionData) {
            GetRequiredDotNetVersionsRequest inValue = new GetRequiredDotNetVersionsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            GetRequiredDotNetVersionsResponse retVal = ((AutoloaderServicesSoap)(this)).GetRequiredDotNetVersions(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            VersionData = retVal.VersionData;
            return retVal.GetRequiredDotNetVersionsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkForApplicationInstallResponse AutoloaderServicesSoap.GetFileChunkForApplicationInstall(GetFileChunkForApplicationInstallRequest request) {
            return base.Channel.GetFileChunkForApplicationInstall(request);
        }
        
        public string GetFileChunkForApplicationInstall(ref ZALDETIASoapHeader ZALDETIASoapHeader, int primaryKey, int chunk) {
            GetFileChunkForApplicationInstallRequest inValue = new GetFileChunkForApplicationInstallRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.primaryKey = primaryKey;
            inValue.chunk = chunk;
            GetFileChunkForApplicationInstallResponse retVal = ((AutoloaderServicesSoap)(this)).GetFileChunkForApplicationInstall(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetFileChunkForApplicationInstallResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAllRelatedVersions3Response AutoloaderServicesSoap.GetAllRelatedVersions3(GetAllRelatedVersions3Request request) {
            return base.Channel.GetAllRelatedVersions3(request);
        }
        
        public ReturnCodes GetAllRelatedVersions3(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string RelatedVersions, int[] PKVersions, System.Guid ConfiguratorID, bool RetrieveVersionIDs, int[] BrandsToCheck) {
            GetAllRelatedVersions3Request inValue = new GetAllRelatedVersions3Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.RelatedVersions = RelatedVersions;
            inValue.PKVersions = PKVersions;
            inValue.ConfiguratorID = ConfiguratorID;
            inValue.RetrieveVersionIDs = RetrieveVersionIDs;
            inValue.BrandsToCheck = BrandsToCheck;
            GetAllRelatedVersions3Response retVal = ((AutoloaderServicesSoap)(this)).GetAllRelatedVersions3(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            RelatedVersions = retVal.RelatedVersions;
            return retVal.GetAllRelatedVersions3Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAllRelatedVersionsResponse AutoloaderServicesSoap.GetAllRelatedVersions(GetAllRelatedVersionsRequest request) {
            return base.Channel.GetAllRelatedVersions(request);
        }
        
        public ReturnCodes GetAllRelatedVersions(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int[] RelatedVersions, int RootPKVersion, System.Guid ConfiguratorID) {
            GetAllRelatedVersionsRequest inValue = new GetAllRelatedVersionsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.RelatedVersions = RelatedVersions;
            inValue.RootPKVersion = RootPKVersion;
            inValue.ConfiguratorID = ConfiguratorID;
            GetAllRelatedVersionsResponse retVal = ((AutoloaderServicesSoap)(this)).GetAllRelatedVersions(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            RelatedVersions = retVal.RelatedVersions;
            return retVal.GetAllRelatedVersionsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAllRelatedVersions2Response AutoloaderServicesSoap.GetAllRelatedVersions2(GetAllRelatedVersions2Request request) {
            return base.Channel.GetAllRelatedVersions2(request);
        }
        
        public ReturnCodes GetAllRelatedVersions2(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref System.Guid[] RelatedVersions, System.Guid[] VersionsToCheck, System.Guid ConfiguratorID) {
            GetAllRelatedVersions2Request inValue = new GetAllRelatedVersions2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.RelatedVersions = RelatedVersions;
            inValue.VersionsToCheck = VersionsToCheck;
            inValue.ConfiguratorID = ConfiguratorID;
            GetAllRelatedVersions2Response retVal = ((AutoloaderServicesSoap)(this)).GetAllRelatedVersions2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            RelatedVersions = retVal.RelatedVersions;
            return retVal.GetAllRelatedVersions2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        IsLoggedInRemotelyResponse AutoloaderServicesSoap.IsLoggedInRemotely(IsLoggedInRemotelyRequest request) {
            return base.Channel.IsLoggedInRemotely(request);
        }
        
        public bool IsLoggedInRemotely(ref ZALDETIASoapHeader ZALDETIASoapHeader) {
            IsLoggedInRemotelyRequest inValue = new IsLoggedInRemotelyRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            IsLoggedInRemotelyResponse retVal = ((AutoloaderServicesSoap)(this)).IsLoggedInRemotely(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.IsLoggedInRemotelyResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerManifestResponse AutoloaderServicesSoap.GetServerManifest(GetServerManifestRequest request) {
            return base.Channel.GetServerManifest(request);
        }
        
        public ReturnCodes GetServerManifest(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string serverManifest) {
            GetServerManifestRequest inValue = new GetServerManifestRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.serverManifest = serverManifest;
            GetServerManifestResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerManifest(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            serverManifest = retVal.serverManifest;
            return retVal.GetServerManifestResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerZippedManifestResponse AutoloaderServicesSoap.GetServerZippedManifest(GetServerZippedManifestRequest request) {
            return base.Channel.GetServerZippedManifest(request);
        }
        
        public ReturnCodes GetServerZippedManifest(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string serverManifest, string fileName) {
            GetServerZippedManifestRequest inValue = new GetServerZippedManifestRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.serverManifest = serverManifest;
            inValue.fileName = fileName;
            GetServerZippedManifestResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerZippedManifest(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            serverManifest = retVal.serverManifest;
            return retVal.GetServerZippedManifestResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerConfiguratorManifestResponse AutoloaderServicesSoap.GetServerConfiguratorManifest(GetServerConfiguratorManifestRequest request) {
            return base.Channel.GetServerConfiguratorManifest(request);
        }
        
        public ReturnCodes GetServerConfiguratorManifest(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string manifest, ref string configuratorPath, ref System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion) {
            GetServerConfiguratorManifestRequest inValue = new GetServerConfiguratorManifestRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.manifest = manifest;
            inValue.configuratorPath = configuratorPath;
            inValue.configuratorVersionID = configuratorVersionID;
            inValue.configuratorID = configuratorID;
            inValue.configuratorVersion = configuratorVersion;
            inValue.pkVersion = pkVersion;
            GetServerConfiguratorManifestResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerConfiguratorManifest(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            manifest = retVal.manifest;
            configuratorPath = retVal.configuratorPath;
            configuratorVersionID = retVal.configuratorVersionID;
            return retVal.GetServerConfiguratorManifestResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerPKManifestResponse AutoloaderServicesSoap.GetServerPKManifest(GetServerPKManifestRequest request) {
            return base.Channel.GetServerPKManifest(request);
        }
        
        public ReturnCodes GetServerPKManifest(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion) {
            GetServerPKManifestRequest inValue = new GetServerPKManifestRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.serverPKManifest = serverPKManifest;
            inValue.configuratorVersion = configuratorVersion;
            inValue.configuratorID = configuratorID;
            inValue.pkVersion = pkVersion;
            GetServerPKManifestResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerPKManifest(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            serverPKManifest = retVal.serverPKManifest;
            return retVal.GetServerPKManifestResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerZippedPKManifestResponse AutoloaderServicesSoap.GetServerZippedPKManifest(GetServerZippedPKManifestRequest request) {
            return base.Channel.GetServerZippedPKManifest(request);
        }
        
        public ReturnCodes GetServerZippedPKManifest(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand) {
            GetServerZippedPKManifestRequest inValue = new GetServerZippedPKManifestRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.serverPKManifest = serverPKManifest;
            inValue.configuratorVersion = configuratorVersion;
            inValue.configuratorID = configuratorID;
            inValue.pkVersion = pkVersion;
            inValue.sBrand = sBrand;
            GetServerZippedPKManifestResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerZippedPKManifest(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            serverPKManifest = retVal.serverPKManifest;
            return retVal.GetServerZippedPKManifestResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCurrentConfiguratorPKInformationResponse AutoloaderServicesSoap.GetCurrentConfiguratorPKInformation(GetCurrentConfiguratorPKInformationRequest request) {
            return base.Channel.GetCurrentConfiguratorPKInformation(request);
        }
        
        public ReturnCodes GetCurrentConfiguratorPKInformation(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK) {
            GetCurrentConfiguratorPKInformationRequest inValue = new GetCurrentConfiguratorPKInformationRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.configuratorVersion = configuratorVersion;
            inValue.workingPath = workingPath;
            inValue.pkVersion = pkVersion;
            inValue.UserHasAccessToAllBrands = UserHasAccessToAllBrands;
            inValue.UserBrands = UserBrands;
            inValue.ConfiguratorID = ConfiguratorID;
            inValue.UserID = UserID;
            inValue.CheckTestPK = CheckTestPK;
            GetCurrentConfiguratorPKInformationResponse retVal = ((AutoloaderServicesSoap)(this)).GetCurrentConfiguratorPKInformation(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            configuratorVersion = retVal.configuratorVersion;
            workingPath = retVal.workingPath;
            pkVersion = retVal.pkVersion;
            UserHasAccessToAllBrands = retVal.UserHasAccessToAllBrands;
            UserBrands = retVal.UserBrands;
            return retVal.GetCurrentConfiguratorPKInformationResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCurrentConfiguratorVersionResponse AutoloaderServicesSoap.GetCurrentConfiguratorVersion(GetCurrentConfiguratorVersionRequest request) {
            return base.Channel.GetCurrentConfiguratorVersion(request);
        }
        
        public ReturnCodes GetCurrentConfiguratorVersion(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int configuratorVersion, ref string workingPath, System.Guid configuratorID, System.Guid UserID) {
            GetCurrentConfiguratorVersionRequest inValue = new GetCurrentConfiguratorVersionRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.configuratorVersion = configuratorVersion;
            inValue.workingPath = workingPath;
            inValue.configuratorID = configuratorID;
            inValue.UserID = UserID;
            GetCurrentConfiguratorVersionResponse retVal = ((AutoloaderServicesSoap)(this)).GetCurrentConfiguratorVersion(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            configuratorVersion = retVal.configuratorVersion;
            workingPath = retVal.workingPath;
            return retVal.GetCurrentConfiguratorVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCurrentPKVersionResponse AutoloaderServicesSoap.GetCurrentPKVersion(GetCurrentPKVersionRequest request) {
            return base.Channel.GetCurrentPKVersion(request);
        }
        
        public ReturnCodes GetCurrentPKVersion(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK) {
            GetCurrentPKVersionRequest inValue = new GetCurrentPKVersionRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.pkVersion = pkVersion;
            inValue.configuratorID = configuratorID;
            inValue.UserID = UserID;
            inValue.CheckTestPK = CheckTestPK;
            GetCurrentPKVersionResponse retVal = ((AutoloaderServicesSoap)(this)).GetCurrentPKVersion(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            pkVersion = retVal.pkVersion;
            return retVal.GetCurrentPKVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCurrentPKVersion2Response AutoloaderServicesSoap.GetCurrentPKVersion2(GetCurrentPKVersion2Request request) {
            return base.Channel.GetCurrentPKVersion2(request);
        }
        
        public ReturnCodes GetCurrentPKVersion2(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK) {
            GetCurrentPKVersion2Request inValue = new GetCurrentPKVersion2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.pkVersion = pkVersion;
            inValue.configuratorID = configuratorID;
            inValue.UserID = UserID;
            inValue.CheckTestPK = CheckTestPK;
            inValue.CheckServerPK = CheckServerPK;
            GetCurrentPKVersion2Response retVal = ((AutoloaderServicesSoap)(this)).GetCurrentPKVersion2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            pkVersion = retVal.pkVersion;
            return retVal.GetCurrentPKVersion2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetPKVersionResponse AutoloaderServicesSoap.GetPKVersion(GetPKVersionRequest request) {
            return base.Channel.GetPKVersion(request);
        }
        
        public ReturnCodes GetPKVersion(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref System.Guid configuratorID, ref string workingPath, ref int configuratorVersion, ref int pkVersion, System.Guid versionID, ref int LocalDataAccessType, ref int PKType) {
            GetPKVersionRequest inValue = new GetPKVersionRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.configuratorID = configuratorID;
            inValue.workingPath = workingPath;
            inValue.configuratorVersion = configuratorVersion;
            inValue.pkVersion = pkVersion;
            inValue.versionID = versionID;
            inValue.LocalDataAccessType = LocalDataAccessType;
            inValue.PKType = PKType;
            GetPKVersionResponse retVal = ((AutoloaderServicesSoap)(this)).GetPKVersion(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            configuratorID = retVal.configuratorID;
            workingPath = retVal.workingPath;
            configuratorVersion = retVal.configuratorVersion;
            pkVersion = retVal.pkVersion;
            LocalDataAccessType = retVal.LocalDataAccessType;
            PKType = retVal.PKType;
            return retVal.GetPKVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetPKVersion2Response AutoloaderServicesSoap.GetPKVersion2(GetPKVersion2Request request) {
            return base.Channel.GetPKVersion2(request);
        }
        
        public ReturnCodes GetPKVersion2(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string VersionXML, System.Guid versionID) {
            GetPKVersion2Request inValue = new GetPKVersion2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.VersionXML = VersionXML;
            inValue.versionID = versionID;
            GetPKVersion2Response retVal = ((AutoloaderServicesSoap)(this)).GetPKVersion2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            VersionXML = retVal.VersionXML;
            return retVal.GetPKVersion2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetVersionIDResponse AutoloaderServicesSoap.GetVersionID(GetVersionIDRequest request) {
            return base.Channel.GetVersionID(request);
        }
        
        public ReturnCodes GetVersionID(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref System.Guid versionID, ref string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, ref int LocalDataAccessType, ref int PKType) {
            GetVersionIDRequest inValue = new GetVersionIDRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.versionID = versionID;
            inValue.workingPath = workingPath;
            inValue.configuratorID = configuratorID;
            inValue.configuratorVersion = configuratorVersion;
            inValue.pkVersion = pkVersion;
            inValue.LocalDataAccessType = LocalDataAccessType;
            inValue.PKType = PKType;
            GetVersionIDResponse retVal = ((AutoloaderServicesSoap)(this)).GetVersionID(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            versionID = retVal.versionID;
            workingPath = retVal.workingPath;
            LocalDataAccessType = retVal.LocalDataAccessType;
            PKType = retVal.PKType;
            return retVal.GetVersionIDResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetVersionID2Response AutoloaderServicesSoap.GetVersionID2(GetVersionID2Request request) {
            return base.Channel.GetVersionID2(request);
        }
        
        public ReturnCodes GetVersionID2(ref ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, ref string PKDependenciesXML) {
            GetVersionID2Request inValue = new GetVersionID2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.configuratorID = configuratorID;
            inValue.configuratorVersion = configuratorVersion;
            inValue.pkVersion = pkVersion;
            inValue.VersionXML = VersionXML;
            inValue.PKDLLListXML = PKDLLListXML;
            inValue.PKDLLVersionsXML = PKDLLVersionsXML;
            inValue.PKDependenciesXML = PKDependenciesXML;
            GetVersionID2Response retVal = ((AutoloaderServicesSoap)(this)).GetVersionID2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            VersionXML = retVal.VersionXML;
            PKDLLListXML = retVal.PKDLLListXML;
            PKDLLVersionsXML = retVal.PKDLLVersionsXML;
            PKDependenciesXML = retVal.PKDependenciesXML;
            return retVal.GetVersionID2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetBrandVersionsResponse AutoloaderServicesSoap.GetBrandVersions(GetBrandVersionsRequest request) {
            return base.Channel.GetBrandVersions(request);
        }
        
        public ReturnCodes GetBrandVersions(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string sBrandVersionsSerial, System.Guid gConfiguratorID, int iPKVersion, System.Guid gUserID) {
            GetBrandVersionsRequest inValue = new GetBrandVersionsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.sBrandVersionsSerial = sBrandVersionsSerial;
            inValue.gConfiguratorID = gConfiguratorID;
            inValue.iPKVersion = iPKVersion;
            inValue.gUserID = gUserID;
            GetBrandVersionsResponse retVal = ((AutoloaderServicesSoap)(this)).GetBrandVersions(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            sBrandVersionsSerial = retVal.sBrandVersionsSerial;
            return retVal.GetBrandVersionsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCurrentCenterpointDBVersionResponse AutoloaderServicesSoap.GetCurrentCenterpointDBVersion(GetCurrentCenterpointDBVersionRequest request) {
            return base.Channel.GetCurrentCenterpointDBVersion(request);
        }
        
        public ReturnCodes GetCurrentCenterpointDBVersion(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int dbVersion) {
            GetCurrentCenterpointDBVersionRequest inValue = new GetCurrentCenterpointDBVersionRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.dbVersion = dbVersion;
            GetCurrentCenterpointDBVersionResponse retVal = ((AutoloaderServicesSoap)(this)).GetCurrentCenterpointDBVersion(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            dbVersion = retVal.dbVersion;
            return retVal.GetCurrentCenterpointDBVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetReportingDBVersionAndPKVendorsResponse AutoloaderServicesSoap.GetReportingDBVersionAndPKVendors(GetReportingDBVersionAndPKVendorsRequest request) {
            return base.Channel.GetReportingDBVersionAndPKVendors(request);
        }
        
        public void GetReportingDBVersionAndPKVendors(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref ReturnCodes reportingReturnCode, ref int reportingVersion, ref ReturnCodes vendorReturnCode, ref string[] vendorBackendNames) {
            GetReportingDBVersionAndPKVendorsRequest inValue = new GetReportingDBVersionAndPKVendorsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.reportingReturnCode = reportingReturnCode;
            inValue.reportingVersion = reportingVersion;
            inValue.vendorReturnCode = vendorReturnCode;
            inValue.vendorBackendNames = vendorBackendNames;
            GetReportingDBVersionAndPKVendorsResponse retVal = ((AutoloaderServicesSoap)(this)).GetReportingDBVersionAndPKVendors(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            reportingReturnCode = retVal.reportingReturnCode;
            reportingVersion = retVal.reportingVersion;
            vendorReturnCode = retVal.vendorReturnCode;
            vendorBackendNames = retVal.vendorBackendNames;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCurrentReportingDBVersionResponse AutoloaderServicesSoap.GetCurrentReportingDBVersion(GetCurrentReportingDBVersionRequest request) {
            return base.Channel.GetCurrentReportingDBVersion(request);
        }
        
        public ReturnCodes GetCurrentReportingDBVersion(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int dbVersion) {
            GetCurrentReportingDBVersionRequest inValue = new GetCurrentReportingDBVersionRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.dbVersion = dbVersion;
            GetCurrentReportingDBVersionResponse retVal = ((AutoloaderServicesSoap)(this)).GetCurrentReportingDBVersion(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            dbVersion = retVal.dbVersion;
            return retVal.GetCurrentReportingDBVersionResult;
        }
        
        public ReturnCodes GetAutoloaderFileSize(ref int size, string filename) {
            return base.Channel.GetAutoloaderFileSize(ref size, filename);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetPKSizeResponse AutoloaderServicesSoap.GetPKSize(GetPKSizeRequest request) {
            return base.Channel.GetPKSize(request);
        }
        
        public ReturnCodes GetPKSize(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int size, string filename) {
            GetPKSizeRequest inValue = new GetPKSizeRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.size = size;
            inValue.filename = filename;
            GetPKSizeResponse retVal = ((AutoloaderServicesSoap)(this)).GetPKSize(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            size = retVal.size;
            return retVal.GetPKSizeResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileSizeResponse AutoloaderServicesSoap.GetFileSize(GetFileSizeRequest request) {
            return base.Channel.GetFileSize(request);
        }
        
        public ReturnCodes GetFileSize(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int size, string filename) {
            GetFileSizeRequest inValue = new GetFileSizeRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.size = size;
            inValue.filename = filename;
            GetFileSizeResponse retVal = ((AutoloaderServicesSoap)(this)).GetFileSize(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            size = retVal.size;
            return retVal.GetFileSizeResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetTotalFileChunkResponse AutoloaderServicesSoap.GetTotalFileChunk(GetTotalFileChunkRequest request) {
            return base.Channel.GetTotalFileChunk(request);
        }
        
        public ReturnCodes GetTotalFileChunk(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int totalChunk, string filename) {
            GetTotalFileChunkRequest inValue = new GetTotalFileChunkRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.totalChunk = totalChunk;
            inValue.filename = filename;
            GetTotalFileChunkResponse retVal = ((AutoloaderServicesSoap)(this)).GetTotalFileChunk(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            totalChunk = retVal.totalChunk;
            return retVal.GetTotalFileChunkResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AutoloaderUpdaterGetTotalFileChunkResponse AutoloaderServicesSoap.AutoloaderUpdaterGetTotalFileChunk(AutoloaderUpdaterGetTotalFileChunkRequest request) {
            return base.Channel.AutoloaderUpdaterGetTotalFileChunk(request);
        }
        
        public ReturnCodes AutoloaderUpdaterGetTotalFileChunk(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int totalChunk, string filename) {
            AutoloaderUpdaterGetTotalFileChunkRequest inValue = new AutoloaderUpdaterGetTotalFileChunkRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.totalChunk = totalChunk;
            inValue.filename = filename;
            AutoloaderUpdaterGetTotalFileChunkResponse retVal = ((AutoloaderServicesSoap)(this)).AutoloaderUpdaterGetTotalFileChunk(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            totalChunk = retVal.totalChunk;
            return retVal.AutoloaderUpdaterGetTotalFileChunkResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetTotalFileChunkForSQLToAccess2Response AutoloaderServicesSoap.GetTotalFileChunkForSQLToAccess2(GetTotalFileChunkForSQLToAccess2Request request) {
            return base.Channel.GetTotalFileChunkForSQLToAccess2(request);
        }
        
        public ReturnCodes GetTotalFileChunkForSQLToAccess2(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, string Version, out bool Base64) {
            GetTotalFileChunkForSQLToAccess2Request inValue = new GetTotalFileChunkForSQLToAccess2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.totalChunk = totalChunk;
            inValue.DatabaseName = DatabaseName;
            inValue.TableName = TableName;
            inValue.InternalUser = InternalUser;
            inValue.FilterRecord = FilterRecord;
            inValue.Version = Version;
            GetTotalFileChunkForSQLToAccess2Response retVal = ((AutoloaderServicesSoap)(this)).GetTotalFileChunkForSQLToAccess2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            totalChunk = retVal.totalChunk;
            Base64 = retVal.Base64;
            return retVal.GetTotalFileChunkForSQLToAccess2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileResponse AutoloaderServicesSoap.GetFile(GetFileRequest request) {
            return base.Channel.GetFile(request);
        }
        
        public string GetFile(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName) {
            GetFileRequest inValue = new GetFileRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            GetFileResponse retVal = ((AutoloaderServicesSoap)(this)).GetFile(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetFileResult;
        }
        
        public string GetAutoloaderFileChunk(string fileName, int offset, int length) {
            return base.Channel.GetAutoloaderFileChunk(fileName, offset, length);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkResponse AutoloaderServicesSoap.GetFileChunk(GetFileChunkRequest request) {
            return base.Channel.GetFileChunk(request);
        }
        
        public string GetFileChunk(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName, int offset, int length) {
            GetFileChunkRequest inValue = new GetFileChunkRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            inValue.offset = offset;
            inValue.length = length;
            GetFileChunkResponse retVal = ((AutoloaderServicesSoap)(this)).GetFileChunk(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetFileChunkResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkNZipResponse AutoloaderServicesSoap.GetFileChunkNZip(GetFileChunkNZipRequest request) {
            return base.Channel.GetFileChunkNZip(request);
        }
        
        public string GetFileChunkNZip(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName) {
            GetFileChunkNZipRequest inValue = new GetFileChunkNZipRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            GetFileChunkNZipResponse retVal = ((AutoloaderServicesSoap)(this)).GetFileChunkNZip(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetFileChunkNZipResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetSqlToAccessFileFileChunkNZip2Response AutoloaderServicesSoap.GetSqlToAccessFileFileChunkNZip2(GetSqlToAccessFileFileChunkNZip2Request request) {
            return base.Channel.GetSqlToAccessFileFileChunkNZip2(request);
        }
        
        public string GetSqlToAccessFileFileChunkNZip2(ref ZALDETIASoapHeader ZALDETIASoapHeader, string DatabaseName, string TableName, bool IsForInternalUser, System.Guid FilterRecord, string Version, int ChunkNumber, bool Base64) {
            GetSqlToAccessFileFileChunkNZip2Request inValue = new GetSqlToAccessFileFileChunkNZip2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.DatabaseName = DatabaseName;
            inValue.TableName = TableName;
            inValue.IsForInternalUser = IsForInternalUser;
            inValue.FilterRecord = FilterRecord;
            inValue.Version = Version;
            inValue.ChunkNumber = ChunkNumber;
            inValue.Base64 = Base64;
            GetSqlToAccessFileFileChunkNZip2Response retVal = ((AutoloaderServicesSoap)(this)).GetSqlToAccessFileFileChunkNZip2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetSqlToAccessFileFileChunkNZip2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetSqlToAccessIncrementalUpdateNoChunkNZipResponse AutoloaderServicesSoap.GetSqlToAccessIncrementalUpdateNoChunkNZip(GetSqlToAccessIncrementalUpdateNoChunkNZipRequest request) {
            return base.Channel.GetSqlToAccessIncrementalUpdateNoChunkNZip(request);
        }
        
        public string GetSqlToAccessIncrementalUpdateNoChunkNZip(ref ZALDETIASoapHeader ZALDETIASoapHeader, int UpdateID) {
            GetSqlToAccessIncrementalUpdateNoChunkNZipRequest inValue = new GetSqlToAccessIncrementalUpdateNoChunkNZipRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.UpdateID = UpdateID;
            GetSqlToAccessIncrementalUpdateNoChunkNZipResponse retVal = ((AutoloaderServicesSoap)(this)).GetSqlToAccessIncrementalUpdateNoChunkNZip(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetSqlToAccessIncrementalUpdateNoChunkNZipResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetSqlToAccessIncrementalUpdateChunkNZip2Response AutoloaderServicesSoap.GetSqlToAccessIncrementalUpdateChunkNZip2(GetSqlToAccessIncrementalUpdateChunkNZip2Request request) {
            return base.Channel.GetSqlToAccessIncrementalUpdateChunkNZip2(request);
        }
        
        public string GetSqlToAccessIncrementalUpdateChunkNZip2(ref ZALDETIASoapHeader ZALDETIASoapHeader, int UpdateID, int ChunkNumber, bool Base64) {
            GetSqlToAccessIncrementalUpdateChunkNZip2Request inValue = new GetSqlToAccessIncrementalUpdateChunkNZip2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.UpdateID = UpdateID;
            inValue.ChunkNumber = ChunkNumber;
            inValue.Base64 = Base64;
            GetSqlToAccessIncrementalUpdateChunkNZip2Response retVal = ((AutoloaderServicesSoap)(this)).GetSqlToAccessIncrementalUpdateChunkNZip2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetSqlToAccessIncrementalUpdateChunkNZip2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetListOfXMLRowUpdatesResponse AutoloaderServicesSoap.GetListOfXMLRowUpdates(GetListOfXMLRowUpdatesRequest request) {
            return base.Channel.GetListOfXMLRowUpdates(request);
        }
        
        public ReturnCodes GetListOfXMLRowUpdates(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion) {
            GetListOfXMLRowUpdatesRequest inValue = new GetListOfXMLRowUpdatesRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.IncrementalUpdates = IncrementalUpdates;
            inValue.DatabaseName = DatabaseName;
            inValue.TableName = TableName;
            inValue.InternalUser = InternalUser;
            inValue.FilterRecord = FilterRecord;
            inValue.StartingTableVersion = StartingTableVersion;
            inValue.EndingTableVersion = EndingTableVersion;
            GetListOfXMLRowUpdatesResponse retVal = ((AutoloaderServicesSoap)(this)).GetListOfXMLRowUpdates(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            IncrementalUpdates = retVal.IncrementalUpdates;
            return retVal.GetListOfXMLRowUpdatesResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetXMLRowUpdatesResponse AutoloaderServicesSoap.GetXMLRowUpdates(GetXMLRowUpdatesRequest request) {
            return base.Channel.GetXMLRowUpdates(request);
        }
        
        public ReturnCodes GetXMLRowUpdates(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string[] XMLUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion) {
            GetXMLRowUpdatesRequest inValue = new GetXMLRowUpdatesRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.XMLUpdates = XMLUpdates;
            inValue.DatabaseName = DatabaseName;
            inValue.TableName = TableName;
            inValue.InternalUser = InternalUser;
            inValue.FilterRecord = FilterRecord;
            inValue.StartingTableVersion = StartingTableVersion;
            inValue.EndingTableVersion = EndingTableVersion;
            GetXMLRowUpdatesResponse retVal = ((AutoloaderServicesSoap)(this)).GetXMLRowUpdates(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            XMLUpdates = retVal.XMLUpdates;
            return retVal.GetXMLRowUpdatesResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkNCompressResponse AutoloaderServicesSoap.GetFileChunkNCompress(GetFileChunkNCompressRequest request) {
            return base.Channel.GetFileChunkNCompress(request);
        }
        
        public string GetFileChunkNCompress(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName, int index) {
            GetFileChunkNCompressRequest inValue = new GetFileChunkNCompressRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            inValue.index = index;
            GetFileChunkNCompressResponse retVal = ((AutoloaderServicesSoap)(this)).GetFileChunkNCompress(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetFileChunkNCompressResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkNCompress2Response AutoloaderServicesSoap.GetFileChunkNCompress2(GetFileChunkNCompress2Request request) {
            return base.Channel.GetFileChunkNCompress2(request);
        }
        
        public string GetFileChunkNCompress2(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName, int index, ref bool FileIsZipped) {
            GetFileChunkNCompress2Request inValue = new GetFileChunkNCompress2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            inValue.index = index;
            inValue.FileIsZipped = FileIsZipped;
            GetFileChunkNCompress2Response retVal = ((AutoloaderServicesSoap)(this)).GetFileChunkNCompress2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            FileIsZipped = retVal.FileIsZipped;
            return retVal.GetFileChunkNCompress2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkNCompress3Response AutoloaderServicesSoap.GetFileChunkNCompress3(GetFileChunkNCompress3Request request) {
            return base.Channel.GetFileChunkNCompress3(request);
        }
        
        public string GetFileChunkNCompress3(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName, int index, ref int FileZipType) {
            GetFileChunkNCompress3Request inValue = new GetFileChunkNCompress3Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            inValue.index = index;
            inValue.FileZipType = FileZipType;
            GetFileChunkNCompress3Response retVal = ((AutoloaderServicesSoap)(this)).GetFileChunkNCompress3(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            FileZipType = retVal.FileZipType;
            return retVal.GetFileChunkNCompress3Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AutoloaderUpdaterGetFileChunkNCompress3Response AutoloaderServicesSoap.AutoloaderUpdaterGetFileChunkNCompress3(AutoloaderUpdaterGetFileChunkNCompress3Request request) {
            return base.Channel.AutoloaderUpdaterGetFileChunkNCompress3(request);
        }
        
        public string AutoloaderUpdaterGetFileChunkNCompress3(ref ZALDETIASoapHeader ZALDETIASoapHeader, string fileName, int index, ref int FileZipType) {
            AutoloaderUpdaterGetFileChunkNCompress3Request inValue = new AutoloaderUpdaterGetFileChunkNCompress3Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.fileName = fileName;
            inValue.index = index;
            inValue.FileZipType = FileZipType;
            AutoloaderUpdaterGetFileChunkNCompress3Response retVal = ((AutoloaderServicesSoap)(this)).AutoloaderUpdaterGetFileChunkNCompress3(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            FileZipType = retVal.FileZipType;
            return retVal.AutoloaderUpdaterGetFileChunkNCompress3Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AddMachineInfoResponse AutoloaderServicesSoap.AddMachineInfo(AddMachineInfoRequest request) {
            return base.Channel.AddMachineInfo(request);
        }
        
        public ReturnCodes AddMachineInfo(ref ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid userID, System.Guid machineID, string machineName, string machineInfo) {
            AddMachineInfoRequest inValue = new AddMachineInfoRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.userID = userID;
            inValue.machineID = machineID;
            inValue.machineName = machineName;
            inValue.machineInfo = machineInfo;
            AddMachineInfoResponse retVal = ((AutoloaderServicesSoap)(this)).AddMachineInfo(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.AddMachineInfoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        AddDownloadInfoResponse AutoloaderServicesSoap.AddDownloadInfo(AddDownloadInfoRequest request) {
            return base.Channel.AddDownloadInfo(request);
        }
        
        public ReturnCodes AddDownloadInfo(ref ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion) {
            AddDownloadInfoRequest inValue = new AddDownloadInfoRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.userID = userID;
            inValue.machineID = machineID;
            inValue.autoloaderStatus = autoloaderStatus;
            inValue.avgTransferRate = avgTransferRate;
            inValue.AutoloaderErrorDetail = AutoloaderErrorDetail;
            inValue.CacheRole = CacheRole;
            inValue.UpgraderVersion = UpgraderVersion;
            AddDownloadInfoResponse retVal = ((AutoloaderServicesSoap)(this)).AddDownloadInfo(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.AddDownloadInfoResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetTotalFileChunk2Response AutoloaderServicesSoap.GetTotalFileChunk2(GetTotalFileChunk2Request request) {
            return base.Channel.GetTotalFileChunk2(request);
        }
        
        public ReturnCodes GetTotalFileChunk2(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int totalChunk, string filename, long version) {
            GetTotalFileChunk2Request inValue = new GetTotalFileChunk2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.totalChunk = totalChunk;
            inValue.filename = filename;
            inValue.version = version;
            GetTotalFileChunk2Response retVal = ((AutoloaderServicesSoap)(this)).GetTotalFileChunk2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            totalChunk = retVal.totalChunk;
            return retVal.GetTotalFileChunk2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerConfiguratorsResponse AutoloaderServicesSoap.GetServerConfigurators(GetServerConfiguratorsRequest request) {
            return base.Channel.GetServerConfigurators(request);
        }
        
        public ReturnCodes GetServerConfigurators(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string[] data, System.Guid UserID) {
            GetServerConfiguratorsRequest inValue = new GetServerConfiguratorsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.data = data;
            inValue.UserID = UserID;
            GetServerConfiguratorsResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerConfigurators(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            data = retVal.data;
            return retVal.GetServerConfiguratorsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerConfiguratorResponse AutoloaderServicesSoap.GetServerConfigurator(GetServerConfiguratorRequest request) {
            return base.Channel.GetServerConfigurator(request);
        }
        
        public ReturnCodes GetServerConfigurator(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string[] data, System.Guid configuratorID) {
            GetServerConfiguratorRequest inValue = new GetServerConfiguratorRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.data = data;
            inValue.configuratorID = configuratorID;
            GetServerConfiguratorResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerConfigurator(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            data = retVal.data;
            return retVal.GetServerConfiguratorResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAuthenticationTicketResponse AutoloaderServicesSoap.GetAuthenticationTicket(GetAuthenticationTicketRequest request) {
            return base.Channel.GetAuthenticationTicket(request);
        }
        
        public ReturnCodes GetAuthenticationTicket(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string ticket) {
            GetAuthenticationTicketRequest inValue = new GetAuthenticationTicketRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.ticket = ticket;
            GetAuthenticationTicketResponse retVal = ((AutoloaderServicesSoap)(this)).GetAuthenticationTicket(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            ticket = retVal.ticket;
            return retVal.GetAuthenticationTicketResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetServerManifestForUserResponse AutoloaderServicesSoap.GetServerManifestForUser(GetServerManifestForUserRequest request) {
            return base.Channel.GetServerManifestForUser(request);
        }
        
        public ReturnCodes GetServerManifestForUser(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string xmlApplications, System.Guid userID) {
            GetServerManifestForUserRequest inValue = new GetServerManifestForUserRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.xmlApplications = xmlApplications;
            inValue.userID = userID;
            GetServerManifestForUserResponse retVal = ((AutoloaderServicesSoap)(this)).GetServerManifestForUser(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            xmlApplications = retVal.xmlApplications;
            return retVal.GetServerManifestForUserResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetApplicationNameResponse AutoloaderServicesSoap.GetApplicationName(GetApplicationNameRequest request) {
            return base.Channel.GetApplicationName(request);
        }
        
        public ReturnCodes GetApplicationName(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string applicationName, System.Guid applicationID) {
            GetApplicationNameRequest inValue = new GetApplicationNameRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.applicationName = applicationName;
            inValue.applicationID = applicationID;
            GetApplicationNameResponse retVal = ((AutoloaderServicesSoap)(this)).GetApplicationName(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            applicationName = retVal.applicationName;
            return retVal.GetApplicationNameResult;
        }
        
        public ReturnCodes GetListOfAutoloaderFiles(ref string[] autoloaderFiles) {
            return base.Channel.GetListOfAutoloaderFiles(ref autoloaderFiles);
        }
        
        public ReturnCodes GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions) {
            return base.Channel.GetListOfAutoloaderFilesWithVersions(ref AutoloaderFiles, ref Versions);
        }
        
        public bool IsAlive() {
            return base.Channel.IsAlive();
        }
        
        public bool AreFilesExist(string[] arFiles, bool autoloderFiles) {
            return base.Channel.AreFilesExist(arFiles, autoloderFiles);
        }
        
        public bool IsFileExist(string file, bool autoloderFile) {
            return base.Channel.IsFileExist(file, autoloderFile);
        }
        
        public int FilesCount(string folder) {
            return base.Channel.FilesCount(folder);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetDotNetFrameworkVersionResponse AutoloaderServicesSoap.GetDotNetFrameworkVersion(GetDotNetFrameworkVersionRequest request) {
            return base.Channel.GetDotNetFrameworkVersion(request);
        }
        
        public ReturnCodes GetDotNetFrameworkVersion(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref float version, ref string basePath, ref string fileName, ref long fileSize, ref int totalChunks) {
            GetDotNetFrameworkVersionRequest inValue = new GetDotNetFrameworkVersionRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.version = version;
            inValue.basePath = basePath;
            inValue.fileName = fileName;
            inValue.fileSize = fileSize;
            inValue.totalChunks = totalChunks;
            GetDotNetFrameworkVersionResponse retVal = ((AutoloaderServicesSoap)(this)).GetDotNetFrameworkVersion(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            version = retVal.version;
            basePath = retVal.basePath;
            fileName = retVal.fileName;
            fileSize = retVal.fileSize;
            totalChunks = retVal.totalChunks;
            return retVal.GetDotNetFrameworkVersionResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetUserPermissionListResponse AutoloaderServicesSoap.GetUserPermissionList(GetUserPermissionListRequest request) {
            return base.Channel.GetUserPermissionList(request);
        }
        
        public ReturnCodes GetUserPermissionList(ref ZALDETIASoapHeader ZALDETIASoapHeader, string userID, int BatchType, ref int UserBatchList) {
            GetUserPermissionListRequest inValue = new GetUserPermissionListRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.userID = userID;
            inValue.BatchType = BatchType;
            inValue.UserBatchList = UserBatchList;
            GetUserPermissionListResponse retVal = ((AutoloaderServicesSoap)(this)).GetUserPermissionList(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            UserBatchList = retVal.UserBatchList;
            return retVal.GetUserPermissionListResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CheckDatabaseUpdateResponse AutoloaderServicesSoap.CheckDatabaseUpdate(CheckDatabaseUpdateRequest request) {
            return base.Channel.CheckDatabaseUpdate(request);
        }
        
        public ReturnCodes CheckDatabaseUpdate(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string ReturnXML, string ManifestXML) {
            CheckDatabaseUpdateRequest inValue = new CheckDatabaseUpdateRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.ReturnXML = ReturnXML;
            inValue.ManifestXML = ManifestXML;
            CheckDatabaseUpdateResponse retVal = ((AutoloaderServicesSoap)(this)).CheckDatabaseUpdate(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            ReturnXML = retVal.ReturnXML;
            return retVal.CheckDatabaseUpdateResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CheckBrandedDatabaseUpdateResponse AutoloaderServicesSoap.CheckBrandedDatabaseUpdate(CheckBrandedDatabaseUpdateRequest request) {
            return base.Channel.CheckBrandedDatabaseUpdate(request);
        }
        
        public ReturnCodes CheckBrandedDatabaseUpdate(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string ReturnXML, string ManifestXML) {
            CheckBrandedDatabaseUpdateRequest inValue = new CheckBrandedDatabaseUpdateRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.ReturnXML = ReturnXML;
            inValue.ManifestXML = ManifestXML;
            CheckBrandedDatabaseUpdateResponse retVal = ((AutoloaderServicesSoap)(this)).CheckBrandedDatabaseUpdate(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            ReturnXML = retVal.ReturnXML;
            return retVal.CheckBrandedDatabaseUpdateResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CheckSqlToAccessUpdateResponse AutoloaderServicesSoap.CheckSqlToAccessUpdate(CheckSqlToAccessUpdateRequest request) {
            return base.Channel.CheckSqlToAccessUpdate(request);
        }
        
        public ReturnCodes CheckSqlToAccessUpdate(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string ReturnXML, string ManifestXML, bool IsInternalUser, bool IsCachePopulator) {
            CheckSqlToAccessUpdateRequest inValue = new CheckSqlToAccessUpdateRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.ReturnXML = ReturnXML;
            inValue.ManifestXML = ManifestXML;
            inValue.IsInternalUser = IsInternalUser;
            inValue.IsCachePopulator = IsCachePopulator;
            CheckSqlToAccessUpdateResponse retVal = ((AutoloaderServicesSoap)(this)).CheckSqlToAccessUpdate(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            ReturnXML = retVal.ReturnXML;
            return retVal.CheckSqlToAccessUpdateResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CheckSqlToAccessUpdate2Response AutoloaderServicesSoap.CheckSqlToAccessUpdate2(CheckSqlToAccessUpdate2Request request) {
            return base.Channel.CheckSqlToAccessUpdate2(request);
        }
        
        public ReturnCodes CheckSqlToAccessUpdate2(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref string ReturnXML, string ManifestXML, bool IsCachePopulator) {
            CheckSqlToAccessUpdate2Request inValue = new CheckSqlToAccessUpdate2Request();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.ReturnXML = ReturnXML;
            inValue.ManifestXML = ManifestXML;
            inValue.IsCachePopulator = IsCachePopulator;
            CheckSqlToAccessUpdate2Response retVal = ((AutoloaderServicesSoap)(this)).CheckSqlToAccessUpdate2(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            ReturnXML = retVal.ReturnXML;
            return retVal.CheckSqlToAccessUpdate2Result;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCustomDBLastUpdateResponse AutoloaderServicesSoap.GetCustomDBLastUpdate(GetCustomDBLastUpdateRequest request) {
            return base.Channel.GetCustomDBLastUpdate(request);
        }
        
        public ReturnCodes GetCustomDBLastUpdate(ref ZALDETIASoapHeader ZALDETIASoapHeader, string UserID, ref System.DateTime LastUpdate) {
            GetCustomDBLastUpdateRequest inValue = new GetCustomDBLastUpdateRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.UserID = UserID;
            inValue.LastUpdate = LastUpdate;
            GetCustomDBLastUpdateResponse retVal = ((AutoloaderServicesSoap)(this)).GetCustomDBLastUpdate(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            LastUpdate = retVal.LastUpdate;
            return retVal.GetCustomDBLastUpdateResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetCustomDBLastUpdateForMachineResponse AutoloaderServicesSoap.GetCustomDBLastUpdateForMachine(GetCustomDBLastUpdateForMachineRequest request) {
            return base.Channel.GetCustomDBLastUpdateForMachine(request);
        }
        
        public ReturnCodes GetCustomDBLastUpdateForMachine(ref ZALDETIASoapHeader ZALDETIASoapHeader, string MachineID, ref System.DateTime LastUpdate) {
            GetCustomDBLastUpdateForMachineRequest inValue = new GetCustomDBLastUpdateForMachineRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.MachineID = MachineID;
            inValue.LastUpdate = LastUpdate;
            GetCustomDBLastUpdateForMachineResponse retVal = ((AutoloaderServicesSoap)(this)).GetCustomDBLastUpdateForMachine(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            LastUpdate = retVal.LastUpdate;
            return retVal.GetCustomDBLastUpdateForMachineResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SetCustomDBLastUpdateResponse AutoloaderServicesSoap.SetCustomDBLastUpdate(SetCustomDBLastUpdateRequest request) {
            return base.Channel.SetCustomDBLastUpdate(request);
        }
        
        public ReturnCodes SetCustomDBLastUpdate(ref ZALDETIASoapHeader ZALDETIASoapHeader, string UserID, System.DateTime LastUpdate) {
            SetCustomDBLastUpdateRequest inValue = new SetCustomDBLastUpdateRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.UserID = UserID;
            inValue.LastUpdate = LastUpdate;
            SetCustomDBLastUpdateResponse retVal = ((AutoloaderServicesSoap)(this)).SetCustomDBLastUpdate(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.SetCustomDBLastUpdateResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        SetCustomDBLastUpdateForMachineResponse AutoloaderServicesSoap.SetCustomDBLastUpdateForMachine(SetCustomDBLastUpdateForMachineRequest request) {
            return base.Channel.SetCustomDBLastUpdateForMachine(request);
        }
        
        public ReturnCodes SetCustomDBLastUpdateForMachine(ref ZALDETIASoapHeader ZALDETIASoapHeader, string MachineID, System.DateTime LastUpdate) {
            SetCustomDBLastUpdateForMachineRequest inValue = new SetCustomDBLastUpdateForMachineRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.MachineID = MachineID;
            inValue.LastUpdate = LastUpdate;
            SetCustomDBLastUpdateForMachineResponse retVal = ((AutoloaderServicesSoap)(this)).SetCustomDBLastUpdateForMachine(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.SetCustomDBLastUpdateForMachineResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        IsUserInternalResponse AutoloaderServicesSoap.IsUserInternal(IsUserInternalRequest request) {
            return base.Channel.IsUserInternal(request);
        }
        
        public ReturnCodes IsUserInternal(ref ZALDETIASoapHeader ZALDETIASoapHeader, string UserID, ref bool InternalUser) {
            IsUserInternalRequest inValue = new IsUserInternalRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.UserID = UserID;
            inValue.InternalUser = InternalUser;
            IsUserInternalResponse retVal = ((AutoloaderServicesSoap)(this)).IsUserInternal(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            InternalUser = retVal.InternalUser;
            return retVal.IsUserInternalResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        DoesDotNetVersionExistResponse AutoloaderServicesSoap.DoesDotNetVersionExist(DoesDotNetVersionExistRequest request) {
            return base.Channel.DoesDotNetVersionExist(request);
        }
        
        public bool DoesDotNetVersionExist(ref ZALDETIASoapHeader ZALDETIASoapHeader, string DotNetVersion) {
            DoesDotNetVersionExistRequest inValue = new DoesDotNetVersionExistRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.DotNetVersion = DotNetVersion;
            DoesDotNetVersionExistResponse retVal = ((AutoloaderServicesSoap)(this)).DoesDotNetVersionExist(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.DoesDotNetVersionExistResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetFileChunkForDotNetFrameWorkResponse AutoloaderServicesSoap.GetFileChunkForDotNetFrameWork(GetFileChunkForDotNetFrameWorkRequest request) {
            return base.Channel.GetFileChunkForDotNetFrameWork(request);
        }
        
        public string GetFileChunkForDotNetFrameWork(ref ZALDETIASoapHeader ZALDETIASoapHeader, int primaryKey, int chunk) {
            GetFileChunkForDotNetFrameWorkRequest inValue = new GetFileChunkForDotNetFrameWorkRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.primaryKey = primaryKey;
            inValue.chunk = chunk;
            GetFileChunkForDotNetFrameWorkResponse retVal = ((AutoloaderServicesSoap)(this)).GetFileChunkForDotNetFrameWork(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetFileChunkForDotNetFrameWorkResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetTotalFileChunksForDotNetFrameWorkResponse AutoloaderServicesSoap.GetTotalFileChunksForDotNetFrameWork(GetTotalFileChunksForDotNetFrameWorkRequest request) {
            return base.Channel.GetTotalFileChunksForDotNetFrameWork(request);
        }
        
        public int GetTotalFileChunksForDotNetFrameWork(ref ZALDETIASoapHeader ZALDETIASoapHeader, string dotNetVersion, out string fileName, out int primaryKey) {
            GetTotalFileChunksForDotNetFrameWorkRequest inValue = new GetTotalFileChunksForDotNetFrameWorkRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.dotNetVersion = dotNetVersion;
            GetTotalFileChunksForDotNetFrameWorkResponse retVal = ((AutoloaderServicesSoap)(this)).GetTotalFileChunksForDotNetFrameWork(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            fileName = retVal.fileName;
            primaryKey = retVal.primaryKey;
            return retVal.GetTotalFileChunksForDotNetFrameWorkResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        UpdateMachinesAutoloaderLastStartedResponse AutoloaderServicesSoap.UpdateMachinesAutoloaderLastStarted(UpdateMachinesAutoloaderLastStartedRequest request) {
            return base.Channel.UpdateMachinesAutoloaderLastStarted(request);
        }
        
        public ReturnCodes UpdateMachinesAutoloaderLastStarted(ref ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid MachineID) {
            UpdateMachinesAutoloaderLastStartedRequest inValue = new UpdateMachinesAutoloaderLastStartedRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.MachineID = MachineID;
            UpdateMachinesAutoloaderLastStartedResponse retVal = ((AutoloaderServicesSoap)(this)).UpdateMachinesAutoloaderLastStarted(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.UpdateMachinesAutoloaderLastStartedResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        CanAutoloaderDownloadResponse AutoloaderServicesSoap.CanAutoloaderDownload(CanAutoloaderDownloadRequest request) {
            return base.Channel.CanAutoloaderDownload(request);
        }
        
        public bool CanAutoloaderDownload(ref ZALDETIASoapHeader ZALDETIASoapHeader) {
            CanAutoloaderDownloadRequest inValue = new CanAutoloaderDownloadRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            CanAutoloaderDownloadResponse retVal = ((AutoloaderServicesSoap)(this)).CanAutoloaderDownload(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.CanAutoloaderDownloadResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetClientsForUserResponse AutoloaderServicesSoap.GetClientsForUser(GetClientsForUserRequest request) {
            return base.Channel.GetClientsForUser(request);
        }
        
        public string GetClientsForUser(ref ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid gUserId) {
            GetClientsForUserRequest inValue = new GetClientsForUserRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.gUserId = gUserId;
            GetClientsForUserResponse retVal = ((AutoloaderServicesSoap)(this)).GetClientsForUser(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetClientsForUserResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAutoloaderThrottleSettingsResponse AutoloaderServicesSoap.GetAutoloaderThrottleSettings(GetAutoloaderThrottleSettingsRequest request) {
            return base.Channel.GetAutoloaderThrottleSettings(request);
        }
        
        public void GetAutoloaderThrottleSettings(ref ZALDETIASoapHeader ZALDETIASoapHeader, ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled) {
            GetAutoloaderThrottleSettingsRequest inValue = new GetAutoloaderThrottleSettingsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.iMaxSimultaneousConnections = iMaxSimultaneousConnections;
            inValue.sEmail = sEmail;
            inValue.sProfile = sProfile;
            inValue.bIsThrottled = bIsThrottled;
            GetAutoloaderThrottleSettingsResponse retVal = ((AutoloaderServicesSoap)(this)).GetAutoloaderThrottleSettings(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            iMaxSimultaneousConnections = retVal.iMaxSimultaneousConnections;
            sEmail = retVal.sEmail;
            sProfile = retVal.sProfile;
            bIsThrottled = retVal.bIsThrottled;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAutoloaderThrottleClientExceptionsResponse AutoloaderServicesSoap.GetAutoloaderThrottleClientExceptions(GetAutoloaderThrottleClientExceptionsRequest request) {
            return base.Channel.GetAutoloaderThrottleClientExceptions(request);
        }
        
        public bool GetAutoloaderThrottleClientExceptions(ref ZALDETIASoapHeader ZALDETIASoapHeader, string sClientIds) {
            GetAutoloaderThrottleClientExceptionsRequest inValue = new GetAutoloaderThrottleClientExceptionsRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.sClientIds = sClientIds;
            GetAutoloaderThrottleClientExceptionsResponse retVal = ((AutoloaderServicesSoap)(this)).GetAutoloaderThrottleClientExceptions(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetAutoloaderThrottleClientExceptionsResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        InsertOrUpdateAutoloaderThrottleRecordResponse AutoloaderServicesSoap.InsertOrUpdateAutoloaderThrottleRecord(InsertOrUpdateAutoloaderThrottleRecordRequest request) {
            return base.Channel.InsertOrUpdateAutoloaderThrottleRecord(request);
        }
        
        public void InsertOrUpdateAutoloaderThrottleRecord(ref ZALDETIASoapHeader ZALDETIASoapHeader, string sMacAddress, int iProgress) {
            InsertOrUpdateAutoloaderThrottleRecordRequest inValue = new InsertOrUpdateAutoloaderThrottleRecordRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            inValue.sMacAddress = sMacAddress;
            inValue.iProgress = iProgress;
            InsertOrUpdateAutoloaderThrottleRecordResponse retVal = ((AutoloaderServicesSoap)(this)).InsertOrUpdateAutoloaderThrottleRecord(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        GetAutoloaderThrottleRecordCountResponse AutoloaderServicesSoap.GetAutoloaderThrottleRecordCount(GetAutoloaderThrottleRecordCountRequest request) {
            return base.Channel.GetAutoloaderThrottleRecordCount(request);
        }
        
        public int GetAutoloaderThrottleRecordCount(ref ZALDETIASoapHeader ZALDETIASoapHeader) {
            GetAutoloaderThrottleRecordCountRequest inValue = new GetAutoloaderThrottleRecordCountRequest();
            inValue.ZALDETIASoapHeader = ZALDETIASoapHeader;
            GetAutoloaderThrottleRecordCountResponse retVal = ((AutoloaderServicesSoap)(this)).GetAutoloaderThrottleRecordCount(inValue);
            ZALDETIASoapHeader = retVal.ZALDETIASoapHeader;
            return retVal.GetAutoloaderThrottleRecordCountResult;
        }
    }
}

#pragma warning restore 1591
