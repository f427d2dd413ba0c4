// ExcludedDates: missing from the first commit; written from its callers (273's AfterSetShipDateRestrictions
// parameters and the screens' date pickers: a date picker's date limits).
using System;
using System.Collections.Generic;

namespace DorroTo.ZALDETIACalendarControl
{
    public class ExcludedDates
    {
        public DateTime MinDate { get; set; }
        public DateTime MaxDate { get; set; }

        // The single dates and the days of the week the picker refuses (123's ship date screens fill them).
        public List<DateTime> ExcludedDayList { get; } = new List<DateTime>();
        // An untyped list: 123 hands it on as the ArrayList FormShipDateExclusionMessages.Initialize takes.
        public System.Collections.ArrayList ExcludedDaysoftheWeek { get; } = new System.Collections.ArrayList();

        public void Add(DateTime day) => ExcludedDayList.Add(day.Date);

        public void Clear()
        {
            ExcludedDayList.Clear();
            ExcludedDaysoftheWeek.Clear();
        }

        public bool IsExcluded(DateTime day) =>
            day.Date < MinDate.Date || (MaxDate > MinDate && day.Date > MaxDate.Date) ||
            ExcludedDaysoftheWeek.Contains(day.DayOfWeek) || ExcludedDayList.Contains(day.Date);
    }
}
