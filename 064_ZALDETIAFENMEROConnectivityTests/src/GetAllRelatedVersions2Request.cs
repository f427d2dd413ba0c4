using System.CodeDom.Compiler;
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetAllRelatedVersions2", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetAllRelatedVersions2Request
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public Guid[] RelatedVersions;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public Guid[] VersionsToCheck;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 2)]
        public Guid ConfiguratorID;

        public GetAllRelatedVersions2Request()
        {
        }

        public GetAllRelatedVersions2Request(ZALDETIASoapHeader ZALDETIASoapHeader, Guid[] RelatedVersions,
            Guid[] VersionsToCheck, Guid ConfiguratorID)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.RelatedVersions = RelatedVersions;
            this.VersionsToCheck = VersionsToCheck;
            this.ConfiguratorID = ConfiguratorID;
        }
    }
}
