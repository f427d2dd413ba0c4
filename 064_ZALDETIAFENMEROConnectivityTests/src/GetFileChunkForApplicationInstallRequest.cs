using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "GetFileChunkForApplicationInstall", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class GetFileChunkForApplicationInstallRequest
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public int primaryKey;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public int chunk;

        public GetFileChunkForApplicationInstallRequest()
        {
        }

        public GetFileChunkForApplicationInstallRequest(ZALDETIASoapHeader ZALDETIASoapHeader, int
            primaryKey, int chunk)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.primaryKey = primaryKey;
            this.chunk = chunk;
        }
    }
}
