using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetRequiredDotNetVersionsResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetRequiredDotNetVersionsResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetRequiredDotNetVersionsResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string VersionData;

        public GetRequiredDotNetVersionsResponse()
        {
        }

        public GetRequiredDotNetVersionsResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                                   GetRequiredDotNetVersionsResult,
            string VersionData)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetRequiredDotNetVersionsResult = GetRequiredDotNetVersionsResult;
            this.VersionData = VersionData;
        }
    }
}
