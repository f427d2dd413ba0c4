using System.CodeDom.Compiler;
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetAllRelatedVersions", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetAllRelatedVersionsRequest
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public int[] RelatedVersions;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public int RootPKVersion;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 2)]
        public Guid ConfiguratorID;

        public GetAllRelatedVersionsRequest()
        {
        }

        public GetAllRelatedVersionsRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int[] RelatedVersions,
            int RootPKVersion, Guid ConfiguratorID)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.RelatedVersions = RelatedVersions;
            this.RootPKVersion = RootPKVersion;
            this.ConfiguratorID = ConfiguratorID;
        }
    }
}
