/*
 * Holds one column of a key constraint; ScriptGenerator groups these rows by ConstraintName to
 * build PRIMARY KEY and UNIQUE statements.
 */
namespace ZALDETIA.AutoloaderLib
{
    class Constraint
    {
        public string ConstraintTableName { get; set; }
        public string ConstraintName { get; set; }
        public string ColumnName { get; set; }
        public string UniqueConstraintTableName { get; set; }
        public string UniqueConstraintName { get; set; }
        public string UniqueColumnName { get; set; }
        public int OrdinalPosition { get; set; }        
    }
}
