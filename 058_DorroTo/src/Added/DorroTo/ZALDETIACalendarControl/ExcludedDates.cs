// ExcludedDates: missing from the first commit; written from its callers (273's AfterSetShipDateRestrictions
// parameters and the screens' date pickers: a date picker's date limits).
using System;

namespace DorroTo.ZALDETIACalendarControl
{
    public class ExcludedDates
    {
        public DateTime MinDate { get; set; }
        public DateTime MaxDate { get; set; }
    }
}
