/*
 * Pairs a column string with a keyword string; the constructor sets both public fields.
 */
namespace PKConformanceRulesLibrary
{
    internal struct ColumnKeyword
    {
        public string Column;
        public string Keyword;

        public ColumnKeyword(string column, string keyword)
        {
            Column = column;
            Keyword = keyword;
        }
    }
}
