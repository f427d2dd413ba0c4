using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerZippedManifestResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerZippedManifestResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetServerZippedManifestResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string serverManifest;

        public GetServerZippedManifestResponse()
        {
        }

        public GetServerZippedManifestResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                              GetServerZippedManifestResult,
            string serverManifest)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerZippedManifestResult = GetServerZippedManifestResult;
            this.serverManifest = serverManifest;
        }
    }
}
