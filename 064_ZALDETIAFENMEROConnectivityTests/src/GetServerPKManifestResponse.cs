using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerPKManifestResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerPKManifestResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetServerPKManifestResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string serverPKManifest;

        public GetServerPKManifestResponse()
        {
        }

        public GetServerPKManifestResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                         GetServerPKManifestResult,
            string serverPKManifest)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerPKManifestResult = GetServerPKManifestResult;
            this.serverPKManifest = serverPKManifest;
        }
    }
}
