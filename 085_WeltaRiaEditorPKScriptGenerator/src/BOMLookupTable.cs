/*
 * Represents one BOM lookup table with its name, group, type and column list. The constructor
 * starts with an empty Columns list, Attribute as the type and an empty dimension. ToString
 * returns the name, so the table shows as its name wherever it is turned into text.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMLookupTable
    {
        public int ID;
        public string Name;
        public BOMLookupColumnList Columns;
        public int GroupID;
        public BOMLookupTableTypes Type;

        // these are only used for dimension splits
        public Guid DimensionID;
        public string DimensionBackendName;

        public BOMLookupTable(int ID, string Name)
        {
            this.ID = ID;
            this.Name = Name;
            this.Columns = new BOMLookupColumnList();
            this.GroupID = 0;
            this.Type = BOMLookupTableTypes.Attribute;
            this.DimensionID = Guid.Empty;
            this.DimensionBackendName = string.Empty;
        }

        public override string ToString()
        {
            return this.Name;
        }
    }
}
