using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;

namespace ZALDETIA.CommonLibrary.HelperClasses
{
    /// <summary>
    /// HelperClass to connect to the database and retrieve translations in the Default SQL Language.
    /// </summary>
    public class Translator
    {
        /// <summary>
        /// locale-specific indicator. Stores a mapping to the format
        /// (table*keycolumnname*keycolumnvalue*translation column name)->(translated value)
        /// </summary>
        private Dictionary<string, string> m_dictTranslations;
        /// <summary>
        /// Allows a culture to override the default operating-system defined culture.
        /// </summary>
        private CultureInfo m_oCultureOverride;

        /// <summary>
        /// Database connection from database selection homepage
        /// </summary>
        private IDbConnection Connection { get; set; }

        /// <summary>
        /// Whether to keep the given database connection open when disposed; the opposite of "close it".
        /// </summary>
        private bool KeepConnection { get; set; }

        /// <summary>
        /// Database connection from database selection homepage the the tablet database for centerpoint users
        /// </summary>
        /// <remarks>Used for Shipping Zone and Trucking Method translations only</remarks>
        private DbConnection FENMEROConnection { get; set; }

        /// <summary>
        /// Constructor for a class that is designed to return translated
        /// values of elements based upon a passed translation context.
        /// </summary>
        /// <param name="Connection">An active database connection</param>
        /// <param name="IsRemote">Whether or not this is a remote connection.
        /// If it is remote, the object will not make (or destroy) its own local connections.</param>
        public Translator(IDbConnection Connection, bool IsRemote, DbConnection FENMEROConnection)
        {
            // The cache starts empty. Translate returns only defaults until LoadAllTranslationData
            // has run.
            m_dictTranslations = new Dictionary<string, string>();
            this.Connection = Connection;
            this.FENMEROConnection = FENMEROConnection;

            // Add this in to ensure that the connection will ALWAYS have its dispose called on it.
            KeepConnection = IsRemote;

            // Connections are opened here only when KeepConnection is false, which is when
            // IsRemote is false. Dispose checks the same flag, so the open and the dispose calls
            // stay paired.
            if (!KeepConnection)
            {
                // Connection is used without a null check on this path, so it must not be null
                // when IsRemote is false.
                if (Connection.State != ConnectionState.Open)
                {
                    Connection.Open();
                }
                // The second connection is optional. It is skipped when it is null, already open,
                // or has no connection string.
                if (FENMEROConnection != null && FENMEROConnection.State != ConnectionState.Open && !string.IsNullOrEmpty(FENMEROConnection.ConnectionString))
                {
                    FENMEROConnection.Open();
                }
            }
        }
        /// <summary>
        /// A null culture leaves the override unset. LoadAllTranslationData then uses
        /// CultureInfo.CurrentCulture at the time it runs.
        /// </summary>
        public Translator(IDbConnection Connection, bool IsRemote, CultureInfo CultureInfoParam, DbConnection FENMEROConnection)
            : this(Connection, IsRemote, FENMEROConnection)
        {
            if (CultureInfoParam != null)
            {
                m_oCultureOverride = CultureInfoParam;
            }
        }
        private Translator(Translator original)
        {
            // The cache is copied into a new dictionary, so clearing or reloading one Translator
            // does not change the other.
            m_dictTranslations = new Dictionary<string, string>(original.m_dictTranslations);
            m_oCultureOverride = original.m_oCultureOverride;
            KeepConnection = original.KeepConnection;
            // The clone holds no connections, so its Dispose releases nothing. On the clone,
            // LoadAllTranslationData clears the copied cache and every table load then fails and
            // is only traced, which leaves the cache empty.
            Connection = null;
            FENMEROConnection = null;
        }


        /// <summary>
        /// Gets the name(s) of the appropriate key column(s) for a table.
        /// </summary>
        /// <param name="oCurrentTable">The translation table to retrieve information for (ex: Table_ImportDefinition)</param>
        /// <returns>A list of all the names of key columns in this table.</returns>
        public static List<string> GetKeyColumnForTranslationTable(TranslationTables oCurrentTable)
        {
            // Only ImportDefinition has a key column. Other tables get an empty list, and their
            // cache keys then have an empty key part, as in "TABLE__COLUMN".
            List<string> lKeyColumn = new List<string>();
            switch (oCurrentTable)
            {
                case TranslationTables.ImportDefinition:
                    lKeyColumn.Add("ID");
                    break;
                default:
                    break;
            }

            return lKeyColumn;
        }

        /// <summary>
        /// Gets the name(s) for the appropriate translation column(s) for a table.
        /// </summary>
        /// <param name="oCurrentTable">The translation table to retrieve information for (ex: Table_ImportDefinition)</param>
        /// <returns>A list of all the names of translation columns in this table.</returns>
        public static List<string> GetTranslationColumnsForTable(TranslationTables oCurrentTable)
        {
            List<string> lTranslationColumns = new List<string>();
            switch (oCurrentTable)
            {
                case TranslationTables.ImportDefinition:
                    lTranslationColumns.Add("Description");
                    break;
                default:
                    break;
            }

            return lTranslationColumns;
        }

        /// <summary>
        /// Returns a list of the valid translation tables in enumerated csType.
        /// </summary>
        /// <returns>A list of all the tables that can be used for translation.</returns>
        public static List<TranslationTables> GetTranslationTables()
        {
            // The sort uses the enum's converter text. The order does not affect the cache,
            // because every key includes the table name.
            List<TranslationTables> lValues = new List<TranslationTables>((TranslationTables[])Enum.GetValues(typeof(TranslationTables)));
            lValues.Sort(CompareTranslationTablesByName);

            return lValues;
        }

        /// <summary>
        /// Retrieve the correct database (CP or CODB) for a translation table.
        /// </summary>
        /// <param name="table">The table to be queried on.</param>
        /// <returns>The database that the translation table is found in.</returns>
        public static TranslationTableDatabase GetDatabaseTypeForTranslationTable(TranslationTables table)
        {
            // Every table maps to CenterPoint, so GetTranslationData always reads through
            // FENMEROConnection.
            return TranslationTableDatabase.CenterPoint;
        }

        /// <summary>
        /// Closes any objects, connections, and resources that are open and cleans up all data.
        /// </summary>
        public void Dispose()
        {
            // The class does not implement IDisposable, so callers must call this method
            // explicitly. Connections are disposed only under the same condition that opened them
            // in the constructor.
            if (!KeepConnection && Connection != null)
            {
                Connection.Dispose();
            }

            if (!KeepConnection && FENMEROConnection != null)
            {
                FENMEROConnection.Dispose();
            }

            // After this, Translate and LoadAllTranslationData throw a NullReferenceException.
            m_dictTranslations = null;
        }

        public Translator CreateCloneWithoutConnections()
        {
            return new Translator(this);
        }

        /// <summary>
        /// Retrieves all possible translation information for the list of translation tables and caches it. Should be called before using the Translate() function.
        /// </summary>
        public void LoadAllTranslationData()
        {
            // CurrentCulture (formatting culture) is used, not CurrentUICulture.
            CultureInfo oCurrentCulture = CultureInfo.CurrentCulture;
            string sOriginalTable = string.Empty;
            List<string> lKeyColumn = new List<string>();

            // The cache is cleared first, so a reload replaces everything. A table whose query
            // fails simply contributes no entries, and Translate returns the default for it.
            m_dictTranslations.Clear();

            foreach (TranslationTables table in Translator.GetTranslationTables())
            {
                sOriginalTable = table.ToString();
                lKeyColumn = Translator.GetKeyColumnForTranslationTable(table);

                if (m_oCultureOverride != null)
                {
                    GetTranslationData(sOriginalTable, m_oCultureOverride, lKeyColumn);
                }
                else
                {
                    GetTranslationData(sOriginalTable, oCurrentCulture, lKeyColumn);
                }
            }
        }

        /// <summary>
        /// Translates a value based upon a passed set of values that represent the info needed for translation.
        /// </summary>
        /// <param name="sDefault">Default (untranslated) value</param>
        /// <param name="oCurrentTable">The table to which the value is translated to.</param>
        /// <param name="sKeyColumnValue">The key column value of the translatable object.</param>
        /// <param name="sColumnToTranslate">The value of the column being translated.</param>
        /// <returns></returns>
        public string Translate(string sDefault, TranslationTables oCurrentTable, string sKeyColumnValue, string sColumnToTranslate)
        {
            string sTranslated = sDefault;
            string sTranslationKey = oCurrentTable.ToString() + "_" + sKeyColumnValue + "_" + sColumnToTranslate;
            // The key must match the format built in GetTranslationData: upper-cased table, key
            // value and column joined by "_". For example, ImportDefinition with key "5" and
            // column "Description" gives "IMPORTDEFINITION_5_DESCRIPTION". Key values are trimmed
            // when cached but not here, so " 5" finds nothing.
            sTranslationKey = sTranslationKey.ToUpper();

            if (m_dictTranslations.ContainsKey(sTranslationKey))
            {
                sTranslated = m_dictTranslations[sTranslationKey];
            }
            return sTranslated;
        }

        #region Private Procedures

        /// <summary>
        /// Get all of the translations of a key column value for a translation table
        /// </summary>
        /// <param name="oQueryTable">The translation table to select from</param>
        /// <param name="sKeyValue">The value of the key column of that table</param>
        /// <returns>A DataTable containing the records that, for that table, match that key value</returns>
        private DataTable GetAllTranslationsOfItem(TranslationTables oQueryTable, List<string> sKeyValue)
        {
            // The table name is concatenated because it cannot be a parameter. Key values go in as
            // @Key0, @Key1 and so on, and a null key value is sent as an empty string.
            DataSet dsTranslations = new DataSet();
            DataTable dtToReturn = null;
            StringBuilder sbWhereClause = new StringBuilder();
            string sTable = oQueryTable.ToString() + "Translations";
            List<string> lKeyColumn = Translator.GetKeyColumnForTranslationTable(oQueryTable);
            List<SqlParameter> lKeyParameters = new List<SqlParameter>();

            sbWhereClause.Append("SELECT * FROM ").Append(sTable).Append(" WHERE (");
            // sKeyValue is indexed by key column position. A shorter list throws here, outside the
            // try.
            for (int i = 0; i < lKeyColumn.Count; i++)
            {
                if (i != 0)
                {
                    sbWhereClause.Append(" And ");
                }
                string sParameterName = "@Key" + i;
                sbWhereClause.Append(lKeyColumn[i]).Append(" = ").Append(sParameterName);
                lKeyParameters.Add(new SqlParameter(sParameterName, (object)sKeyValue[i] ?? string.Empty));
            }
            sbWhereClause.Append(")");

            try
            {
                // The cast requires a SqlConnection. A different connection type, like any query
                // failure, is swallowed and produces the empty table below.
                SqlCommand sqlCommand = new SqlCommand(sbWhereClause.ToString(), (SqlConnection)Connection);
                sqlCommand.Parameters.AddRange(lKeyParameters.ToArray());
                SqlDataAdapter sqlAdapter = new SqlDataAdapter(sqlCommand);
                sqlAdapter.Fill(dsTranslations, sTable);
                dtToReturn = dsTranslations.Tables[sTable];
            }
            catch
            { }
            // create a table that does not have any items in it.
            if (dtToReturn == null)
            {
                // Callers always get a table, never null. It is empty when the lookup failed.
                dtToReturn = new DataTable(sTable);
            }
            return dtToReturn;
        }

        /// <summary>
        /// Get all the translation information from the specified database for a specified translation table.
        /// </summary>
        /// <remarks>
        /// Code circa January 2008 followed pattern of trying to use SQLCommand with DataTableAdapter's FillByCommand().
        /// However, Translation tables may exist in databases with systems we have no control over, including existing licensee
        /// customer databases, yet system generally tries to be backwards compatible.  Thus, we can use the DbConnection we have
        /// from the existing databaes to get a command
        /// </remarks>
        /// <param name="sOriginalTable">The table to pull translation information from (ex. Table_Jobs, not Table_JobsTranslations)</param>
        /// <param name="oCurrentCulture">The culture for which translations should be returned.</param>
        /// <param name="lKeyColumn">The name of the key column for this translation table</param>
        private void GetTranslationData(string sOriginalTable, CultureInfo oCurrentCulture, List<string> lKeyColumn)
        {
            // The upper-cased name is used in both the SQL and the cache keys. Enum.Parse ignores
            // case, so parsing still succeeds.
            sOriginalTable = sOriginalTable.ToUpper();
            TranslationTables oCurrentTable = (TranslationTables)Enum.Parse(typeof(TranslationTables), sOriginalTable, true);
            TranslationTableDatabase oDatabase = Translator.GetDatabaseTypeForTranslationTable(oCurrentTable);

            IDbCommand sqlSelectCommand = null;
            try
            {
                // decide which connection this command will use.
                if (oDatabase == TranslationTableDatabase.CenterPoint)
                {
                    // A null FENMEROConnection throws here. The catch below only traces it, so this
                    // table adds nothing.
                    sqlSelectCommand = FENMEROConnection.CreateCommand();
                }
                else
                {
                    sqlSelectCommand = Connection.CreateCommand();
                }


                // Table names cannot be parameterized in queries.
                sqlSelectCommand.CommandText = "SELECT * FROM " + sOriginalTable + "Translations WHERE (LCID = @LCID OR LCID = @ParentLCID) ORDER BY LCID DESC"; //ORDER BY so that local specific values override parent values
                sqlSelectCommand.CommandType = CommandType.Text;

                IDbDataParameter LCIDParameter = sqlSelectCommand.CreateParameter();
                LCIDParameter.ParameterName = "@LCID";
                LCIDParameter.Value = oCurrentCulture.LCID;
                LCIDParameter.DbType = DbType.Int32;
                sqlSelectCommand.Parameters.Add(LCIDParameter);

                IDbDataParameter ParentLCIDParameter = sqlSelectCommand.CreateParameter();
                ParentLCIDParameter.ParameterName = "@ParentLCID";
                // Rows for the specific culture and its parent are both fetched. For fr-CA (LCID
                // 3084, parent fr LCID 12), the descending order reads the 3084 rows first, and
                // the first value added for a key is kept.
                ParentLCIDParameter.Value = oCurrentCulture.Parent.LCID;
                ParentLCIDParameter.DbType = DbType.Int32;
                sqlSelectCommand.Parameters.Add(ParentLCIDParameter);

                using (IDataReader dataReader = sqlSelectCommand.ExecuteReader())
                {
                    List<int> lKeyColumnOriginalIndices = new List<int>();
                    int iNumberOfColumnsInTable = dataReader.FieldCount;
                    // GetOrdinal throws if the LCID or a key column is missing. The whole table is
                    // then skipped through the catch.
                    int iLCIDIndex = dataReader.GetOrdinal("LCID");
                    if (lKeyColumn.Count > 0)
                    {
                        foreach (string sKeyColumn in lKeyColumn)
                        {
                            int iIndexForKeyColumn = dataReader.GetOrdinal(sKeyColumn);
                            lKeyColumnOriginalIndices.Add(iIndexForKeyColumn);
                        }
                    }

                    // Column names are looked up and upper-cased lazily, once per column index,
                    // and reused for every row.
                    string[] sColumnNames = new string[iNumberOfColumnsInTable];
                    while (dataReader.Read() == true)
                    {
                        string sKeyString = string.Empty;
                        // With several key columns, the values are joined by "_" in key column
                        // order. Each value is trimmed and upper-cased.
                        foreach (int iValue in lKeyColumnOriginalIndices)
                        {
                            if (string.IsNullOrEmpty(sKeyString))
                            {
                                sKeyString = dataReader[iValue].ToString().Trim().ToUpper();
                            }

                            else
                            {
                                sKeyString = sKeyString + string.Format("_{0}", dataReader[iValue].ToString().Trim().ToUpper());
                            }
                        }


                        // add the translations for this row to the dictionary
                        for (int i = 0; i < iNumberOfColumnsInTable; i++)
                        {
                            // Every column other than the key and LCID columns is cached as a
                            // translatable value.
                            if (!lKeyColumnOriginalIndices.Contains(i) && i != iLCIDIndex)
                            {
                                object oValue = dataReader[i];
                                // NULL and empty values are not cached, so Translate falls back to
                                // the default for them.
                                if (oValue != null && oValue != DBNull.Value)
                                {
                                    string sValue = oValue.ToString();

                                        if (!string.IsNullOrEmpty(sValue))
                                        {
                                            string sColumn = sColumnNames[i];
                                            if (sColumn == null)
                                            {
                                                sColumn = dataReader.GetName(i).ToUpper();
                                                sColumnNames[i] = sColumn;
                                            }
                                            string sTranslationKey = sOriginalTable + "_" + sKeyString + "_" + sColumn;

                                            // never overwrite existing culture-specific column with parent translation
                                            if (!m_dictTranslations.ContainsKey(sTranslationKey))
                                            {
                                                // Within one LCID, duplicate keys also keep the
                                                // first row read.
                                                m_dictTranslations.Add(sTranslationKey, sValue);
                                            }
                                        }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are only traced. Entries added before the failure stay in the cache.
                Trace.WriteLine(ex.Message);
            }
            finally
            {
                if (sqlSelectCommand != null)
                {
                    sqlSelectCommand.Dispose();
                }
            }
        }
        #endregion

        /// <summary>
        /// Compare two translation tables for sorting by their descriptive text.
        /// </summary>
        /// <param name="x">The first table that needs sorting.</param>
        /// <param name="y">The second table that needs sorting.</param>
        /// <returns>An integer indicating the relative ordering of the two tables.</returns>
        private static int CompareTranslationTablesByName(TranslationTables x, TranslationTables y)
        {
            TypeConverter oConverter = TypeDescriptor.GetConverter(typeof(TranslationTables));

            string xString = oConverter != null ? (string)oConverter.ConvertTo(x, typeof(string)) : x.ToString();
            string yString = oConverter != null ? (string)oConverter.ConvertTo(y, typeof(string)) : y.ToString();

            // string.CompareTo compares using the current culture, so the order of tables can
            // differ between cultures.
            return xString.CompareTo(yString);
        }
    }
}
