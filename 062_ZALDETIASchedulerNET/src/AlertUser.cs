/*
 * Carries one alert recipient: an integer user ID, first and last name, an email address and an
 * IsChecked flag, each a plain field behind a get/set pair with no checks.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class AlertUser
    {
        #region Constructor

        public AlertUser()
        {
        }
        #endregion Constructor

        #region Properties

        public int UserID
        {
            get { return m_gUserID; }
            set { m_gUserID = value; }
        }


        public String FirstName
        {
            get { return m_sFirstName; }
            set { m_sFirstName = value; }
        }


        public String LastName
        {
            get { return m_sLastName; }
            set { m_sLastName = value; }
        }

        public String Email
        {
            get { return m_sEmail; }
            set { m_sEmail = value; }
        }

        public bool IsChecked
        {
            get { return m_IsChecked; }
            set { m_IsChecked = value; }
        }

        #endregion Properties

        #region Private Variables
        /// <summary>
        /// The name and email fields start as empty strings and IsChecked as false, so a fresh
        /// AlertUser returns no null strings until a caller assigns one.
        /// </summary>
        private int m_gUserID;
        private string m_sFirstName = "";
        private string m_sLastName = "";
        private string m_sEmail = "";
        private bool m_IsChecked;

        #endregion Private Variables
    }
}
