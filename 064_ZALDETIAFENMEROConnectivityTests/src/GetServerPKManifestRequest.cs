using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerPKManifest", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerPKManifestRequest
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

        public GetServerPKManifestRequest()
        {
        }

        public GetServerPKManifestRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string serverPKManifest,
            int configuratorVersion, string configuratorID, int pkVersion)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.serverPKManifest = serverPKManifest;
            this.configuratorVersion = configuratorVersion;
            this.configuratorID = configuratorID;
            this.pkVersion = pkVersion;
        }
    }
}
