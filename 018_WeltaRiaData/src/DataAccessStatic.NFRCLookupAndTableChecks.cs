/*
 * Reads NFRC lookup values for one product row, and checks tables and their columns on SQL Server
 * or SQLite connections. GetNFRCLookupDataForRow builds a SELECT from the mapping's
 * column-name-to-field pairs. It adds a LEFT JOIN to a lookup table for each coded field, filters
 * on six product and group keys, and turns the first matching row into a field-to-string
 * dictionary. DoesTableExist and GetTableColumns branch on the connection's concrete type and
 * query catalog metadata. TableHasData probes for a single row. None of the methods opens or
 * closes the connection, so callers pass one that is already open.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using ZALDETIA.CommonLibrary;
using System.Data.SqlClient;

namespace WeltaRia.Data
{
    #pragma warning disable CC0022 // Should dispose object (file streams etc).
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Returns an empty dictionary in three cases: tableMappings is null, its table type is
        /// neither Release nor Staging, or no row matches the keys. Otherwise the result holds one
        /// entry for each mapped field that is selected. Mapping keys are used verbatim as column
        /// names and aliases in the SQL text.
        /// </summary>
        internal static Dictionary<NFRCFields, string> GetNFRCLookupDataForRow(IDbConnection connection, NFRCAnswerValues perfRowData, NFRCRatingsDynamicTableColumnMappings tableMappings)
        {
            Dictionary<NFRCFields, string> lookupColumnData = new Dictionary<NFRCFields, string>();
            // An empty name means no supported table was chosen, and the query block below is
            // skipped.
            string tName = string.Empty;
            if (tableMappings != null)
            {
                if (tableMappings.NFRCRatingsTableType == NFRCRatingsTableTypes.NFRCRatingsRelease)
                {
                    tName = "NFRCRatingsRelease";
                }
                else if (tableMappings.NFRCRatingsTableType == NFRCRatingsTableTypes.NFRCRatingsStaging)
                {
                    tName = "NFRCRatingsStaging";
                }
            }
            if (tName != string.Empty)
            {
                List<string> columns = new List<string>();
                StringBuilder joins = new StringBuilder();
                // Maps each selected field to its result alias (mapping key plus "Val"), which is
                // how the reader loop finds its value. Two mapping entries with the same
                // NFRCFields value make Add throw ArgumentException.
                Dictionary<NFRCFields, string> dynColumnName = new Dictionary<NFRCFields, string>();
                foreach (KeyValuePair<string, NFRCFields> kvp in tableMappings.NameToTypeMapping)
                {
                    switch (kvp.Value)
                    {
                        // Every gap-fill field joins the same lookup table under its own alias
                        // "{key}Tbl", so several joins to one table don't clash. Example: key
                        // "GapFillSill" with GapFillSillExt yields "LEFT JOIN
                        // NFRCRatingsUniqueGapFill GapFillSillTbl ON GapFillSillTbl.ID =
                        // data.GapFillSill" and selects "GapFillSillTbl.GapFill AS
                        // GapFillSillVal".
                        case NFRCFields.GapFill:
                        case NFRCFields.GapFillLeftExt:
                        case NFRCFields.GapFillRightExt:
                        case NFRCFields.GapFillSillExt:
                        case NFRCFields.GapFillTopExt:
                        case NFRCFields.GapFillMidHorzExt:
                        case NFRCFields.GapFillMidVertExt:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueGapFill {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key,NFRCFields.GapFill));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        // Same pattern as gap fill. The column read from the lookup table is
                        // GapFillPct whichever extension field is mapped.
                        case NFRCFields.GapFillPct:
                        case NFRCFields.GapFillPctLeftExt:
                        case NFRCFields.GapFillPctRightExt:
                        case NFRCFields.GapFillPctSillExt:
                        case NFRCFields.GapFillPctTopExt:
                        case NFRCFields.GapFillPctMidHorzExt:
                        case NFRCFields.GapFillPctMidVertExt:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueGapFillPct {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.GapFillPct));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        // Here both the lookup table suffix and the selected column come from the
                        // enum name. Example: key "Spc" mapped to Spacer gives "LEFT JOIN
                        // NFRCRatingsUniqueSpacer SpcTbl ON SpcTbl.ID = data.Spc" and
                        // "SpcTbl.Spacer AS SpcVal".
                        case NFRCFields.Film:
                        case NFRCFields.Spacer:
                        case NFRCFields.FilmSpacer:
                        case NFRCFields.FrameSightLineHeaderExt:
                        case NFRCFields.FrameSightLineEndExt:
                        case NFRCFields.FrameSightLineMidExt:
                        case NFRCFields.FrameSightLineSillExt:
                        case NFRCFields.FrameSightLineJambExt:
                        case NFRCFields.FrameSightLineStileExt:
                        case NFRCFields.FrameSightLineRailExt:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUnique{1} {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key, kvp.Value.ToString()));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, kvp.Value.ToString()));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        // Each ExtraCode field has its own lookup table and column, both named
                        // after the field. The stored value in the data table is the lookup row's
                        // ID.
                        case NFRCFields.ExtraCode1:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode1 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode1));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode2:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode2 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode2));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode3:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode3 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode3));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode4:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode4 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode4));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode5:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode5 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode5));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode6:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode6 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode6));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode7:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode7 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode7));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode8:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode8 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode8));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode9:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode9 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode9));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode10:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode10 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode10));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode11:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode11 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode11));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        case NFRCFields.ExtraCode12:
                            joins.AppendLine(string.Format("LEFT JOIN NFRCRatingsUniqueExtraCode12 {0}Tbl ON {0}Tbl.ID = data.{0}", kvp.Key));
                            columns.Add(string.Format("{0}Tbl.{1} AS {0}Val", kvp.Key, NFRCFields.ExtraCode12));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                        // Identifiers and the six key fields are neither selected nor returned, so
                        // callers never find these fields in the result dictionary.
                        case NFRCFields.ID:
                        case NFRCFields.RowID:
                        case NFRCFields.ClientSpecificLabelsID:
                        case NFRCFields.CustomerNFRCLabelsID:
                        case NFRCFields.NFRCDefaultLabelsID:
                        case NFRCFields.CPDManufacturerIdentifier:
                        case NFRCFields.CPDIACode:
                        case NFRCFields.CPDProductLineNumber:
                        case NFRCFields.CPDProductNumber:
                        case NFRCFields.CPDProductIndex:
                        case NFRCFields.GRPID:
                            break;
                        // Every other field is read directly from the ratings row without a join,
                        // aliased with the "Val" suffix so the reader loop can find it like the
                        // joined values.
                        default:
                            columns.Add(string.Format("{0} AS {0}Val", kvp.Key));
                            dynColumnName.Add(kvp.Value, kvp.Key + "Val");
                            break;
                    }
                }

                string fromString = string.Format("FROM {0} data", tName);
                // The six conditions identify a single product within a group. Their parameters
                // are bound below from perfRowData.
                string whereString = "WHERE CPDManufacturerIdentifierID = @ManfId AND\r\n" +
                                     "                                       CPDIACodeID = @IACode AND\r\n" +
                                     "                                       CPDProductLineNumber = @ProdLineNumber AND\r\n" +
                                     "                                       CPDProductNumber = @ProdNumber AND\r\n" +
                                     "                                       CPDProductIndex = @ProdIndex AND\r\n" +
                                     "                                       GRPID = @GroupId";

                // Clauses are assembled in the order SQL requires: select list, FROM with the
                // "data" alias that the joins refer to, joins, then WHERE.
                StringBuilder selectQueryString = new StringBuilder("SELECT ");
                selectQueryString.AppendLine(string.Join(", ", columns.ToArray()));
                selectQueryString.AppendLine(fromString);
                selectQueryString.AppendLine(joins.ToString());
                selectQueryString.AppendLine(whereString);

                // Executing the reader needs an open connection. The command is disposed when the
                // block ends, whether it returns normally or throws.
                using (IDbCommand cmd = connection.CreateCommand())
                {
                    cmd.CommandText = selectQueryString.ToString();
                    // Parameters are bound by name, and every placeholder in the WHERE text needs
                    // a matching name here.
                    IDbDataParameter parameterManfId = cmd.CreateParameter();
                    parameterManfId.ParameterName = "@ManfId";
                    parameterManfId.Value = perfRowData.CPDManufacturerID;
                    cmd.Parameters.Add(parameterManfId);

                    IDbDataParameter parameterIACode = cmd.CreateParameter();
                    parameterIACode.ParameterName = "@IACode";
                    parameterIACode.Value = perfRowData.CPDIACodeID;
                    cmd.Parameters.Add(parameterIACode);

                    IDbDataParameter parameterPLN = cmd.CreateParameter();
                    parameterPLN.ParameterName = "@ProdLineNumber";
                    parameterPLN.Value = perfRowData.CPDProductLineNumber;
                    cmd.Parameters.Add(parameterPLN);

                    IDbDataParameter parameterPN = cmd.CreateParameter();
                    parameterPN.ParameterName = "@ProdNumber";
                    parameterPN.Value = perfRowData.CPDProductNumber;
                    cmd.Parameters.Add(parameterPN);

                    IDbDataParameter parameterPI = cmd.CreateParameter();
                    parameterPI.ParameterName = "@ProdIndex";
                    parameterPI.Value = perfRowData.CPDProductIndex;
                    cmd.Parameters.Add(parameterPI);

                    IDbDataParameter parameterGroupID = cmd.CreateParameter();
                    parameterGroupID.ParameterName = "@GroupId";
                    parameterGroupID.Value = perfRowData.GRPID;
                    cmd.Parameters.Add(parameterGroupID);

                    using (IDataReader reader = cmd.ExecuteReader())
                    {
                        // Only the first row is read. If no row matches, the dictionary stays
                        // empty rather than holding empty strings.
                        if (reader.Read())
                        {
                            foreach (KeyValuePair<NFRCFields, string> kvp in dynColumnName)
                            {
                                string columnName = kvp.Value;
                                // A NULL, including a LEFT JOIN that found no lookup row, becomes
                                // an empty string. So once a row is found, every selected field
                                // has an entry.
                                if (reader[columnName] != DBNull.Value)
                                {
                                    string stringVal = reader[columnName].ToString();
                                    double decVal;
                                    // An alias ending in "DECVal" (case-insensitive), which means
                                    // a mapping key ending in "DEC", marks a value stored scaled
                                    // by 100,000,000. Example: 25000000 becomes 0.25. Parsing and
                                    // formatting both use the current culture.
                                    if (columnName.EndsWith("DECVal", StringComparison.OrdinalIgnoreCase) && double.TryParse(stringVal, out decVal))
                                    {
                                        lookupColumnData.Add(kvp.Key, (decVal / 100000000.0).ToString());
                                    }
                                    else
                                    {
                                        // Non-scaled columns, and scaled ones that fail to parse,
                                        // are returned as their raw text.
                                        lookupColumnData.Add(kvp.Key, stringVal);
                                    }

                                }
                                else
                                {
                                    lookupColumnData.Add(kvp.Key, string.Empty);
                                }
                            }
                        }
                    }
                }
            }

            return lookupColumnData;
        }


        /// <summary>
        /// Returns true only when the catalog query yields 1. It throws for any connection that is
        /// neither SqlConnection nor SQLiteConnection, and SchemaName is ignored for SQLite.
        /// </summary>
        internal static bool DoesTableExist(System.Data.IDbConnection connection, string SchemaName, string TableName)
        {
            string sql = string.Empty;
            bool IsSQLServer = false;
            if (connection is SqlConnection)
            {
                // The schema and table name are matched as two separate columns, so the table name
                // must be passed without a schema prefix.
                sql = "SELECT 1 FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = @SchemaName AND TABLE_NAME = @TableName";
                IsSQLServer = true;
            }
            else if (connection is System.Data.SQLite.SQLiteConnection)
            {
                // Limiting to type 'table' keeps a view or index with the same name from counting
                // as a table.
                sql = "SELECT 1 FROM sqlite_master WHERE type = 'table' AND name = @TableName";
            }
            else
            {
                throw new Exception("Invalid database type");
            }

            using (IDbCommand oCommand = connection.CreateCommand())
            {
                oCommand.CommandText = sql;
                // The table-name parameter is needed by both queries. The schema parameter is
                // added only for SQL Server, because the SQLite text has no @SchemaName
                // placeholder.
                IDbDataParameter oParam = oCommand.CreateParameter();
                oParam.ParameterName = "@TableName";
                oParam.DbType = System.Data.DbType.String;
                oParam.Value = TableName;
                oCommand.Parameters.Add(oParam);

                if (IsSQLServer)
                {
                    oParam = oCommand.CreateParameter();
                    oParam.ParameterName = "@SchemaName";
                    oParam.DbType = System.Data.DbType.String;
                    oParam.Value = SchemaName;
                    oCommand.Parameters.Add(oParam);
                }

                // ExecuteScalar returns the first column of the first row, or null when the query
                // returns no rows, which is the "not found" case.
                var sExistingTableLookup = oCommand.ExecuteScalar();

                return sExistingTableLookup != null && sExistingTableLookup != System.DBNull.Value && Convert.ToInt32(sExistingTableLookup) == 1;
            }
        }

        /// <summary>
        /// Probes for any row without checking existence first, so a missing table makes the query
        /// fail instead of returning false. Any connection that isn't SQLite is sent the SQL
        /// Server-style query rather than rejected.
        /// </summary>
        internal static bool TableHasData(System.Data.IDbConnection connection, string SchemaName, string TableName)
        {
            using (IDbCommand oCommand = connection.CreateCommand())
            {
                // Identifiers can't be passed as parameters, so names are bracket-quoted with each
                // "]" doubled. Example: "a]b" becomes "[a]]b]". A null name becomes empty.
                string safeTableName = (TableName ?? string.Empty).Replace("]", "]]");
                string safeSchemaName = (SchemaName ?? string.Empty).Replace("]", "]]");
                string sql;
                // SQLite takes only the table name and limits with LIMIT. The other branch
                // qualifies with the schema and uses TOP.
                if (connection is System.Data.SQLite.SQLiteConnection)
                {
                    sql = "SELECT 1 FROM [" + safeTableName + "] LIMIT 1";
                }
                else
                {
                    sql = "SELECT TOP 1 1 FROM [" + safeSchemaName + "].[" + safeTableName + "]";
                }

                oCommand.CommandText = sql;

                var lookupResult = oCommand.ExecuteScalar();

                // The selected constant is 1, so any returned row gives true, and an empty table
                // gives null and therefore false.
                return lookupResult != null && lookupResult != System.DBNull.Value && Convert.ToInt32(lookupResult) == 1;
            }
        }

        /// <summary>
        /// Gets the names of each column in a table (excludes data)
        /// </summary>
        /// <param name="connection">The database connection to use</param>
        /// <param name="SchemaName">The name of the schema that the table is in (unused if SQLite)</param>
        /// <param name="TableName">The name of the table to get the column names for</param>
        /// <returns>Returns the column names for a table</returns>
        internal static IEnumerable<string> GetTableColumns(System.Data.IDbConnection connection, string SchemaName, string TableName)
        {
            // This is an iterator, so nothing runs until the sequence is enumerated, including the
            // "Invalid database type" throw. The command and reader stay open until enumeration
            // finishes or the enumerator is disposed.
            bool IsSQLServer = false;
            bool IsSQLite = false;

            string sql = string.Empty;
            if (connection is SqlConnection)
            {
                sql = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = @SchemaName AND TABLE_NAME = @TableName";
                IsSQLServer = true;
            }
            else if (connection is System.Data.SQLite.SQLiteConnection)
            {
                sql = "pragma table_info('" + (TableName ?? string.Empty).Replace("'", "''") + "')";
                IsSQLite = true;
            }
            else
            {
                throw new Exception("Invalid database type");
            }

            using (IDbCommand oCommand = connection.CreateCommand())
            {
                oCommand.CommandText = sql;
                
                if (IsSQLServer)
                {
                    IDbDataParameter oParam = oCommand.CreateParameter();
                    oParam.ParameterName = "@TableName";
                    oParam.DbType = System.Data.DbType.String;
                    oParam.Value = TableName;
                    oCommand.Parameters.Add(oParam);

                    oParam = oCommand.CreateParameter();
                    oParam.ParameterName = "@SchemaName";
                    oParam.DbType = System.Data.DbType.String;
                    oParam.Value = SchemaName;
                    oCommand.Parameters.Add(oParam);
                }
                using (IDataReader oReader = oCommand.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        object oColumnNameObj = null;
                        if (IsSQLServer)
                        {
                            // The INFORMATION_SCHEMA query selects only COLUMN_NAME, so ordinal 0
                            // is the name.
                            oColumnNameObj = oReader[0];
                        }
                        else if (IsSQLite)
                        {
                            oColumnNameObj = oReader["name"];
                        }
                        // Each name is yielded as soon as its row is read, so callers can stop
                        // early without reading the rest.
                        yield return oColumnNameObj.ToString();
                    }
                }
            }
        }
    }
    #pragma warning restore CC0022 // Should dispose object (file streams etc).
}
