// SqlParameterInfo: a parameter of an advanced search's SQL (name, type, value), used by 121
// RemoteDataAccessSQL.QuoteSearch via SqlSearchParameters.SqlParameters.
using System.Data;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class SqlParameterInfo
    {
        public string Name { get; set; }
        public SqlDbType Type { get; set; }
        public object Value { get; set; }
    }
}
