/*
 * Pairs an instruction type with the largest number of times it may occur. DataDefinition saves
 * both values as integers and rebuilds instances through the one-argument constructor.
 */
#region Namespaces

using ZALDETIA.CommonLibrary;

#endregion

namespace ZALDETIA.SchedulerNET
{
    public class DataDefinitionInstruction
    {
        #region Zone - Private Variables
        private ZALDETIA.CommonLibrary.InstructionTypes m_eInstructionType;
        private int m_iMaxOccurs;
        #endregion

        public DataDefinitionInstruction(ZALDETIA.CommonLibrary.InstructionTypes InstructionType)
        {
            this.m_eInstructionType = InstructionType;
            // A new instruction starts with a MaxOccurs of 1; the loader or caller replaces it
            // with another value if needed.
            this.m_iMaxOccurs = 1;
        }

        public ZALDETIA.CommonLibrary.InstructionTypes InstructionType
        {
            get { return this.m_eInstructionType; }
            set { this.m_eInstructionType = value; }
        }

        public int MaxOccurs
        {
            get { return this.m_iMaxOccurs; }
            set { this.m_iMaxOccurs = value; }
        }

    }
}
