/*
 * A plain holder for an instruction value string, a count and an assembly ID. No defaults are set,
 * so the string starts null and both numbers start at zero.
 */
namespace ZALDETIA.SchedulerNET
{
    public class InstructionValue
    {
        private string m_sInstructionValue;
        private int m_Count;
        private int m_iAssemblyID;

        public InstructionValue()
        {
        }

        public string InstValue
        {
            get { return this.m_sInstructionValue; }
            set { this.m_sInstructionValue = value; }
        }

        public int Count
        {
            get { return this.m_Count; }
            set { this.m_Count = value; }
        }

        public int AssemblyID
        {
            get { return this.m_iAssemblyID; }
            set { this.m_iAssemblyID = value; }
        }
    }
}
