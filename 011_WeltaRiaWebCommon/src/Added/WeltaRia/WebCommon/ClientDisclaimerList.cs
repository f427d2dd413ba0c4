// ClientDisclaimerList: missing from the first commit; written from its callers (106's GetDisclaimersForUser and AddClientDisclaimers).
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class ClientDisclaimerList : List<ClientDisclaimer>
    {
    }
}
