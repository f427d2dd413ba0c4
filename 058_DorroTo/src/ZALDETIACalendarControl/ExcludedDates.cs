// ExcludedDates: a date picker's date limits (used by 273's AfterSetShipDateRestrictions parameters and the
// screens' date pickers).
using System;
using System.Collections.Generic;

namespace DorroTo.ZALDETIACalendarControl
{
    public class ExcludedDates
    {
        public DateTime MinDate { get; set; }
        public DateTime MaxDate { get; set; }

        // The single dates and the days of the week the picker refuses (123's ship date screens fill them, or set
        // them to lists of their own: untyped lists, as 123 keeps its cached excluded dates in one).
        public System.Collections.ArrayList ExcludedDayList { get; set; } = new System.Collections.ArrayList();
        // An untyped list: 123 hands it on as the ArrayList FormShipDateExclusionMessages.Initialize takes.
        public System.Collections.ArrayList ExcludedDaysoftheWeek { get; set; } = new System.Collections.ArrayList();

        public void Add(DateTime day) => ExcludedDayList.Add(day.Date);

        public void Clear()
        {
            ExcludedDayList.Clear();
            ExcludedDaysoftheWeek.Clear();
        }

        // Whether the day is one of the excluded dates or falls on an excluded day of the week (the date limits aside).
        public bool InExcludedDay(DateTime day) =>
            ExcludedDaysoftheWeek.Contains(day.DayOfWeek) || ExcludedDayList.Contains(day.Date);

        public bool IsExcluded(DateTime day) =>
            day.Date < MinDate.Date || (MaxDate > MinDate && day.Date > MaxDate.Date) ||
            ExcludedDaysoftheWeek.Contains(day.DayOfWeek) || ExcludedDayList.Contains(day.Date);
    }
}
