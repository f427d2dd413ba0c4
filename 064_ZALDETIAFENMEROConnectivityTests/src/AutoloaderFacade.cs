namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader {
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTotalFileChunk2Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetTotalFileChunk2Response {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetTotalFileChunk2Result;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int totalChunk;
        
        public GetTotalFileChunk2Response() {
        }
        
        public GetTotalFileChunk2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetTotalFileChunk2Result, int totalChunk) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetTotalFileChunk2Result = GetTotalFileChunk2Result;
            this.totalChunk = totalChunk;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetServerConfigurators", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetServerConfiguratorsRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string[] data;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid UserID;
        
        public GetServerConfiguratorsRequest() {
        }
        
        public GetServerConfiguratorsRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string[] data, System.Guid UserID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.data = data;
            this.UserID = UserID;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetServerConfiguratorsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetServerConfiguratorsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetServerConfiguratorsResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string[] data;
        
        public GetServerConfiguratorsResponse() {
        }
        
        public GetServerConfiguratorsResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetServerConfiguratorsResult, string[] data) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerConfiguratorsResult = GetServerConfiguratorsResult;
            this.data = data;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetServerConfigurator", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetServerConfiguratorRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string[] data;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid configuratorID;
        
        public GetServerConfiguratorRequest() {
        }
        
        public GetServerConfiguratorRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string[] data, System.Guid configuratorID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.data = data;
            this.configuratorID = configuratorID;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetServerConfiguratorResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetServerConfiguratorResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetServerConfiguratorResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string[] data;
        
        public GetServerConfiguratorResponse() {
        }
        
        public GetServerConfiguratorResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetServerConfiguratorResult, string[] data) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerConfiguratorResult = GetServerConfiguratorResult;
            this.data = data;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAuthenticationTicket", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetAuthenticationTicketRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ticket;
        
        public GetAuthenticationTicketRequest() {
        }
        
        public GetAuthenticationTicketRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string ticket) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.ticket = ticket;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAuthenticationTicketResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetAuthenticationTicketResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetAuthenticationTicketResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ticket;
        
        public GetAuthenticationTicketResponse() {
        }
        
        public GetAuthenticationTicketResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetAuthenticationTicketResult, string ticket) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetAuthenticationTicketResult = GetAuthenticationTicketResult;
            this.ticket = ticket;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetServerManifestForUser", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetServerManifestForUserRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string xmlApplications;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid userID;
        
        public GetServerManifestForUserRequest() {
        }
        
        public GetServerManifestForUserRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string xmlApplications, System.Guid userID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.xmlApplications = xmlApplications;
            this.userID = userID;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetServerManifestForUserResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetServerManifestForUserResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetServerManifestForUserResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string xmlApplications;
        
        public GetServerManifestForUserResponse() {
        }
        
        public GetServerManifestForUserResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetServerManifestForUserResult, string xmlApplications) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerManifestForUserResult = GetServerManifestForUserResult;
            this.xmlApplications = xmlApplications;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetApplicationName", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetApplicationNameRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string applicationName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public System.Guid applicationID;
        
        public GetApplicationNameRequest() {
        }
        
        public GetApplicationNameRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string applicationName, System.Guid applicationID) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.applicationName = applicationName;
            this.applicationID = applicationID;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetApplicationNameResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetApplicationNameResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetApplicationNameResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string applicationName;
        
        public GetApplicationNameResponse() {
        }
        
        public GetApplicationNameResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetApplicationNameResult, string applicationName) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetApplicationNameResult = GetApplicationNameResult;
            this.applicationName = applicationName;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDotNetFrameworkVersion", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetDotNetFrameworkVersionRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public float version;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string basePath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string fileName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public long fileSize;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public int totalChunks;
        
        public GetDotNetFrameworkVersionRequest() {
        }
        
        public GetDotNetFrameworkVersionRequest(ZALDETIASoapHeader ZALDETIASoapHeader, float version, string basePath, string fileName, long fileSize, int totalChunks) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.version = version;
            this.basePath = basePath;
            this.fileName = fileName;
            this.fileSize = fileSize;
            this.totalChunks = totalChunks;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDotNetFrameworkVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetDotNetFrameworkVersionResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetDotNetFrameworkVersionResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public float version;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string basePath;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string fileName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public long fileSize;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public int totalChunks;
        
        public GetDotNetFrameworkVersionResponse() {
        }
        
        public GetDotNetFrameworkVersionResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetDotNetFrameworkVersionResult, float version, string basePath, string fileName, long fileSize, int totalChunks) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetDotNetFrameworkVersionResult = GetDotNetFrameworkVersionResult;
            this.version = version;
            this.basePath = basePath;
            this.fileName = fileName;
            this.fileSize = fileSize;
            this.totalChunks = totalChunks;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetUserPermissionList", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetUserPermissionListRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string userID;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int BatchType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public int UserBatchList;
        
        public GetUserPermissionListRequest() {
        }
        
        public GetUserPermissionListRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string userID, int BatchType, int UserBatchList) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.userID = userID;
            this.BatchType = BatchType;
            this.UserBatchList = UserBatchList;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetUserPermissionListResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetUserPermissionListResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes GetUserPermissionListResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int UserBatchList;
        
        public GetUserPermissionListResponse() {
        }
        
        public GetUserPermissionListResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes GetUserPermissionListResult, int UserBatchList) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetUserPermissionListResult = GetUserPermissionListResult;
            this.UserBatchList = UserBatchList;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckDatabaseUpdate", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckDatabaseUpdateRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ReturnXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ManifestXML;
        
        public CheckDatabaseUpdateRequest() {
        }
        
        public CheckDatabaseUpdateRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string ReturnXML, string ManifestXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.ReturnXML = ReturnXML;
            this.ManifestXML = ManifestXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckDatabaseUpdateResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckDatabaseUpdateResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes CheckDatabaseUpdateResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ReturnXML;
        
        public CheckDatabaseUpdateResponse() {
        }
        
        public CheckDatabaseUpdateResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes CheckDatabaseUpdateResult, string ReturnXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.CheckDatabaseUpdateResult = CheckDatabaseUpdateResult;
            this.ReturnXML = ReturnXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckBrandedDatabaseUpdate", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckBrandedDatabaseUpdateRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ReturnXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ManifestXML;
        
        public CheckBrandedDatabaseUpdateRequest() {
        }
        
        public CheckBrandedDatabaseUpdateRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string ReturnXML, string ManifestXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.ReturnXML = ReturnXML;
            this.ManifestXML = ManifestXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckBrandedDatabaseUpdateResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckBrandedDatabaseUpdateResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes CheckBrandedDatabaseUpdateResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ReturnXML;
        
        public CheckBrandedDatabaseUpdateResponse() {
        }
        
        public CheckBrandedDatabaseUpdateResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes CheckBrandedDatabaseUpdateResult, string ReturnXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.CheckBrandedDatabaseUpdateResult = CheckBrandedDatabaseUpdateResult;
            this.ReturnXML = ReturnXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckSqlToAccessUpdate", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckSqlToAccessUpdateRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ReturnXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ManifestXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public bool IsInternalUser;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public bool IsCachePopulator;
        
        public CheckSqlToAccessUpdateRequest() {
        }
        
        public CheckSqlToAccessUpdateRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string ReturnXML, string ManifestXML, bool IsInternalUser, bool IsCachePopulator) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.ReturnXML = ReturnXML;
            this.ManifestXML = ManifestXML;
            this.IsInternalUser = IsInternalUser;
            this.IsCachePopulator = IsCachePopulator;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckSqlToAccessUpdateResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckSqlToAccessUpdateResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes CheckSqlToAccessUpdateResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ReturnXML;
        
        public CheckSqlToAccessUpdateResponse() {
        }
        
        public CheckSqlToAccessUpdateResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes CheckSqlToAccessUpdateResult, string ReturnXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.CheckSqlToAccessUpdateResult = CheckSqlToAccessUpdateResult;
            this.ReturnXML = ReturnXML;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckSqlToAccessUpdate2", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckSqlToAccessUpdate2Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string ReturnXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ManifestXML;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public bool IsCachePopulator;
        
        public CheckSqlToAccessUpdate2Request() {
        }
        
        public CheckSqlToAccessUpdate2Request(ZALDETIASoapHeader ZALDETIASoapHeader, string ReturnXML, string ManifestXML, bool IsCachePopulator) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.ReturnXML = ReturnXML;
            this.ManifestXML = ManifestXML;
            this.IsCachePopulator = IsCachePopulator;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CheckSqlToAccessUpdate2Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class CheckSqlToAccessUpdate2Response {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ReturnCodes CheckSqlToAccessUpdate2Result;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string ReturnXML;
        
        public CheckSqlToAccessUpdate2Response() {
        }
        
        public CheckSqlToAccessUpdate2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes CheckSqlToAccessUpdate2Result, string ReturnXML) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.CheckSqlToAccessUpdate2Result = CheckSqlToAccessUpdate2Result;
            this.ReturnXML = ReturnXML;
        }
    }
}
