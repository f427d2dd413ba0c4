namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetVersionIDResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetVersionIDResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetVersionIDResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid versionID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string workingPath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public int LocalDataAccessType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public int PKType;
        
        public GetVersionIDResponse() {
        }
        
        public GetVersionIDResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetVersionIDResult, System.Guid versionID, string workingPath, int LocalDataAccessType, int PKType) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetVersionIDResult = GetVersionIDResult;
            this.versionID = versionID;
            this.workingPath = workingPath;
            this.LocalDataAccessType = LocalDataAccessType;
            this.PKType = PKType;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetVersionID2", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetVersionID2Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public System.Guid configuratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int configuratorVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public int pkVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string VersionXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string PKDLLListXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string PKDLLVersionsXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public string PKDependenciesXML;
        
        public GetVersionID2Request() {
        }
        
        public GetVersionID2Request(ZALDETIASoapHeader ZALDETIASoapHeader, System.Guid configuratorID, int configuratorVersion, int pkVersion, string VersionXML, string PKDLLListXML, string PKDLLVersionsXML, string PKDependenciesXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.configuratorID = configuratorID;
            this.configuratorVersion = configuratorVersion;
            this.pkVersion = pkVersion;
            this.VersionXML = VersionXML;
            this.PKDLLListXML = PKDLLListXML;
            this.PKDLLVersionsXML = PKDLLVersionsXML;
            this.PKDependenciesXML = PKDependenciesXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetVersionID2Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetVersionID2Response {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetVersionID2Result;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string VersionXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string PKDLLListXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string PKDLLVersionsXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string PKDependenciesXML;
        
        public GetVersionID2Response() {
        }
        
        public GetVersionID2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetVersionID2Result, string VersionXML, string PKDLLListXML, string PKDLLVersionsXML, string PKDependenciesXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetVersionID2Result = GetVersionID2Result;
            this.VersionXML = VersionXML;
            this.PKDLLListXML = PKDLLListXML;
            this.PKDLLVersionsXML = PKDLLVersionsXML;
            this.PKDependenciesXML = PKDependenciesXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetBrandVersions", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetBrandVersionsRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string sBrandVersionsSerial;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid gConfiguratorID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public int iPKVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public System.Guid gUserID;
        
        public GetBrandVersionsRequest() {
        }
        
        public GetBrandVersionsRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string sBrandVersionsSerial, System.Guid gConfiguratorID, int iPKVersion, System.Guid gUserID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.sBrandVersionsSerial = sBrandVersionsSerial;
            this.gConfiguratorID = gConfiguratorID;
            this.iPKVersion = iPKVersion;
            this.gUserID = gUserID;
        }
    }
}
