using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerZippedManifest", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerZippedManifestRequest
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public string serverManifest;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string fileName;

        public GetServerZippedManifestRequest()
        {
        }

        public GetServerZippedManifestRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string serverManifest,
            string fileName)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.serverManifest = serverManifest;
            this.fileName = fileName;
        }
    }
}
