using System.CodeDom.Compiler;
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetServerConfiguratorManifestResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetServerConfiguratorManifestResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetServerConfiguratorManifestResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string manifest;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 2)]
        public string configuratorPath;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 3)]
        public System.Guid configuratorVersionID;

        public GetServerConfiguratorManifestResponse()
        {
        }

        public GetServerConfiguratorManifestResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                                   GetServerConfiguratorManifestResult,
            string manifest, string configuratorPath, System.Guid configuratorVersionID)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetServerConfiguratorManifestResult = GetServerConfiguratorManifestResult;
            this.manifest = manifest;
            this.configuratorPath = configuratorPath;
            this.configuratorVersionID = configuratorVersionID;
        }
    }
}
