using System.CodeDom.Compiler;
using System.ServiceModel;
using System.Diagnostics;
using System.ComponentModel;

namespace ZALDETIA.FENMEROConnectivityTests.sAutoloader
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0"), DebuggerStepThrough,
     EditorBrowsable(EditorBrowsableState.Advanced)]
    [MessageContract(WrapperName = "DownloadListOfApplicationInstallsResponse", WrapperNamespace =
        "http://tempuri.org/", IsWrapped = true)]
    public class DownloadListOfApplicationInstallsResponse
    {
        [MessageHeader(Namespace = "http://tempuri.org/")]
        public ZALDETIASoapHeader ZALDETIASoapHeader;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 0)]
        public ReturnCodes DownloadListOfApplicationInstallsResult;
        [MessageBodyMember(Namespace = "http://tempuri.org/", Order = 1)]
        public string installs;

        public DownloadListOfApplicationInstallsResponse()
        {
        }

        public DownloadListOfApplicationInstallsResponse(ZALDETIASoapHeader ZALDETIASoapHeader, ReturnCodes
                                                                                           DownloadListOfApplicationInstallsResult,
            string installs)
        {
            this.ZALDETIASoapHeader = ZALDETIASoapHeader;
            this.DownloadListOfApplicationInstallsResult = DownloadListOfApplicationInstallsResult;
            this.installs = installs;
        }
    }
}
