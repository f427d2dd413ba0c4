/*
 * Holds one assembly record as a plain pair of numeric ID and display name.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMAssembly
    {
        public int ID;
        public String Name;

        public BOMAssembly(int ID, String Name)
        {
            this.ID = ID;
            this.Name = Name;
        }
    }
}
