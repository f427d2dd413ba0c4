// ReportAssociation: missing from the first commit; written from its caller (106 sets a report's HasClientAssociations).
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ReportAssociation
    {
        public Guid ReportID { get; set; }
        public bool HasAssoications { get; set; }
    }
}
