/*
 * Loads the list of tables to archive and the column metadata needed to copy their rows.
 * GetTablesToArchive reads the TablesToArchive rows for one database, then calls PopulateTableData
 * on each entry against the source connection to fill its bracketed column list, XML columns,
 * identity flag and, for entries with a Generation, the driving key column's SQL type, and finally
 * sorts by generation. The column-list helpers build column text from ColumnList, so
 * PopulateTableData must have run first.
 */
using System;
using System.Data.SqlClient;
using System.Text;
using System.Collections.Generic;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public class TableToArchive
    {
        public string TableName;
        public string ColumnName;
        public string ParentRelatedTable;
        public string DrivingTableIDColumn;
        public string DrivingTableIDColumnType;
        /// <summary>
        /// Null for tables with no generation in the configuration; such tables sort after all
        /// numbered ones.
        /// </summary>
        public int? Generation;

        /// <summary>
        /// Comma-separated bracketed names in ordinal order, for example "[ID],[ClientID],[Notes]";
        /// null until PopulateTableData runs.
        /// </summary>
        public string ColumnList;
        /// <summary>
        /// Only created when the table has an xml column, so null means there are none.
        /// </summary>
        public List<string> XMLColumns;
        public bool HasIdentityColumn;

        /// <summary>
        /// Set from the query's computed flag: true when the table has no TablesToArchive row under
        /// '[Centerpoint]' or is invoices.
        /// </summary>
        public bool IsUsedWhenArchivingMPOnly = false;

        /// <summary>
        /// Returns ColumnList minus one column, each name optionally prefixed with an alias: for
        /// "[ID],[ClientID],[Name]", exclusion "ID" and alias "t" the result is
        /// "t.[ClientID],t.[Name]". ColumnList must be filled first, or Split fails on null.
        /// </summary>
        public string GetColumnListWithExclusion(string ExclusionColumn, string Alias)
        {
            // Bracketed because ColumnList stores each name bracketed; a bare name would match
            // nothing and no column would be dropped.
            ExclusionColumn = "[" + ExclusionColumn + "]";

            StringBuilder exclusionColumnList = new StringBuilder();
            bool atLeastOneColumnAdded = false;

            foreach (string columnName in ColumnList.Split(','))
			{
                if (!columnName.Equals(ExclusionColumn, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The comma goes before every kept column but the first, so the list never
                    // starts with a comma even when the excluded column comes first.
                    if (atLeastOneColumnAdded)
                    {
                        exclusionColumnList.Append(',');
                    }
                    else
                    {
                        atLeastOneColumnAdded = true;
                    }
                    
                    //We're not just adding the column that's passed in for exclusion, but we're using
                        //it to validate the other columns -- we want to avoid the SQL parse error that
                        //could arise if we didn't remove commas appropriately
                    if (!String.IsNullOrEmpty(Alias))
                    {
                        exclusionColumnList.Append(Alias);
                        exclusionColumnList.Append(".");
                    }
                    exclusionColumnList.Append(columnName);
                }
			}

            return exclusionColumnList.ToString();
        }

        /// <summary>
        /// Returns ColumnList with each xml column wrapped in CONVERT(NVARCHAR(MAX),...), so
        /// "[ID],[Doc]" with xml column Doc becomes "[ID],CONVERT(NVARCHAR(MAX),[Doc])"; other
        /// columns pass through unchanged.
        /// </summary>
        public string GetSelectColumnListForCopyToArchiveDatabase()
        {
            string selectColumnList = ColumnList;

            if (XMLColumns != null)
            {
                foreach (string xmlColumnName in XMLColumns)
                {
                    // Replace is case-sensitive; the names match because both lists come from the
                    // same COLUMN_NAME values read in PopulateTableData.
                    selectColumnList = selectColumnList.Replace("[" + xmlColumnName + "]", "CONVERT(NVARCHAR(MAX),[" + xmlColumnName + "])");
                }
            }

            return selectColumnList;
        }

        /// <summary>
        /// Reads this table's non-computed columns from INFORMATION_SCHEMA on the given connection
        /// and transaction and sets ColumnList, XMLColumns, HasIdentityColumn and, for generational
        /// tables, DrivingTableIDColumnType.
        /// </summary>
        private void PopulateTableData(SqlConnection CenterpointOrFENMEROConnection, SqlTransaction CenterpointOrFENMEROTransaction)
        {
            object oReturnValue;

            string sqlQuery = "SELECT COLUMN_NAME,DATA_TYPE,COLUMNPROPERTY(OBJECT_ID(TABLE_NAME), COLUMN_NAME, 'IsIdentity') AS IsIdentity";
            if (Generation.HasValue ) sqlQuery += ",CHARACTER_MAXIMUM_LENGTH";
            // Computed columns are left out because SQL Server does not accept values for them on
            // insert; ORDINAL_POSITION keeps the list in table order.
            sqlQuery += " FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = @TableName AND COLUMNPROPERTY(OBJECT_ID(TABLE_NAME), COLUMN_NAME, 'IsComputed') = 0 ORDER BY ORDINAL_POSITION";
            SqlCommand oGetColumnsCommand = new SqlCommand(sqlQuery, CenterpointOrFENMEROConnection, CenterpointOrFENMEROTransaction);

            SqlParameter oTableNameParam = new SqlParameter("@TableName", System.Data.SqlDbType.NVarChar, 128);
            oTableNameParam.Value = TableName;
            oGetColumnsCommand.Parameters.Add(oTableNameParam);

            StringBuilder oColumnListSB = new StringBuilder();
            bool bHasColumn = false;

            using (SqlDataReader oReader = oGetColumnsCommand.ExecuteReader())
            {
                while (oReader.Read())
                {
                    if (bHasColumn)
                    {
                        oColumnListSB.Append(",");
                    }
                    else
                    {
                        bHasColumn = true;
                    }

                    string sColumnName = oReader["COLUMN_NAME"].ToString();
                    oColumnListSB.Append("[" + sColumnName + "]");

                    string sDataType = oReader["DATA_TYPE"].ToString();
                    if (sDataType.Equals("xml", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (XMLColumns == null)
                        {
                            XMLColumns = new List<string>();
                        }

                        XMLColumns.Add(sColumnName);
                    }

                    if(Generation.HasValue)
                    {
                        if (sColumnName.Equals(DrivingTableIDColumn, StringComparison.InvariantCultureIgnoreCase))
                        {
                            //Store the data type for creating the temp table that will be filled to know which rows of this table are children/grandchildren/etc.
                                //of a specific row in the master table.
                            oReturnValue = oReader["CHARACTER_MAXIMUM_LENGTH"];
                            // For an nvarchar key of length 50 this yields "nvarchar(50)"; types
                            // with no character length, such as int or uniqueidentifier, return
                            // NULL and keep the bare type name.
                            if (oReturnValue != DBNull.Value)
                            {
                                sDataType += "(" + Convert.ToInt32(oReturnValue).ToString() + ")";
                            }
                            DrivingTableIDColumnType = sDataType;
                        }
                    }

                    oReturnValue = oReader["IsIdentity"];
                    // IsIdentity is 1 only for an identity column; NULL or 0 leave the flag as it
                    // was, so this only ever sets it to true.
                    if (oReturnValue != null && oReturnValue != DBNull.Value && Convert.ToInt32(oReturnValue) == 1)
                    {
                        HasIdentityColumn = true;
                    }
                }
            }

            ColumnList = oColumnListSB.ToString();
        }
        
        /// <summary>
        /// Builds the same bracketed, comma-separated list for any table by name, optionally
        /// without its identity column, for example "[ClientID],[Name]" when [ID] is the identity;
        /// a table with no matching columns gives an empty string.
        /// </summary>
        public static string GetColumnList(string TableName, bool ExcludeIdentityColumn, SqlConnection Connection, SqlTransaction Transaction)
        {
            string sqlQuery = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = @TableName AND COLUMNPROPERTY(OBJECT_ID(TABLE_NAME), COLUMN_NAME, 'IsComputed') = 0";
            if (ExcludeIdentityColumn)
            {
                sqlQuery += " AND COLUMNPROPERTY(OBJECT_ID(TABLE_NAME), COLUMN_NAME, 'IsIdentity') = 0";
            }
            sqlQuery += " ORDER BY ORDINAL_POSITION";

            SqlCommand cmd = new SqlCommand(sqlQuery, Connection, Transaction);

            SqlParameter oTableNameParam = new SqlParameter("@TableName", System.Data.SqlDbType.NVarChar, 128);
            oTableNameParam.Value = TableName;
            cmd.Parameters.Add(oTableNameParam);

            StringBuilder oColumnListSB = new StringBuilder();
            bool bHasColumn = false;

            using (SqlDataReader oReader = cmd.ExecuteReader())
            {
                while (oReader.Read())
                {
                    if (bHasColumn)
                    {
                        oColumnListSB.Append(",");
                    }
                    else
                    {
                        bHasColumn = true;
                    }

                    oColumnListSB.Append("[" + oReader[0].ToString() + "]");
                }
            }

            return oColumnListSB.ToString();
        }

        /// <summary>
        /// Orders tables with a Generation first, ascending, and those without after them; two
        /// tables without a Generation compare equal.
        /// </summary>
        private class TablesToArchiveComparerByGeneration : IComparer<TableToArchive>
        {
            public int Compare(TableToArchive x, TableToArchive y)
            {
                bool xHasValue = x.Generation.HasValue;
                bool yHasValue = y.Generation.HasValue;

                if (xHasValue)
                {
                    if (yHasValue)
                    {
                        //If they both have values, sort them normally by whole number.
                        //Start with the master tables and count up.
                        return x.Generation.Value.CompareTo(y.Generation.Value);
                    }
                    else
                    {
                        return -1;
                    }
                }
                else if (yHasValue)
                {
                    return 1;
                }

                return 0;
            }
        }

        /// <summary>
        /// Reads the configuration rows for the source database chosen by IsCalnovioEnvironment,
        /// fills each entry's column metadata from the source connection, and returns the list
        /// sorted by generation.
        /// </summary>
        public static List<TableToArchive> GetTablesToArchive(SqlConnection oArchiveDatabaseConnection, SqlConnection oCenterpointOrFENMERODatabaseConnection, bool IsCalnovioEnvironment, SqlTransaction oArchiveDatabaseTransaction, SqlTransaction oCenterpointOrFENMERODatabaseTransaction)
        {
            object oReturnValue;

            List<TableToArchive> oRetVal = new List<TableToArchive>();

            string ArchiveDBName = IsCalnovioEnvironment ? "[FENMERO]" : "[Centerpoint]";
            // The self join finds the same table's '[Centerpoint]' row; UsedWhenArchivingMPOnly is
            // 1 when there is none or the table is invoices, so in the Centerpoint list itself it
            // is 1 only for invoices.
            SqlCommand oGetTablesToArchiveCommand = new SqlCommand("SELECT AW.TableName, AW.ColumnName, AW.ParentRelatedTable, AW.DrivingTableIDColumn, AW.Generation, case when AC.tablename is null or AC.tablename = 'invoices' then 1 else 0 end as UsedWhenArchivingMPOnly FROM TablesToArchive AW left join tablestoarchive AC on AC.tablename = AW.tablename and AC.databasename = '[Centerpoint]' WHERE AW.DatabaseName = '" + ArchiveDBName + "'", oArchiveDatabaseConnection, oArchiveDatabaseTransaction);
            using (SqlDataReader oReader = oGetTablesToArchiveCommand.ExecuteReader())
            {
                while (oReader.Read())
                {
                    TableToArchive oTableToArchive = new TableToArchive();
                    oTableToArchive.TableName = oReader["TableName"].ToString();
                    if (!oTableToArchive.Equals("Quotes"))
                    {
                        oTableToArchive.ColumnName = oReader["ColumnName"].ToString();
                        oTableToArchive.ParentRelatedTable = oReader["ParentRelatedTable"].ToString();
                    }

                    oReturnValue = oReader["Generation"];
                    // DrivingTableIDColumn is read only with a Generation, matching
                    // PopulateTableData, which looks up the driving column's type only for
                    // generational tables.
                    if (oReturnValue != DBNull.Value)
                    {
                        oTableToArchive.Generation = Convert.ToInt32(oReturnValue);
                        oTableToArchive.DrivingTableIDColumn = oReader["DrivingTableIDColumn"].ToString();
                    }

                    if (oReader["UsedWhenArchivingMPOnly"] != DBNull.Value)
                    {
                        oTableToArchive.IsUsedWhenArchivingMPOnly = Convert.ToBoolean(oReader["UsedWhenArchivingMPOnly"]);
                    }

                    oRetVal.Add(oTableToArchive);
                }
            }

            //Loop through the tables and get their column lists.
            for (int i = 0; i < oRetVal.Count; i++)
            {
                // Runs only after the configuration reader is closed; a failing schema query
                // propagates and no list is returned.
                oRetVal[i].PopulateTableData(oCenterpointOrFENMERODatabaseConnection, oCenterpointOrFENMERODatabaseTransaction);
            }
            
            //Sort the tables so that we can perform the archive as necessary.
            oRetVal.Sort(new TablesToArchiveComparerByGeneration());

            return oRetVal;
        }
    }
}
