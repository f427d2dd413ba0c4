using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetAllRelatedVersionsResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetAllRelatedVersionsResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetAllRelatedVersionsResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public int[] RelatedVersions;

        public GetAllRelatedVersionsResponse()
        {
        }

        public GetAllRelatedVersionsResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                           GetAllRelatedVersionsResult,
            int[] RelatedVersions)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetAllRelatedVersionsResult = GetAllRelatedVersionsResult;
            this.RelatedVersions = RelatedVersions;
        }
    }
}
