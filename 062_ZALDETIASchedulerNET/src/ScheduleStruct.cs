/*
 * Pairs an optional Schedule with an optional Batch and an Unbatched flag. The constructor sets
 * both references to null and the flag to false, the same values the fields would have by default.
 */
namespace ZALDETIA.SchedulerNET
{
    public class ScheduleStruct
    {
        private Schedule m_oSchedule;
        private Batch m_oBatch;
        private bool m_bUnbatched;

        public ScheduleStruct()
        {
            m_oSchedule = null;
            m_oBatch = null;
            m_bUnbatched = false;
        }

        public Schedule ScheduleObj
        {
            get { return m_oSchedule; }
            set { m_oSchedule = value; }
        }


        public Batch BatchObj
        {
            get { return m_oBatch; }
            set { m_oBatch = value; }
        }


        public bool Unbatched
        {
            get { return m_bUnbatched; }
            set { m_bUnbatched = value; }
        }
    }
}
