/*
 * Holds one instruction record as an ID and name pair, used as a rule target.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMInstruction
    {
        public int ID;
        public String Name;

        public BOMInstruction(int ID, String Name)
        {
            this.ID = ID;
            this.Name = Name;
        }
    }
}
