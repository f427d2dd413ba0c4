/*
 * Describes one column of a BOM lookup table: its type, an optional simple rule question (ID 0 and
 * a null SRQ mean none), a template type and a lookup ID. BOMLookupColumnList.LoadFromDB fills
 * these fields from the database.
 */
namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMLookupColumn
    {
        public int ID;
        public BOMLookupColumnTypes ColumnType;
        public int SimpleRuleQuestionID;
        public SimpleRuleQuestion SRQ;
        public WeltaRia.TemplateTypes TemplateType;
        public int LookupID;

        public BOMLookupColumn(int ID, BOMLookupColumnTypes ColumnType)
        {
            this.ID = ID;
            this.ColumnType = ColumnType;
            this.TemplateType = WeltaRia.TemplateTypes.NotSpecified;
            this.SimpleRuleQuestionID = 0;
            this.SRQ = null;
            this.LookupID = 0;
        }
    }
}
