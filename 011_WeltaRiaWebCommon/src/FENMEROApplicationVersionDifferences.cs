// FENMEROApplicationVersionDifferences, used by 005's NewApplicationVersionThread and 009: the applications whose
// version on the server differs from the one held here, with the server's version.
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class FENMEROApplicationVersionDifferences : List<FENMEROApplicationVersion>
    {
    }
}
