using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerManifestResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerManifestResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetServerManifestResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string serverManifest;

        public GetServerManifestResponse()
        {
        }

        public GetServerManifestResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                       GetServerManifestResult,
            string serverManifest)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerManifestResult = GetServerManifestResult;
            this.serverManifest = serverManifest;
        }
    }
}
