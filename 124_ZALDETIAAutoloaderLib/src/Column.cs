/*
 * Holds one column's definition, covering name, type, length or precision and scale, nullability,
 * default and identity seed and increment, which ScriptGenerator turns into column clauses.
 */
namespace ZALDETIA.AutoloaderLib
{
    class Column
    {
        public string ColumnName { get; set; }
        public YesNoOptionEnum IsNullable { get; set; }
        public string DataType { get; set; }
        public int CharacterMaxLength { get; set; }
        public int NumericPrecision { get; set; }
        public int NumericScale { get; set; }
        public bool ColumnHasDefault { get; set; }
        public string ColumnDefault { get; set; }
        public bool IsIdentity { get; set; }
        public long SeedValue { get; set; }
        public long IncrementValue { get; set; }
    }
}
