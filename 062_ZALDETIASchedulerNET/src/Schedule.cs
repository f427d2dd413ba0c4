/*
 * Plain data holder for a schedule: IDs, a name, a lead time, planned and actual start and
 * completion dates, notes and a status. All are settable with no validation.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class Schedule
    {
        private int m_iScheduleID;
        /// <summary>
        /// Backing field for the MasterScheduleID property.
        /// </summary>
        private int m_iMasterID;
        private string m_sName;
        private int m_iLeadTime;
        private DateTime m_dtStartDate;
        private DateTime m_dtCompleteDate;
        /// <summary>
        /// The actual dates, like the planned ones, stay at DateTime.MinValue until set.
        /// </summary>
        private DateTime m_dtActualStartDate;
        private DateTime m_dtActualCompleteDate;
        private string m_sNotes;
        /// <summary>
        /// Holds the enum's zero value until set.
        /// </summary>
        private ScheduleStatus m_eStatus;

        public Schedule()
        {
        }

        public int ScheduleID
        {
            get { return m_iScheduleID; }
            set { m_iScheduleID = value; }
        }


        public int MasterScheduleID
        {
            get { return m_iMasterID; }
            set { m_iMasterID = value; }
        }


        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }


        public int LeadTime
        {
            get { return m_iLeadTime; }
            set { m_iLeadTime = value; }
        }


        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }


        public DateTime CompleteDate
        {
            get { return m_dtCompleteDate; }
            set { m_dtCompleteDate = value; }
        }


        public DateTime ActualStartDate
        {
            get { return m_dtActualStartDate; }
            set { m_dtActualStartDate = value; }
        }


        public DateTime ActualCompleteDate
        {
            get { return m_dtActualCompleteDate; }
            set { m_dtActualCompleteDate = value; }
        }


        public string Notes
        {
            get { return m_sNotes; }
            set { m_sNotes = value; }
        }

        public ScheduleStatus Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }
        /// <summary>
        /// Returns Name, so converting an unnamed schedule to a string gives null.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
