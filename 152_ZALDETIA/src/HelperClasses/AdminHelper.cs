/*
 * Validates a client's list of discount effective dates and returns the first error message, or
 * null when the list is null or passes every check. It checks each entry's own start and end first
 * and gives an open end (DateTime.MinValue) the value DateTime.MaxValue. Only after that does it
 * compare every pair of entries for overlap, so the caller's objects are changed even when a later
 * check fails.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ResourceSchedulingClassLibrary;
using ZALDETIA.HelperClasses.Resources;

namespace ZALDETIA.HelperClasses;

public static class AdminHelper
{
    #region Client Effective Dates
    public static string ValidateClientDiscountEffectiveDates(ClientDiscountEffectiveDateList effectiveDates)
    {
        if (effectiveDates != null)
        {
            //Fill in empty sides
            foreach (var ed in effectiveDates)
            {
                // A MinValue or MaxValue start counts as missing. The start/end comparison is
                // skipped for open ends, because any start is later than MinValue and would be
                // rejected.
                if (ed.StartDate == System.DateTime.MinValue || ed.StartDate == System.DateTime.MaxValue)
                    return Strings.AllEffectiveDatesMustHaveAStartDateProvided;
                else if (ed.EndDate != System.DateTime.MinValue && ed.EndDate != System.DateTime.MaxValue && ed.StartDate > ed.EndDate)
                    return Strings.AnEndDateCannotBeBeforeItsStartDate;
                else if (ed.EndDate == System.DateTime.MinValue)
                    ed.EndDate = System.DateTime.MaxValue;
            }

            //Now cross check for date overlaps - Can't have overlaps because of the way the order tie in works
            for (int i = 0; i < effectiveDates.Count; i++)
            {
                ClientDiscountEffectiveDate effDate1 = effectiveDates[i];
                System.DateTime start1 = effDate1.StartDate;
                System.DateTime end1 = effDate1.EndDate;

                for (int j = i + 1; j < effectiveDates.Count; j++)
                {
                    ClientDiscountEffectiveDate effDate2 = effectiveDates[j];
                    System.DateTime start2 = effDate2.StartDate;
                    System.DateTime end2 = effDate2.EndDate;

                    // The bounds are inclusive, so ranges that share a single day still overlap.
                    // For example, 1–10 Jan and 10–20 Jan: 10 Jan < 10 Jan is false both ways, so
                    // the overlap message is returned. An open end stored as MaxValue overlaps
                    // every later-starting range.
                    if (!(end1 < start2 || end2 < start1))
                        return Strings.TheDateRangesOverlap;
                }
            }

            //Good to go
        }
        return null;
    }
    #endregion
}
