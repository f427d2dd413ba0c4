// The report links of a schedule grouped by link type (used by 135's release screens, which walk the groups of
// LinkToReportListGroup in ParentMasterSchedule.cs).
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class LinkToReportListGroupList : List<LinkToReportListGroup>
    {
    }
}
