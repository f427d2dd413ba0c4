// ReportAssociation, used by 106 when it sets a report's HasClientAssociations.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ReportAssociation
    {
        public Guid ReportID { get; set; }
        public bool HasAssoications { get; set; }
    }
}
