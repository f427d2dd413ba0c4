/*
 * Plain settable record for a shift: an ID, an owner ID, a start hour and minute, a duration and a
 * description. Nothing here checks their ranges.
 */
namespace ZALDETIA.SchedulerNET
{
    public class Shift
    {
        #region Local Members

        private int iID;
        private int iOwnerID;
        /// <summary>
        /// The start time is split into an hour and a minute, both stored as double, so fractional
        /// or out-of-range values are accepted as given.
        /// </summary>
        private double fStartHour;
        private double fStartMinute;
        /// <summary>
        /// No unit is fixed here; callers decide how the duration is read.
        /// </summary>
        private double fDuration;
        private string sDescription;

        #endregion Local Members

        #region Constructors

        public Shift()
        { }

        #endregion Constructors

        #region Public Properties

        public int ID
        {
            get { return iID; }
            set { iID = value; }
        }


        public int OwnerID
        {
            get { return iOwnerID; }
            set { iOwnerID = value; }
        }


        public double StartHour
        {
            get { return fStartHour; }
            set { fStartHour = value; }
        }


        public double StartMinute
        {
            get { return fStartMinute; }
            set { fStartMinute = value; }
        }

        public double Duration
        {
            get { return fDuration; }
            set { fDuration = value; }
        }


        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }
        }

        #endregion Public Properties
    }
}
