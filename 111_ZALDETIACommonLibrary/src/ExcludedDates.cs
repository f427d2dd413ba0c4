// ExcludedDates: one row of the ExcludedDates table, a day the scheduling leaves out (used by 106 and 121).
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ExcludedDates
    {
        public int ID { get; set; }
        public DateTime ExcludedDay { get; set; }
    }
}
