// SQLHelper: missing from the first commit; written from its callers (date pickers and quote dates take its smalldatetime
// bounds; client search, product groups and inventory costing build SQL text with it).
using System;

namespace ZALDETIA.CommonLibrary
{
    public static class SQLHelper
    {
        /// <summary>The earliest value a SQL Server smalldatetime holds; the code uses it for "no date".</summary>
        public static DateTime GetMinSmallDateTime()
        {
            return new DateTime(1900, 1, 1);
        }

        /// <summary>The latest value a SQL Server smalldatetime holds.</summary>
        public static DateTime GetMaxSmallDateTime()
        {
            return new DateTime(2079, 6, 6, 23, 59, 0);
        }

        /// <summary>A Guid literal in the syntax of the provider (the local database factory's form).</summary>
        public static string GetGuidSyntax(DataProviderType providerType, Guid guid)
        {
            return ZALDETIA.LocalDataAccess.DBFactory.GetGuidSyntax(providerType, guid);
        }

        /// <summary>Text to put inside a quoted SQL literal: each single quote is doubled.</summary>
        public static string MakeSQLStatementSafeQuotesAllowed(string value)
        {
            return value == null ? string.Empty : value.Replace("'", "''");
        }

        /// <summary>A SQL Server expression that gives 1 (as bit) when the column exists, else 0.</summary>
        public static string GetDoesColumnExistAsBitQueryText(string schema, string table, string column)
        {
            return "CAST(CASE WHEN COL_LENGTH('" + MakeSQLStatementSafeQuotesAllowed(schema + "." + table) + "', '"
                + MakeSQLStatementSafeQuotesAllowed(column) + "') IS NULL THEN 0 ELSE 1 END AS bit)";
        }
    }
}
