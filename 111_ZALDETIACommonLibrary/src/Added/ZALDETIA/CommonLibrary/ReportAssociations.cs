// ReportAssociations: missing from the first commit; written from its callers (106's UpdateReportAssociationSetting).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ReportAssociations : List<ReportAssociation>
    {
    }
}
