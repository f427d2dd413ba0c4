// SQLHelper: date pickers and quote dates take its smalldatetime bounds; client search, product groups and inventory
// costing build SQL text with it.
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
    public static class SQLHelper
    {
        /// <summary>The value of one keyword of a connection string (e.g. "database"); empty when it has none.</summary>
        public static string GetConnectionStringField(string connectionString, string keyword)
        {
            var builder = new System.Data.Common.DbConnectionStringBuilder { ConnectionString = connectionString };
            return builder.TryGetValue(keyword, out object value) ? Convert.ToString(value) : string.Empty;
        }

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

        /// <summary>The text with its single quotes removed; null gives an empty string.</summary>
        public static string MakeSQLStatementSafeNoQuotes(string value)
        {
            return value == null ? string.Empty : value.Replace("'", string.Empty);
        }

        /// <summary>A SQL Server expression that gives 1 (as bit) when the column exists, else 0.</summary>
        public static string GetDoesColumnExistAsBitQueryText(string schema, string table, string column)
        {
            return "CAST(CASE WHEN COL_LENGTH('" + MakeSQLStatementSafeQuotesAllowed(schema + "." + table) + "', '"
                + MakeSQLStatementSafeQuotesAllowed(column) + "') IS NULL THEN 0 ELSE 1 END AS bit)";
        }

        /// <summary>Whether a search text holds wildcards (* ? of the user, % _ of SQL), so it is matched with LIKE.</summary>
        public static bool NeedsLikeClause(string value)
        {
            return value != null && value.IndexOfAny(new[] { '*', '?', '%', '_' }) >= 0;
        }

        /// <summary>Text for inside a '%...%' LIKE literal of SQL Server: quotes doubled, [ % _ matched as themselves; null gives "".</summary>
        public static string MakeStringLiteralSafeForSQLLikeClause(string value)
        {
            return MakeSQLStatementSafeQuotesAllowed(value).Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]");
        }

        /// <summary>The user's wildcards in SQL's: * becomes %, ? becomes _.</summary>
        public static string MakeSQLStatementForWildCardSearch(string value)
        {
            return value == null ? string.Empty : value.Replace('*', '%').Replace('?', '_');
        }

        /// <summary>Search text for a quoted SQL literal: quotes doubled, the user's wildcards and SQL's own both kept.</summary>
        public static string MakeSQLStatementForWCSearchWithSQLWCSupport(string value)
        {
            return MakeSQLStatementForWildCardSearch(MakeSQLStatementSafeQuotesAllowed(value));
        }

        /// <summary>"IN (1,2)" for numbers, "IN ('a','b')" for Guids and text (quotes doubled); no values give "IN (NULL)".</summary>
        public static string BuildInStatement<T>(IEnumerable<T> values)
        {
            bool quoted = !(typeof(T).IsPrimitive || typeof(T) == typeof(decimal));
            List<string> items = values.Select(v => quoted ? "'" + MakeSQLStatementSafeQuotesAllowed(Convert.ToString(v)) + "'" : Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture)).ToList();
            return "IN (" + (items.Count == 0 ? "NULL" : string.Join(",", items)) + ")";
        }

        /// <summary>A SQL Server full-text condition on the column that every word of the text starts a word of it.</summary>
        public static string MakeSQLStatementForFullTextWildCardSearch(string text, string column)
        {
            IEnumerable<string> words = (text ?? string.Empty).Replace("\"", "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(w => "\"" + MakeSQLStatementSafeQuotesAllowed(w) + "*\"");
            return "CONTAINS(" + column + ", '" + string.Join(" AND ", words) + "')";
        }
    }
}
