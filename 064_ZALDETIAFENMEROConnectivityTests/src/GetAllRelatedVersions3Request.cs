using System.CodeDom.Compiler;
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetAllRelatedVersions3", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetAllRelatedVersions3Request
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public string RelatedVersions;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public int[] PKVersions;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 2)]
        public Guid ConfiguratorID;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 3)]
        public bool RetrieveVersionIDs;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 4)]
        public int[] BrandsToCheck;

        public GetAllRelatedVersions3Request()
        {
        }

        public GetAllRelatedVersions3Request(ZALDETIASoapHeader ZALDETIASoapHeader, string RelatedVersions,
            int[] PKVersions, Guid ConfiguratorID, bool RetrieveVersionIDs, int[] BrandsToCheck)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.RelatedVersions = RelatedVersions;
            this.PKVersions = PKVersions;
            this.ConfiguratorID = ConfiguratorID;
            this.RetrieveVersionIDs = RetrieveVersionIDs;
            this.BrandsToCheck = BrandsToCheck;
        }
    }
}
