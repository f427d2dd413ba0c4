using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// For those times when you just need to point to LeadTimes and PurchasingLeadTimes.
    /// </summary>
    public class LeadTimeObjectSimple : ILeadTimeObject
    {
        /// <summary>
        /// ILeadTimeObject lead in days.
        /// </summary>
        public int LeadTime { get; set; }

        /// <summary>
        /// ILeadTimeObject purchase lead in days.
        /// </summary>
        public int PurchasingLeadTime { get; set; }
    }

    /// <summary>
    /// Shared code for working with pieces that have LeadTimes and PurchasingLeadTimes.
    /// </summary>
    public static class LeadTimeStatic
    {
        /// <summary>
        /// The default value to use when we don't have a real lead time.
        /// </summary>
        public static int LEAD_TIME_NOT_CALCULATED = -1;

        /// <summary>
        /// Writes a database value into an int.
        /// </summary>
        /// <param name="LeadTimeDBValue"></param>
        /// <returns></returns>
        public static int GetLeadTimeFromDatabaseValue(object LeadTimeDBValue)
        {
            // LEAD_TIME_NOT_CALCULATED (-1) marks a missing lead time throughout this class; every
            // comparison below treats anything at or below it as absent.
            int iLeadTime;
            if (LeadTimeDBValue == null || LeadTimeDBValue == DBNull.Value)
                iLeadTime = LEAD_TIME_NOT_CALCULATED;
            else
            {
                // Convert.ToInt32 throws on non-numeric values; values below -1, such as -5, are
                // clamped to -1.
                iLeadTime = Convert.ToInt32(LeadTimeDBValue);
                if (iLeadTime < LEAD_TIME_NOT_CALCULATED)
                    iLeadTime = LEAD_TIME_NOT_CALCULATED;
            }
            return iLeadTime;
        }

        /// <summary>
        /// Writes a lead time integer into a nullable integer, using the default LEAD_TIME_NOT_CALCULATED to write a null.
        /// </summary>
        /// <param name="LeadTime"></param>
        /// <returns></returns>
        public static int? ConvertLeadTimeToNullableInt(int LeadTime)
        {
            // Both -1 and anything lower map to null, so a database write never stores a negative
            // lead time.
            if (LeadTime <= LEAD_TIME_NOT_CALCULATED)
                return null;
            else
                return LeadTime;
        }

        /// <summary>
        /// Gets the lead time based upon the lead time and purchasing lead time.
        /// </summary>
        /// <param name="LeadTime">If there is a lead time that was calculated previously.</param>
        /// <param name="PurchasingLeadTime">The length of the purchasing lead time in days</param>
        /// <returns></returns>
        public static int GetEffectiveLeadTime(int LeadTime, int PurchasingLeadTime)
        {
            int LongestLeadTime;
            // Both known: the stages are sequential, so they add, e.g. LeadTime 10 and
            // PurchasingLeadTime 5 give 15. A zero counts as known.
            if (PurchasingLeadTime > LEAD_TIME_NOT_CALCULATED && LeadTime > LEAD_TIME_NOT_CALCULATED)
                LongestLeadTime = PurchasingLeadTime + LeadTime;
            else if (LeadTime > LEAD_TIME_NOT_CALCULATED)
                LongestLeadTime = LeadTime;
            else if (PurchasingLeadTime > LEAD_TIME_NOT_CALCULATED)
                LongestLeadTime = PurchasingLeadTime;
            else
                LongestLeadTime = LEAD_TIME_NOT_CALCULATED;

            return LongestLeadTime;
        }

        /// <summary>
        /// Gets the lead time based upon an interface.
        /// </summary>
        /// <param name="leadTimeObject">System.Data.DataRow, DataRowView, and others all can use this interface.</param>
        /// <returns></returns>
        public static int GetEffectiveLeadTime(ILeadTimeObject leadTimeObject)
        {
            return GetEffectiveLeadTime(leadTimeObject.LeadTime, leadTimeObject.PurchasingLeadTime);
        }

        /// <summary>
        /// Given a list off pieces with lead times and purchasing lead times, determine which is LongestLeadTime.
        /// </summary>
        /// <param name="Values">Any list that works with enumerators.</param>
        /// <returns></returns>
        public static int GetLongestLeadTime(IEnumerable<ILeadTimeObject> Values)
        {
            // Starting at -1 means an empty sequence, or one where nothing is known, returns -1.
            int LongestLeadTime = LEAD_TIME_NOT_CALCULATED;
            foreach (ILeadTimeObject leadTimeObject in Values)
            {
                var EffectiveLeadTime = GetEffectiveLeadTime(leadTimeObject);
                // Compares effective (summed) values, so the winner is the item with the largest
                // combined time, not the largest single field.
                if (LongestLeadTime < EffectiveLeadTime)
                    LongestLeadTime = EffectiveLeadTime;
            }
            return LongestLeadTime;
        }
    }
}
