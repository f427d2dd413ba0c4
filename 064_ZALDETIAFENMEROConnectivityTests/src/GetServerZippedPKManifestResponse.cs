using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerZippedPKManifestResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerZippedPKManifestResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetServerZippedPKManifestResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string serverPKManifest;

        public GetServerZippedPKManifestResponse()
        {
        }

        public GetServerZippedPKManifestResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                               GetServerZippedPKManifestResult,
            string serverPKManifest)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerZippedPKManifestResult = GetServerZippedPKManifestResult;
            this.serverPKManifest = serverPKManifest;
        }
    }
}
