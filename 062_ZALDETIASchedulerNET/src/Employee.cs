/*
 * Holds an employee's ID, badge and first and last names, with a read-only full name that joins
 * the two names.
 */
using System.Data.SqlClient;

namespace ZALDETIA.SchedulerNET
{
    public class Employee
    {
        #region Private Variables
        private int    m_EmployeeID            = 0;
        private string m_FirstName             = string.Empty;
        private string m_LastName              = string.Empty;
        private string m_Badge                 = string.Empty;
        #endregion

        #region Accessors

        public int EmployeeID
        {
            get { return m_EmployeeID; }
            set { m_EmployeeID = value; }
        }

        public string Badge
        {
            get
            {
                return m_Badge;
            }
            set
            {
                m_Badge = value;
            }
        }

        public string FirstName
        {
            get
            {
                return m_FirstName;
            }
            set
            {
                m_FirstName = value;
            }
        }

        public string LastName
        {
            get
            {
                return m_LastName;
            }
            set
            {
                m_LastName = value;
            }
        }

        /// <summary>
        /// Joins the fields with one space, so with both names empty the result is a single space;
        /// a null name assigned through a property is treated as empty by the concatenation.
        /// </summary>
        public string Name
        {
            get
            {
                return m_FirstName + " " + m_LastName;
            }
        }
        #endregion

        /// <summary>
        /// Gives the same text as Name but builds it through the properties instead of the fields,
        /// so first name "A" and last name "B" give "A B".
        /// </summary>
        public override string ToString()
        {
            return FirstName + " " + LastName;
        }
    }
}
