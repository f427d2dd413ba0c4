/*
 * Holds one base unit record, loaded from BOM_ShortDescID, as an ID and name pair.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMBaseUnit
    {
        public int ID;
        public String Name;

        public BOMBaseUnit(int ID, String Name)
        {
            this.ID = ID;
            this.Name = Name;
        }
    }
}
