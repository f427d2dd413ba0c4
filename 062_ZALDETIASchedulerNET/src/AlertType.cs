/*
 * Holds the settings of one alert type as a plain settable record: a numeric ID, a name, a
 * recurrence kind, a start date and a separate start time, an active flag, the last processed
 * time, a stored procedure name and two lists of AlertUser recipients. Every getter returns its
 * backing field and every setter overwrites it, with no validation or derived values.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class AlertType
    {
        #region Constructor
        public AlertType()
        {
        }
        #endregion Constructor

        #region Properties
        public int AlertTypeID
        {
            get { return m_iAlertTypeID; }
            set { m_iAlertTypeID = value; }
        }

        public string AlertName
        {
            get { return m_sAlertName; }
            set { m_sAlertName = value; }
        }

        public AlertRecurrenceType RecurrenceType
        {
            get { return m_eRecurrenceType; }
            set { m_eRecurrenceType = value; }
        }

        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }

        public DateTime StartTime
        {
            get { return m_dtStartTime; }
            set { m_dtStartTime = value; }
        }

        public bool IsActive
        {
            get { return m_IsActive; }
            set { m_IsActive = value; }
        }

        public DateTime LastProcessed
        {
            get { return m_dtLastProcessed; }
            set { m_dtLastProcessed = value; }
        }

        public String StoredProcedure
        {
            get { return m_sStoredProcedure; }
            set { m_sStoredProcedure = value; }
        }

        public List<AlertUser> SystemUsers
        {
            get { return m_alSystemUsers; }
            set { m_alSystemUsers = value; }
        }

        public List<AlertUser> AlertSpecificUsers
        {
            get { return m_alAlertSpecificUsers; }
            set { m_alAlertSpecificUsers = value; }
        }
        #endregion Properties

        #region Private Variables
        private int m_iAlertTypeID;
        private String m_sAlertName = "";
        /// <summary>
        /// Daily is the recurrence a new instance reports until a caller assigns another
        /// AlertRecurrenceType value.
        /// </summary>
        private AlertRecurrenceType m_eRecurrenceType = AlertRecurrenceType.Daily;
        /// <summary>
        /// StartDate, StartTime and LastProcessed read as DateTime.MinValue until assigned, so an
        /// explicit MinValue cannot be told apart from never set.
        /// </summary>
        private DateTime m_dtStartDate = DateTime.MinValue;
        private DateTime m_dtStartTime = DateTime.MinValue;
        private bool m_IsActive = true;
        private DateTime m_dtLastProcessed = DateTime.MinValue;
        private String m_sStoredProcedure = "";
        /// <summary>
        /// Both recipient lists start empty rather than null, so callers can add to them at once;
        /// the setters still accept null and replace the list object outright.
        /// </summary>
        private List<AlertUser> m_alSystemUsers = new List<AlertUser>();
        private List<AlertUser> m_alAlertSpecificUsers = new List<AlertUser>();
        #endregion Private Variables
    }
}
