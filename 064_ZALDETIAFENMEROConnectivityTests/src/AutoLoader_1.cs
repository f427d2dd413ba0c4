namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentConfiguratorPKInformation", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentConfiguratorPKInformationRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public bool UserHasAccessToAllBrands;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public int[] UserBrands;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public System.Guid ConfiguratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public System.Guid UserID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=7)]
        public bool CheckTestPK;
        
        public GetCurrentConfiguratorPKInformationRequest() {
        }
        
        public GetCurrentConfiguratorPKInformationRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int configuratorVersion, string workingPath, int pkVersion, bool UserHasAccessToAllBrands, int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.configuratorVersion = configuratorVersion;
            this.workingPath = workingPath;
            this.pkVersion = pkVersion;
            this.UserHasAccessToAllBrands = UserHasAccessToAllBrands;
            this.UserBrands = UserBrands;
            this.ConfiguratorID = ConfiguratorID;
            this.UserID = UserID;
            this.CheckTestPK = CheckTestPK;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentConfiguratorPKInformationResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentConfiguratorPKInformationResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentConfiguratorPKInformationResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public bool UserHasAccessToAllBrands;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public int[] UserBrands;
        
        public GetCurrentConfiguratorPKInformationResponse() {
        }
        
        public GetCurrentConfiguratorPKInformationResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentConfiguratorPKInformationResult, int configuratorVersion, string workingPath, int pkVersion, bool UserHasAccessToAllBrands, int[] UserBrands) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetCurrentConfiguratorPKInformationResult = GetCurrentConfiguratorPKInformationResult;
            this.configuratorVersion = configuratorVersion;
            this.workingPath = workingPath;
            this.pkVersion = pkVersion;
            this.UserHasAccessToAllBrands = UserHasAccessToAllBrands;
            this.UserBrands = UserBrands;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentConfiguratorVersion", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentConfiguratorVersionRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public System.Guid UserID;
        
        public GetCurrentConfiguratorVersionRequest() {
        }
        
        public GetCurrentConfiguratorVersionRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int configuratorVersion, string workingPath, System.Guid configuratorID, System.Guid UserID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.configuratorVersion = configuratorVersion;
            this.workingPath = workingPath;
            this.configuratorID = configuratorID;
            this.UserID = UserID;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentConfiguratorVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentConfiguratorVersionResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentConfiguratorVersionResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string workingPath;
        
        public GetCurrentConfiguratorVersionResponse() {
        }
        
        public GetCurrentConfiguratorVersionResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentConfiguratorVersionResult, int configuratorVersion, string workingPath) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetCurrentConfiguratorVersionResult = GetCurrentConfiguratorVersionResult;
            this.configuratorVersion = configuratorVersion;
            this.workingPath = workingPath;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentPKVersion", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentPKVersionRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public System.Guid UserID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public bool CheckTestPK;
        
        public GetCurrentPKVersionRequest() {
        }
        
        public GetCurrentPKVersionRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.pkVersion = pkVersion;
            this.configuratorID = configuratorID;
            this.UserID = UserID;
            this.CheckTestPK = CheckTestPK;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentPKVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentPKVersionResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentPKVersionResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int pkVersion;
        
        public GetCurrentPKVersionResponse() {
        }
        
        public GetCurrentPKVersionResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentPKVersionResult, int pkVersion) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetCurrentPKVersionResult = GetCurrentPKVersionResult;
            this.pkVersion = pkVersion;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentPKVersion2", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentPKVersion2Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public System.Guid UserID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public bool CheckTestPK;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public bool CheckServerPK;
        
        public GetCurrentPKVersion2Request() {
        }
        
        public GetCurrentPKVersion2Request(ZALDETIASoapHeader ZALDETIASoapHeader, int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.pkVersion = pkVersion;
            this.configuratorID = configuratorID;
            this.UserID = UserID;
            this.CheckTestPK = CheckTestPK;
            this.CheckServerPK = CheckServerPK;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentPKVersion2Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentPKVersion2Response {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentPKVersion2Result;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int pkVersion;
        
        public GetCurrentPKVersion2Response() {
        }
        
        public GetCurrentPKVersion2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentPKVersion2Result, int pkVersion) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetCurrentPKVersion2Result = GetCurrentPKVersion2Result;
            this.pkVersion = pkVersion;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetPKVersion", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetPKVersionRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public System.Guid versionID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public int LocalDataAccessType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public int PKType;
        
        public GetPKVersionRequest() {
        }
        
        public GetPKVersionRequest(ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid configuratorID, string workingPath, int configuratorVersion, int pkVersion, System.Guid versionID, int LocalDataAccessType, int PKType) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.configuratorID = configuratorID;
            this.workingPath = workingPath;
            this.configuratorVersion = configuratorVersion;
            this.pkVersion = pkVersion;
            this.versionID = versionID;
            this.LocalDataAccessType = LocalDataAccessType;
            this.PKType = PKType;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetPKVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetPKVersionResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetPKVersionResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public int LocalDataAccessType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public int PKType;
        
        public GetPKVersionResponse() {
        }
        
        public GetPKVersionResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetPKVersionResult, System.Guid configuratorID, string workingPath, int configuratorVersion, int pkVersion, int LocalDataAccessType, int PKType) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetPKVersionResult = GetPKVersionResult;
            this.configuratorID = configuratorID;
            this.workingPath = workingPath;
            this.configuratorVersion = configuratorVersion;
            this.pkVersion = pkVersion;
            this.LocalDataAccessType = LocalDataAccessType;
            this.PKType = PKType;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetPKVersion2", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetPKVersion2Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string VersionXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid versionID;
        
        public GetPKVersion2Request() {
        }
        
        public GetPKVersion2Request(ZALDETIASoapHeader ZALDETIASoapHeader, string VersionXML, System.Guid versionID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.VersionXML = VersionXML;
            this.versionID = versionID;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetPKVersion2Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetPKVersion2Response {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetPKVersion2Result;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string VersionXML;
        
        public GetPKVersion2Response() {
        }
        
        public GetPKVersion2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetPKVersion2Result, string VersionXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetPKVersion2Result = GetPKVersion2Result;
            this.VersionXML = VersionXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetVersionID", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetVersionIDRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.Guid versionID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public int LocalDataAccessType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public int PKType;
        
        public GetVersionIDRequest() {
        }
        
        public GetVersionIDRequest(ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid versionID, string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, int LocalDataAccessType, int PKType) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.versionID = versionID;
            this.workingPath = workingPath;
            this.configuratorID = configuratorID;
            this.configuratorVersion = configuratorVersion;
            this.pkVersion = pkVersion;
            this.LocalDataAccessType = LocalDataAccessType;
            this.PKType = PKType;
        }
    }

}
