/*
 * Pairs a part sequence ID with a length; both are unvalidated and start at zero.
 */
namespace ZALDETIA.SchedulerNET
{
    public class PartLength
    {
        private int iPartSequenceID;
        private double fLength;

        public int PartSequenceID
        {
            get { return iPartSequenceID; }
            set { iPartSequenceID = value; }
        }

        public double Length
        {
            get { return fLength; }
            set { fLength = value; }
        }

    }
}
