namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader {
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetBrandVersionsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetBrandVersionsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetBrandVersionsResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string sBrandVersionsSerial;
        
        public GetBrandVersionsResponse() {
        }
        
        public GetBrandVersionsResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetBrandVersionsResult, string sBrandVersionsSerial) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetBrandVersionsResult = GetBrandVersionsResult;
            this.sBrandVersionsSerial = sBrandVersionsSerial;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentCenterpointDBVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentCenterpointDBVersionResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentCenterpointDBVersionResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int dbVersion;
        
        public GetCurrentCenterpointDBVersionResponse() {
        }
        
        public GetCurrentCenterpointDBVersionResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentCenterpointDBVersionResult, int dbVersion) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetCurrentCenterpointDBVersionResult = GetCurrentCenterpointDBVersionResult;
            this.dbVersion = dbVersion;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetReportingDBVersionAndPKVendors", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetReportingDBVersionAndPKVendorsRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes reportingReturnCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int reportingVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes vendorReturnCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string[] vendorBackendNames;
        
        public GetReportingDBVersionAndPKVendorsRequest() {
        }
        
        public GetReportingDBVersionAndPKVendorsRequest(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes reportingReturnCode, int reportingVersion, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes vendorReturnCode, string[] vendorBackendNames) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.reportingReturnCode = reportingReturnCode;
            this.reportingVersion = reportingVersion;
            this.vendorReturnCode = vendorReturnCode;
            this.vendorBackendNames = vendorBackendNames;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetReportingDBVersionAndPKVendorsResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetReportingDBVersionAndPKVendorsResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes reportingReturnCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int reportingVersion;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes vendorReturnCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public string[] vendorBackendNames;
        
        public GetReportingDBVersionAndPKVendorsResponse() {
        }
        
        public GetReportingDBVersionAndPKVendorsResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes reportingReturnCode, int reportingVersion, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes vendorReturnCode, string[] vendorBackendNames) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.reportingReturnCode = reportingReturnCode;
            this.reportingVersion = reportingVersion;
            this.vendorReturnCode = vendorReturnCode;
            this.vendorBackendNames = vendorBackendNames;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetCurrentReportingDBVersionResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetCurrentReportingDBVersionResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentReportingDBVersionResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int dbVersion;
        
        public GetCurrentReportingDBVersionResponse() {
        }
        
        public GetCurrentReportingDBVersionResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetCurrentReportingDBVersionResult, int dbVersion) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetCurrentReportingDBVersionResult = GetCurrentReportingDBVersionResult;
            this.dbVersion = dbVersion;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetPKSize", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetPKSizeRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int size;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string filename;
        
        public GetPKSizeRequest() {
        }
        
        public GetPKSizeRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int size, string filename) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.size = size;
            this.filename = filename;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetPKSizeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetPKSizeResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetPKSizeResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int size;
        
        public GetPKSizeResponse() {
        }
        
        public GetPKSizeResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetPKSizeResult, int size) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetPKSizeResult = GetPKSizeResult;
            this.size = size;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetFileSize", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetFileSizeRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int size;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string filename;
        
        public GetFileSizeRequest() {
        }
        
        public GetFileSizeRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int size, string filename) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.size = size;
            this.filename = filename;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetFileSizeResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetFileSizeResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetFileSizeResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int size;
        
        public GetFileSizeResponse() {
        }
        
        public GetFileSizeResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetFileSizeResult, int size) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetFileSizeResult = GetFileSizeResult;
            this.size = size;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTotalFileChunk", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetTotalFileChunkRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int totalChunk;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string filename;
        
        public GetTotalFileChunkRequest() {
        }
        
        public GetTotalFileChunkRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int totalChunk, string filename) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.totalChunk = totalChunk;
            this.filename = filename;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTotalFileChunkResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetTotalFileChunkResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetTotalFileChunkResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int totalChunk;
        
        public GetTotalFileChunkResponse() {
        }
        
        public GetTotalFileChunkResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetTotalFileChunkResult, int totalChunk) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetTotalFileChunkResult = GetTotalFileChunkResult;
            this.totalChunk = totalChunk;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="AutoloaderUpdaterGetTotalFileChunk", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class AutoloaderUpdaterGetTotalFileChunkRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int totalChunk;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string filename;
        
        public AutoloaderUpdaterGetTotalFileChunkRequest() {
        }
        
        public AutoloaderUpdaterGetTotalFileChunkRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int totalChunk, string filename) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.totalChunk = totalChunk;
            this.filename = filename;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="AutoloaderUpdaterGetTotalFileChunkResponse", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class AutoloaderUpdaterGetTotalFileChunkResponse {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes AutoloaderUpdaterGetTotalFileChunkResult;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int totalChunk;
        
        public AutoloaderUpdaterGetTotalFileChunkResponse() {
        }
        
        public AutoloaderUpdaterGetTotalFileChunkResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes AutoloaderUpdaterGetTotalFileChunkResult, int totalChunk) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.AutoloaderUpdaterGetTotalFileChunkResult = AutoloaderUpdaterGetTotalFileChunkResult;
            this.totalChunk = totalChunk;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTotalFileChunkForSQLToAccess2", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetTotalFileChunkForSQLToAccess2Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public int totalChunk;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string DatabaseName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public string TableName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public bool InternalUser;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public System.Guid FilterRecord;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public string Version;
        
        public GetTotalFileChunkForSQLToAccess2Request() {
        }
        
        public GetTotalFileChunkForSQLToAccess2Request(ZALDETIASoapHeader ZALDETIASoapHeader, int totalChunk, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, string Version) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.totalChunk = totalChunk;
            this.DatabaseName = DatabaseName;
            this.TableName = TableName;
            this.InternalUser = InternalUser;
            this.FilterRecord = FilterRecord;
            this.Version = Version;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetTotalFileChunkForSQLToAccess2Response", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetTotalFileChunkForSQLToAccess2Response {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetTotalFileChunkForSQLToAccess2Result;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int totalChunk;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public bool Base64;
        
        public GetTotalFileChunkForSQLToAccess2Response() {
        }
        
        public GetTotalFileChunkForSQLToAccess2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ZALDETIA.FENMEROConnectivityTests.sAutoloader.ReturnCodes GetTotalFileChunkForSQLToAccess2Result, int totalChunk, bool Base64) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetTotalFileChunkForSQLToAccess2Result = GetTotalFileChunkForSQLToAccess2Result;
            this.totalChunk = totalChunk;
            this.Base64 = Base64;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetFileChunk", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetFileChunkRequest {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string fileName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public int offset;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public int length;
        
        public GetFileChunkRequest() {
        }
        
        public GetFileChunkRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string fileName, int offset, int length) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.fileName = fileName;
            this.offset = offset;
            this.length = length;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetSqlToAccessFileFileChunkNZip2", WrapperNamespace="http://tempuri.org/", IsWrapped=true)]
    public class GetSqlToAccessFileFileChunkNZip2Request {
        
        [System.ServiceModel.MessageHeaderAttribute(Namespace="http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=0)]
        public string DatabaseName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=1)]
        public string TableName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=2)]
        public bool IsForInternalUser;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=3)]
        public System.Guid FilterRecord;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=4)]
        public string Version;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=5)]
        public int ChunkNumber;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://tempuri.org/", Order=6)]
        public bool Base64;
        
        public GetSqlToAccessFileFileChunkNZip2Request() {
        }
        
        public GetSqlToAccessFileFileChunkNZip2Request(ZALDETIASoapHeader ZALDETIASoapHeader, string DatabaseName, string TableName, bool IsForInternalUser, System.Guid FilterRecord, string Version, int ChunkNumber, bool Base64) {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.DatabaseName = DatabaseName;
            this.TableName = TableName;
            this.IsForInternalUser = IsForInternalUser;
            this.FilterRecord = FilterRecord;
            this.Version = Version;
            this.ChunkNumber = ChunkNumber;
            this.Base64 = Base64;
        }
    }
}
