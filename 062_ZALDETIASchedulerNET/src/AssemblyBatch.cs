/*
 * Carries assembly, sequence and master schedule IDs, a batch number and an order value as plain
 * settable properties, with no logic or validation. The parameterless constructor leaves every
 * number at 0 and BatchNumber null.
 */
namespace ZALDETIA.SchedulerNET
{
    public class AssemblyBatch
    {
        private int m_AssemblySequenceID;
        private int m_AssemblyID;
        private string m_BatchNumber;
        private int m_MasterScheduleID;
        /// <summary>
        /// Backing field for BatchOrder; nothing here keeps order values unique or in range.
        /// </summary>
        private int m_iBatchOrder;

        public int AssemblyID
        {
            get { return m_AssemblyID; }
            set { m_AssemblyID = value; }
        }
        public int AssemblySequenceID
        {
            get { return m_AssemblySequenceID; }
            set { m_AssemblySequenceID = value; }
        }
        public string BatchNumber
        {
            get { return m_BatchNumber; }
            set { m_BatchNumber = value; }
        }
        public int MasterScheduleID
        {
            get { return m_MasterScheduleID; }
            set { m_MasterScheduleID = value; }
        }
        public int BatchOrder
        {
            get { return m_iBatchOrder; }
            set { m_iBatchOrder = value; }
        }


        public AssemblyBatch()
        {

        }
    }
}
