/*
 * Holds a rework code's ID, name and description.
 */
namespace ZALDETIA.SchedulerNET
{
    public class ReworkCode
    {
        #region Private Variables
        private int         iID;
        private string      sName;
        private string      sDescription;
        #endregion

        #region Accessors
        public int ID
        {
            get { return iID;}
            set { iID= value; }
        }
        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }
        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }
        }
        #endregion

        /// <summary>
        /// Joins name and description with a colon and a space; unset strings are null and
        /// concatenate as empty, so a name of R1 with no description gives "R1: ".
        /// </summary>
        public override string ToString()
        {
            return sName + ": " + sDescription;
        }
    }
}
