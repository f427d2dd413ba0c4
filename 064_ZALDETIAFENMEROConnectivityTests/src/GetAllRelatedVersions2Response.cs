using System.CodeDom.Compiler;
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetAllRelatedVersions2Response", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetAllRelatedVersions2Response
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes GetAllRelatedVersions2Result;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public Guid[] RelatedVersions;

        public GetAllRelatedVersions2Response()
        {
        }

        public GetAllRelatedVersions2Response(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                            GetAllRelatedVersions2Result,
            Guid[] RelatedVersions)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.GetAllRelatedVersions2Result = GetAllRelatedVersions2Result;
            this.RelatedVersions = RelatedVersions;
        }
    }
}
