// ExcludedDates: missing from the first commit; written from its callers (106 and 121: one row of the ExcludedDates
// table, a day the scheduling leaves out).
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ExcludedDates
    {
        public int ID { get; set; }
        public DateTime ExcludedDay { get; set; }
    }
}
