/*
 * Holds a resource's ID, name and hourly rate as a double, starting at 0, an empty name and 0.
 */
using System.Data.SqlClient;

namespace ZALDETIA.SchedulerNET
{
    public class Resource
    {
        #region Members
        private int myID;
        private string myName;
        private double myHourlyRate;
        #endregion

        #region Constructor
        public Resource()
        {
            myID = 0;
            myName = "";
            myHourlyRate = 0;
        }
        #endregion

        #region Public Properties
        public int ID
        {
            set { myID = value; }
            get { return myID; }
        }

        public string Name
        {
            set { myName = value; }
            get { return myName; }
        }

        public double HourlyRate
        {
            set { myHourlyRate = value; }
            get { return myHourlyRate; }
        }
        #endregion

        /// <summary>
        /// Converting a resource to text gives only its name, which is empty for a new instance and
        /// null only if null was assigned.
        /// </summary>
        public override string ToString()
        {
            return myName;
        }
    }

}
