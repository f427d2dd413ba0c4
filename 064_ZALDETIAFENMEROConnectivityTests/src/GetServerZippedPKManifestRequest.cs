using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerZippedPKManifest", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerZippedPKManifestRequest
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public string serverPKManifest;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public int configuratorVersion;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 2)]
        public string configuratorID;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 3)]
        public int pkVersion;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 4)]
        public string sBrand;

        public GetServerZippedPKManifestRequest()
        {
        }

        public GetServerZippedPKManifestRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string
            serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string
            sBrand)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.serverPKManifest = serverPKManifest;
            this.configuratorVersion = configuratorVersion;
            this.configuratorID = configuratorID;
            this.pkVersion = pkVersion;
            this.sBrand = sBrand;
        }
    }
}
