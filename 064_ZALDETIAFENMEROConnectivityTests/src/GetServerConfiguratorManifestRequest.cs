using System.CodeDom.Compiler;
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerConfiguratorManifest", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerConfiguratorManifestRequest
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public string manifest;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string configuratorPath;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 2)]
        public Guid configuratorVersionID;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 3)]
        public string configuratorID;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 4)]
        public int configuratorVersion;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 5)]
        public int pkVersion;

        public GetServerConfiguratorManifestRequest()
        {
        }

        public GetServerConfiguratorManifestRequest(ZALDETIASoapHeader ZALDETIASoapHeader, string manifest,
            string configuratorPath, System.Guid configuratorVersionID, string configuratorID,
            int configuratorVersion, int pkVersion)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.manifest = manifest;
            this.configuratorPath = configuratorPath;
            this.configuratorVersionID = configuratorVersionID;
            this.configuratorID = configuratorID;
            this.configuratorVersion = configuratorVersion;
            this.pkVersion = pkVersion;
        }
    }
}
