/*
 * Holds one column of an index definition; ScriptGenerator groups rows by IndexName, orders them
 * by OrdinalPosition and takes Unique and Clustered from the first.
 */
using System;

namespace ZALDETIA.AutoloaderLib
{
    class Index
    {
        public string TableName { get; set; }
        public string IndexName { get; set; }
        public bool PrimaryKey { get; set; }
        public bool Unique { get; set; }
        public bool Clustered { get; set; }
        public int OrdinalPosition { get; set; }
        public string ColumnName { get; set; }
        public SortOrderEnum SortOrder { get; set; }
    }
}
