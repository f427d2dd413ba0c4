/*
 * Turns the exclusion-date form's input into add and delete calls on the application object's
 * remote data access. It uses the injected ExcludedDatesList to find dates that are already
 * excluded. AppObject and ExcludedDatesList must both be set before any method runs, because every
 * method reads them. AddClickEvent handles either a single date or a weekday-filtered range; the
 * range path goes through ApplyDateRangeSelection. Both paths check GetExclusionDateID first, so
 * an excluded date is not added again and a date that is not excluded is not deleted.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.AdministrativeUI
{
    class BusinessLogic_FormExclusionDates
    {
        #region Private Member Variables

        /// <summary>
        /// Supplies RemoteDataAccessSQL, through which each add and delete is sent.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

        /// <summary>
        /// Only read, by GetExclusionDateID; this class never changes it.
        /// </summary>
        private ZALDETIA.CommonLibrary.ExcludedDatesList m_oExclusionDatesList;

        #endregion

        #region Constructors



        #endregion

        #region Properties

        /// <summary>
        /// Property to set the Application Object
        /// </summary>
        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject { set { this.m_oAppObject = value; } }

        public ZALDETIA.CommonLibrary.ExcludedDatesList ExcludedDatesList { set { this.m_oExclusionDatesList = value; } }

        #endregion

        #region Methods

        /// <summary>
        /// Method to get the ExclusionDateID of an excluded date.
        /// </summary>
        /// <param name="ExclusionDate">The date which is excluded.</param>
        /// <returns>The ExclusionDateID (-1, if date is not found.)</returns>
        public int GetExclusionDateID(DateTime ExclusionDate)
        {
            // Linear scan where the first entry whose ExcludedDay equals the date wins, so
            // duplicates return the earliest one's ID. DateTime equality compares the time of day
            // too, so 5 March at 00:00 does not match 5 March at 09:30.
            foreach (ZALDETIA.CommonLibrary.ExcludedDates ed in m_oExclusionDatesList)
            {
                if (ed.ExcludedDay == ExclusionDate) { return ed.ID; }
            }
            // -1 is the not-found value that both callers test for.
            return -1;
        }

        /// <summary>
        /// Method to apply the date range selection (how to retrieve input)
        /// </summary>
        /// <param name="StartDate">StartData</param>
        /// <param name="EndDate">EndDate</param>
        /// <param name="DaysOfTheWeek">List of Days of the week.</param>
        /// <param name="ExcludeChecked">Boolean, if Exclude is Checked, else the Unexcluded is checked.</param>
        public void ApplyDateRangeSelection(DateTime StartDate, DateTime EndDate, List<string> DaysOfTheWeek, bool ExcludeChecked)
        {
            // Only a strictly increasing range is walked; equal or reversed start and end dates
            // change nothing.
            if (StartDate < EndDate)
            {
                // Both ends are inclusive, and each one-day step keeps the start date's time of
                // day.
                for (DateTime iterationDate = StartDate; iterationDate <= EndDate; iterationDate = iterationDate.AddDays(1))
                {
                    // DayOfWeek.ToString gives English names such as "Monday", which match the
                    // strings AddClickEvent puts in the list. Example: Monday the 1st to Sunday
                    // the 7th with Monday and Friday selected processes only the 1st and the 5th.
                    if (DaysOfTheWeek.Contains(iterationDate.DayOfWeek.ToString()))
                    {
                        if (ExcludeChecked)
                        {
                            // Skips dates already in the list so the same day is not added twice.
                            if (GetExclusionDateID(iterationDate) == -1)
                            {
                                m_oAppObject.RemoteDataAccessSQL.AddExclusionDate(iterationDate, -1);
                            }
                        }
                        else
                        {
                            int iExcludeDateID = GetExclusionDateID(iterationDate);
                            // A date not in the list has nothing to delete.
                            if (iExcludeDateID != -1)
                            {
                                m_oAppObject.RemoteDataAccessSQL.DeleteExclusionDate(iExcludeDateID);
                            }

                        }
                    }
                }
            }
        }
       
        public void AddClickEvent(int DateTypeSelectedIndex, DateTime DateFrom, DateTime DateTo, Boolean ExcludeChecked, Boolean SundayChecked, Boolean MondayChecked, Boolean TuesdayChecked, Boolean WednesdayChecked, Boolean ThursdayChecked, Boolean FridayChecked, Boolean SaturdayChecked)
        {
            // DateTime.MinValue is only an initial value; the branch that runs overwrites it.
            DateTime DateExcluded = DateTime.MinValue;
            
            DateTime StartDate = DateTime.MinValue;
            DateTime EndDate = DateTime.MinValue;
            List<string> SelectedDays = new List<string>();
            Boolean AllWeekdaysFalse = false;
            // Index 0 treats DateFrom as a single date and ignores DateTo and the weekday flags;
            // any other index applies the range.
            if (DateTypeSelectedIndex == 0)
            {
                DateExcluded = DateFrom;
                if (ExcludeChecked)
                {
                    if (GetExclusionDateID(DateExcluded) == -1)
                    {
                        m_oAppObject.RemoteDataAccessSQL.AddExclusionDate(DateExcluded, -1);
                    }
                }
                else
                {
                    int iExcludeDateID = GetExclusionDateID(DateExcluded);
                    if (iExcludeDateID != -1)
                    {
                        m_oAppObject.RemoteDataAccessSQL.DeleteExclusionDate(iExcludeDateID);
                    }
                }

            }
            else
            {
                StartDate = DateFrom;
                EndDate = DateTo;
                // AllWeekdaysFalse becomes true as soon as any day is checked.
                if (SundayChecked) { SelectedDays.Add("Sunday"); AllWeekdaysFalse = true; }
                if (MondayChecked) { SelectedDays.Add("Monday"); AllWeekdaysFalse = true; }
                if (TuesdayChecked) { SelectedDays.Add("Tuesday"); AllWeekdaysFalse = true; }
                if (WednesdayChecked) { SelectedDays.Add("Wednesday"); AllWeekdaysFalse = true; }
                if (ThursdayChecked) { SelectedDays.Add("Thursday"); AllWeekdaysFalse = true; }
                if (FridayChecked) { SelectedDays.Add("Friday"); AllWeekdaysFalse = true; }
                if (SaturdayChecked) { SelectedDays.Add("Saturday"); AllWeekdaysFalse = true; }
                // With no day checked, all seven names are added, so every date in the range is
                // processed.
                if (!AllWeekdaysFalse) { SelectedDays.Add("Sunday"); SelectedDays.Add("Monday"); SelectedDays.Add("Tuesday"); SelectedDays.Add("Wednesday"); SelectedDays.Add("Thursday"); SelectedDays.Add("Friday"); SelectedDays.Add("Saturday"); }

                ApplyDateRangeSelection(StartDate, EndDate, SelectedDays, ExcludeChecked);
            }

        }

        #endregion
    }

}
