using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetAllRelatedVersions3Response", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetAllRelatedVersions3Response
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetAllRelatedVersions3Result;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string RelatedVersions;

        public GetAllRelatedVersions3Response()
        {
        }

        public GetAllRelatedVersions3Response(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                               GetAllRelatedVersions3Result,
            string RelatedVersions)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetAllRelatedVersions3Result = GetAllRelatedVersions3Result;
            this.RelatedVersions = RelatedVersions;
        }
    }
}
