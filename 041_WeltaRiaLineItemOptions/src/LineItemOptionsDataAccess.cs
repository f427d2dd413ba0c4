/*
 * Reads and writes the tables behind line item options extraction: it selects line item masters
 * still waiting for extraction, fetches their unit configuration and line item records, rewrites
 * LineItemOptions and bill-of-materials rows, saves drawings, records session logs and purges old
 * rows. Instance members hold the connection strings and decide which database a connection points
 * at, including a versioned product knowledge database cached per version and brand. Most database
 * work is in static methods that run on a SqlConnection supplied by the caller. BOM writes keep a
 * parent-before-child order: GetBOMTables builds an empty related schema, the caller fills it, and
 * UpdateBOMTables writes assemblies and then parts so their database-assigned IDs cascade into
 * child rows before those are sent. Several steps log errors to a file beside the assembly instead
 * of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Text;
using System.Transactions;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.Log;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.LineItemOptions
{
    /// <summary>
    /// Apart from the shared error log and its folder, the static methods use no class state. Those
    /// that call ExecuteNonQuery, ExecuteScalar or ExecuteReader directly need the connection
    /// already open; the adapter-based BOM methods can start from a closed one, because Fill and
    /// Update open and close it themselves.
    /// </summary>
    public class LineItemOptionsDataAccess : IDisposable
    {
        #region Constants and Fields

        /// <summary>
        /// Written in the folder holding this assembly, either through the LogUtility created in
        /// Initialize or, when that is missing, by WriteToTextFile.
        /// </summary>
        private const string ERROR_LOG_FILE = "LineItemOptionsExtract_Errors.log";

        private const string LOG_FILE = "LineItemOptionsExtract.log";
        private const string CRLF = "\r\n";
        /// <summary>
        /// Static, so every instance shares one error log and each constructor replaces it. It
        /// stays null until the first instance is built, and until then LogError writes the file
        /// directly.
        /// </summary>
        private static LogUtility m_oErrorLog;
        /// <summary>
        /// Set by Initialize and used by WriteToTextFile to build the full log file path.
        /// </summary>
        private static string m_sAppPath;
        /// <summary>
        /// Always created by the constructor, so LineItemOptionsConnection can return it as its
        /// fallback and the brand version lookup can run on it.
        /// </summary>
        public SqlServerRetry CenterpointOrFENMEROConnection;

        #endregion

        #region DatabaseConnections

        /**
         * CurrentBrandParadigmPlusPKVersionConnectionString is the connection to the 
         * versioned PK Database (e.g. Demo v23) for the current order brand id
         */
        private string m_sCurrentBrandParadigmPlusPKVersionConnectionString;
        /// <summary>
        /// Version of the product knowledge.
        /// </summary>
        private int m_iCurrentPKVersion = -1;

        /// <summary>
        /// Brand for which product knowledge will be used to load Unit configuration will be retrieved to be packed into the Line Items.
        /// </summary>
        private int m_iCurrentBrandID = -1;

        /**
         * ParadigmMasterConnectionString is the connection for the database that the user has selected
         * that contains the LineItemOptions table
         */
        private string ParadigmMasterConnectionString { get; set; }
        /// <summary>
        /// Taken from the Initial Catalog of the ParadigmMaster connection string in the
        /// constructor; stays null when no such string is given.
        /// </summary>
        public string ParadigmMasterDatabaseName { get; private set; }

        /**
         * ParadigmPlusConnectionString is the connection for Paradigm Plus (the generic database 
         * used by all brands that contains the BrandConfigurationVersions table)
         */
        private string ParadigmPlusConnectionString { get; set; }

        /// <summary>
        /// Use this where the ParadigmMaster database is required. It throws rather than falling
        /// back to the Centerpoint/FENMERO connection the way LineItemOptionsConnection does.
        /// </summary>
        public SqlServerRetry ParadigmMasterConnection
        {
            // A missing ParadigmMaster string throws here instead of quietly handing back the
            // fallback connection.
            get
            {
                if(String.IsNullOrEmpty(ParadigmMasterConnectionString))
                {
                    throw new Exception("No ParadigmMaster database specified, but the ParadigmMaster database is required.");
                }

                // Because the string is known to be set at this point, LineItemOptionsConnection
                // always takes its branch that builds a new SqlServerRetry, so each read of this
                // property gives a fresh object.
                return LineItemOptionsConnection;
            }
        }

        //The DB to use to store the Line Item Options. Use the ParadigmMaster connection string if set,
        //otherwise use the Centerpoint connection string
        public SqlServerRetry LineItemOptionsConnection
        {
            get
            {
                // A null or empty ParadigmMaster string means the line item options are kept in
                // the database behind CenterpointOrFENMEROConnection, and that shared instance is
                // returned.
                if(String.IsNullOrEmpty(ParadigmMasterConnectionString))
                {
                    return this.CenterpointOrFENMEROConnection;
                }

                // Built anew on every read rather than cached.
                return new SqlServerRetry(ParadigmMasterConnectionString);
            }
        }

        #endregion

        #region constructor(s)

/// <summary>
/// The first string is always wrapped in a SqlServerRetry; the other two are stored as given, and
/// empty values turn off the ParadigmMaster and product knowledge paths. Initialize runs last and
/// only sets up the shared error log.
/// </summary>
public LineItemOptionsDataAccess(string centerpointOrFENMEROConnectionString, string paradigmMasterConnectionString, string paradigmPlusConnectionString)
        {
            this.CenterpointOrFENMEROConnection = new SqlServerRetry(centerpointOrFENMEROConnectionString);

            this.ParadigmMasterConnectionString = paradigmMasterConnectionString;
            if(!String.IsNullOrEmpty(paradigmMasterConnectionString))
            {
                // Parsing with SqlConnectionStringBuilder here means a malformed ParadigmMaster
                // string fails when the object is constructed, not at first use.
                SqlConnectionStringBuilder conBuilder = new SqlConnectionStringBuilder(paradigmMasterConnectionString);
                ParadigmMasterDatabaseName = conBuilder.InitialCatalog;
            }

            this.ParadigmPlusConnectionString = paradigmPlusConnectionString;

            this.Initialize();
        }
        #endregion

        #region IDisposable implementation

        public void Dispose()
        {
        }

        #endregion

        //Currently only used for Paradigm Measure as that is the only app that uses Product Knowledge versions
        public SqlConnection GetBrandParadigmPlusVersionConnection(int pkVersion, int configuratorType, int brandID, ref BrandList allBrands)
        {
            // Resolves a connection string for the versioned product knowledge database and caches
            // it in the instance. Null is returned without an error when pkVersion is not
            // positive, brandID is negative, ParadigmPlus is not configured, or the brand is not
            // in the list. The caller gets an unopened SqlConnection and owns it.
            string sConnection = string.Empty;
            SqlConnection sqlConnection = null;

            // Both cache fields start at -1 and pkVersion must be above zero to get here, so the
            // first accepted call never matches the cache and always resolves.
            if ((pkVersion > 0) && (brandID >= 0) && (!( string.IsNullOrEmpty(ParadigmPlusConnectionString))))
            {
                int iConnectionVersion = pkVersion;

                //if the version or brand ID changed then go create a new connection to the brand's PK database
                if ((this.m_iCurrentPKVersion != pkVersion) || (this.m_iCurrentBrandID != brandID))
                {
                    if (brandID == 0)
                    {
                        //use the generic PK database (UnversionedPK)
                        sConnection = this.ParadigmPlusConnectionString;
                    }
                    else
                    {
                        // The brand list is loaded only when the caller passes null, and it goes
                        // back through the ref parameter so later calls can skip that query.
                        if (allBrands == null)
                            allBrands = BrandsHelper.GetBrands(this.ParadigmPlusConnectionString, true, BrandStatus.Active, false, null);

                        Brand brand = allBrands.Find(brandID);
                        // An unknown brand leaves sConnection empty: nothing is cached, null is
                        // returned, and the next call with the same pair tries the lookup again.
                        if (brand != null)
                        {
                            //need the call to SetSqlConnectionFromParadigmConnection to get around SecurityAccountName not being set in PowerUser mode -- Centerpoint doesn't send this value
                            brand.SetSqlConnectionFromParadigmConnection(this.ParadigmPlusConnectionString);

                            //use the PK database for this brand
                            sConnection = brand.SqlConnectionString;
                        }
                    }

                    //if we found a connection then get the current brand's PK version
                    if (!string.IsNullOrEmpty(sConnection))
                    {

                        // The lookup runs on the Centerpoint/FENMERO connection with retry. The
                        // brand's own database is not used for it, even though its string is
                        // already known.
                        iConnectionVersion = this.CenterpointOrFENMEROConnection.ExecuteWithRetry((c) => { return BrandsHelper.GetBrandPKVersion((int)configuratorType, pkVersion, brandID, c); });

                        //if we found a brand version then set the connection data to use it
                        if (iConnectionVersion > 0)
                        {
                            SqlConnectionStringBuilder conBuilder = new SqlConnectionStringBuilder(sConnection);

                            string sDatabase = conBuilder.InitialCatalog;
                            // Appends the resolved version to the database name, e.g. an Initial
                            // Catalog of Demo with version 23 becomes Demo23 in the connection
                            // string.
                            sConnection = sConnection.Replace(sDatabase, sDatabase + iConnectionVersion.ToString());

                            // The cache is written only after a successful resolution, so the
                            // throw below leaves the previous cache untouched.
                            m_iCurrentPKVersion = pkVersion;
                            m_iCurrentBrandID = brandID;
                            m_sCurrentBrandParadigmPlusPKVersionConnectionString = sConnection; //Keep track of the current databases
                        }
                        else
                        {
                            // A zero or negative version from the lookup is a failure; there is no
                            // fallback to the unversioned database.
                            throw new Exception("Failed to find the versioned PK database for configurator type " + configuratorType + ", brand " + brandID + ", version " + pkVersion);
                        }
                    }
                }
                else
                {
                    //Use the existing connection string
                    sConnection = this.m_sCurrentBrandParadigmPlusPKVersionConnectionString;
                }
            }

            // Still empty when the guard at the top rejected the call or the brand was not found,
            // in which case null is returned.
            if(!string.IsNullOrEmpty(sConnection))
            {
                sqlConnection = new SqlConnection(sConnection);
            }

            return sqlConnection;
        }

        #region Database Interaction

        /// <summary>
        /// Removes all bill-of-materials rows tied to the given line items. The IDs are written
        /// into the SQL as a quoted list; for example, two GUIDs become
        /// '&lt;first&gt;','&lt;second&gt;'. An empty list sends no statements.
        /// </summary>
        public static void DeleteBOMDataForLines(SqlConnection connection, int commandTimeout, List<Guid> lineItemIDs)
        {
            string deleteCommandText;
            string lineItemIDList = "";

            foreach(Guid liGuid in lineItemIDs)
            {
                if(lineItemIDList.Length > 0)
                    lineItemIDList += ",'" + liGuid + "'";
                else
                    lineItemIDList = "'" + liGuid + "'";
            }
            if(lineItemIDList.Length > 0)
            {
                // Every statement reaches its rows through BOMAssemblies by LineItemID, and part
                // instructions through BOMParts. Children are therefore deleted before their
                // parents; deleting BOMAssemblies or BOMParts earlier would empty the subqueries
                // and leave the child rows behind.
                deleteCommandText = "DELETE FROM BOMPartInstructions WHERE PartID in (SELECT PartID FROM BOMParts WHERE ParentAssmID in (SELECT AssemblyID FROM BOMAssemblies WHERE LineItemID in (" + lineItemIDList + ")))";



                // One command object is reused with only its text swapped, so all five deletes
                // share the connection and the timeout.
                SqlCommand command = new SqlCommand(deleteCommandText, connection) {CommandType = CommandType.Text, CommandTimeout = commandTimeout};

                command.ExecuteNonQuery();



                deleteCommandText = "DELETE FROM BOMParts WHERE ParentAssmID in (SELECT AssemblyID FROM BOMAssemblies WHERE LineItemID in (" + lineItemIDList + "))";

                command.CommandText = deleteCommandText;

                command.ExecuteNonQuery();



                deleteCommandText = "DELETE FROM BOMRoutings WHERE ParentAssmID in (SELECT AssemblyID FROM BOMAssemblies WHERE LineItemID in (" + lineItemIDList + "))";

                command.CommandText = deleteCommandText;

                command.ExecuteNonQuery();



                deleteCommandText = "DELETE FROM BOMAssemblyInstructions WHERE AssemblyID in (SELECT AssemblyID FROM BOMAssemblies WHERE LineItemID in (" + lineItemIDList + "))";

                command.CommandText = deleteCommandText;

                command.ExecuteNonQuery();



                // Runs last, once nothing else is found through these assemblies.
                deleteCommandText = "DELETE FROM BOMAssemblies WHERE LineItemID in (" + lineItemIDList + ")";

                command.CommandText = deleteCommandText;

                command.ExecuteNonQuery();
            }


        }

        /// <summary>
        /// Builds an empty DataSet shaped like the five BOM tables, which the caller fills and
        /// later passes to UpdateBOMTables.
        /// </summary>
        public static DataSet GetBOMTables(SqlConnection connection, int commandTimeout)
        {
            // WHERE 1=0 returns no rows but still gives each table's columns.
            const string query = "SELECT * FROM {0} WHERE 1=0";
            DataSet bomTables = null;

            bomTables = new DataSet();

            var sqlCommand = new SqlCommand(query.Replace("{0}", "BOMAssemblies"), connection) {CommandType = CommandType.Text, CommandTimeout = commandTimeout};

            var sqlDataAdapter = new SqlDataAdapter(sqlCommand);
            // ReSharper disable once ObjectCreationAsStatement
            new SqlCommandBuilder(sqlDataAdapter);
            // AddWithKey also copies primary key information from the database into each filled
            // table.
            sqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

            // Each table reuses the same adapter and command with only the table name swapped
            // in, so all the schemas come from one connection and one timeout.
            AddTableToDataSet("BOMAssemblies", query, sqlDataAdapter, sqlCommand, ref bomTables);
            // The DataSet starts empty, so AddTableToDataSet adds BOMAssemblies here, once.
            AddTableToDataSet("BOMAssemblyInstructions", query, sqlDataAdapter, sqlCommand, ref bomTables);
            AddTableToDataSet("BOMParts", query, sqlDataAdapter, sqlCommand, ref bomTables);
            AddTableToDataSet("BOMPartInstructions", query, sqlDataAdapter, sqlCommand, ref bomTables);
            AddTableToDataSet("BOMRoutings", query, sqlDataAdapter, sqlCommand, ref bomTables);

            // Relations.Add also creates a unique constraint on the parent column and a foreign
            // key constraint on the child column. The foreign key's default update rule cascades,
            // so when UpdateBOMTables replaces an AssemblyID with the database's value, the
            // matching ParentAssemblyID, AssemblyID and ParentAssmID values in child rows follow.
            // This relation links assemblies to their parent assemblies in the same table.
            bomTables.Relations.Add(bomTables.Tables["BOMAssemblies"].Columns["AssemblyID"], bomTables.Tables["BOMAssemblies"].Columns["ParentAssemblyID"]);

            bomTables.Relations.Add(bomTables.Tables["BOMAssemblies"].Columns["AssemblyID"], bomTables.Tables["BOMAssemblyInstructions"].Columns["AssemblyID"]);
            bomTables.Relations.Add(bomTables.Tables["BOMAssemblies"].Columns["AssemblyID"], bomTables.Tables["BOMParts"].Columns["ParentAssmID"]);
            bomTables.Relations.Add(bomTables.Tables["BOMAssemblies"].Columns["AssemblyID"], bomTables.Tables["BOMRoutings"].Columns["ParentAssmID"]);

            // The same cascade for parts: a PartID written back after insert reaches
            // BOMPartInstructions.
            bomTables.Relations.Add(bomTables.Tables["BOMParts"].Columns["PartID"], bomTables.Tables["BOMPartInstructions"].Columns["PartID"]);

            return bomTables;
        }

        /// <summary>
        /// Sends the pending rows of a DataSet from GetBOMTables. Assemblies go first so their new
        /// IDs cascade into assembly instructions, routings and parts before those tables are sent.
        /// Parts go next so their new IDs reach part instructions, which are written last.
        /// </summary>
        public static void UpdateBOMTables(SqlConnection connection, int commandTimeout, DataSet bomTables)
        {
            const string query = "SELECT * FROM {0} WHERE 1=0";

            AddBomAssemblyRecordToDatabaseAndUpdateKeys(connection,bomTables,commandTimeout);

            AddRecordsToDatabaseTable(query, "BOMAssemblyInstructions", connection, bomTables,commandTimeout);
            AddRecordsToDatabaseTable(query, "BOMRoutings", connection, bomTables, commandTimeout);

            AddBomPartRecordToDatabaseAndUpdateKeys(connection, bomTables, commandTimeout);

            AddRecordsToDatabaseTable(query, "BOMPartInstructions", connection, bomTables, commandTimeout);
        }

        /// <summary>
        /// Deletes every LineItemOptions row for the listed line items. The ID list is built the
        /// same way as in DeleteBOMDataForLines, and an empty list sends nothing.
        /// </summary>
        public static void DeleteLIOptions(SqlConnection connection, int commandTimeout, List<Guid> lineItemIDs)
        {
            string deleteCommandText;
            string lineItemIDList = "";

            foreach(Guid liGuid in lineItemIDs)
            {
                if(lineItemIDList.Length > 0)
                    lineItemIDList += ",'" + liGuid + "'";
                else
                    lineItemIDList = "'" + liGuid + "'";
            }

            if(lineItemIDList.Length > 0)
            {
                deleteCommandText = "DELETE FROM LineItemOptions WHERE LineItemID in (" + lineItemIDList + ")";

                SqlCommand command = new SqlCommand(deleteCommandText, connection) {CommandType = CommandType.Text, CommandTimeout = commandTimeout};

                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns, through the ref parameters, an empty DataTable with the LineItemOptions columns
        /// and keys plus the adapter that filled it, so the caller can add rows of the right shape.
        /// </summary>
        public static void GetLIOptionsSchemaInformation(SqlConnection connection, int commandTimeout, ref DataTable lineItemOptionsSchema, ref SqlDataAdapter lineItemOptionsDataAdapter)
        {
            const string query = "SELECT * FROM LineItemOptions WHERE 1=0";

            SqlCommand command = new SqlCommand(query, connection) {CommandType = CommandType.Text, CommandTimeout = commandTimeout};

            lineItemOptionsDataAdapter = new SqlDataAdapter(command);
            lineItemOptionsDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

            lineItemOptionsSchema = new DataTable();
            lineItemOptionsDataAdapter.Fill(lineItemOptionsSchema);
        }

        /// <summary>
        /// Writes the pending changes of a LineItemOptions table as batched SQL text instead of one
        /// command per row. Column 0 is treated as the ID and the rest are written by position, so
        /// dtLIOptions must follow the table's column order, as a table filled by
        /// GetLIOptionsSchemaInformation does. Rows that are Unchanged or Detached are skipped.
        /// </summary>
        public static void UpdateLineItemOptions(SqlConnection connection, int commandTimeout, DataTable dtLIOptions)
        {
            bool firstAdd = true;
            StringBuilder insertCommandText = new StringBuilder();
            StringBuilder updateCommandText = new StringBuilder();
            StringBuilder deleteCommandText = new StringBuilder();

            // All batches share one ReadCommitted transaction; if anything throws before Complete,
            // disposing the scope rolls every batch back.
            using(TransactionScope liTransactionScope = new TransactionScope(TransactionScopeOption.Required, new TransactionOptions {IsolationLevel = System.Transactions.IsolationLevel.ReadCommitted}))
            {
                // A connection opened outside the scope does not join it on its own, so it is
                // enlisted here explicitly.
                connection.EnlistTransaction(Transaction.Current);

                foreach(DataRow drLIOptions in dtLIOptions.Rows)
                {
                    // The current values of a deleted row can no longer be read, so its ID comes
                    // from the original version.
                    string id = GetFieldValue(drLIOptions.RowState == DataRowState.Deleted ? drLIOptions[0, DataRowVersion.Original] : drLIOptions.ItemArray[0]);

                    switch(drLIOptions.RowState)
                    {
                        case DataRowState.Added:
                            // The first added row in a batch writes the header with the column
                            // list; later rows append UNION ALL SELECT, giving INSERT INTO
                            // [LineItemOptions] ([ID], [A]) SELECT 'id1', 'a1' UNION ALL SELECT
                            // 'id2', 'a2'.
                            if(firstAdd)
                            {
                                insertCommandText.Append("INSERT INTO [LineItemOptions] ([ID]");

                                for(int iLoop = 1; iLoop < drLIOptions.ItemArray.Length; iLoop++)
                                {
                                    insertCommandText.Append(", [" + dtLIOptions.Columns[iLoop].ColumnName + "]");
                                }

                                insertCommandText.Append(")\nSELECT ");
                                firstAdd = false;
                            }
                            else
                            {
                                insertCommandText.Append(" UNION ALL SELECT ");
                            }

                            insertCommandText.Append(id);

                            for(int iLoop = 1; iLoop < drLIOptions.ItemArray.Length; iLoop++)
                            {
                                insertCommandText.Append(", " + GetFieldValue(drLIOptions.ItemArray[iLoop]));
                            }

                            break;
                        case DataRowState.Deleted:
                            // Deletes and updates are separate statements ended by semicolons,
                            // each keyed on the quoted ID.
                            deleteCommandText.AppendLine("DELETE FROM [LineItemOptions] WHERE [ID] = " + id + ";");
                            break;
                        case DataRowState.Modified:
                            updateCommandText.Append("UPDATE [LineItemOptions] SET ");

                            for(int iLoop = 1; iLoop < drLIOptions.ItemArray.Length; iLoop++)
                            {
                                if(iLoop > 1) updateCommandText.Append(", ");

                                updateCommandText.Append("[" + dtLIOptions.Columns[iLoop].ColumnName + "] = " + GetFieldValue(drLIOptions.ItemArray[iLoop]));
                            }

                            updateCommandText.AppendLine(" WHERE [ID] = " + id + ";");
                            break;
                    }

                    // When a batch grows past 32768 characters it is sent and cleared. The insert
                    // batch also resets firstAdd because the next added row needs a fresh header,
                    // not a UNION ALL continuation.
                    if(insertCommandText.Length > 32768)
                    {
                        SendCommand(insertCommandText, connection);
                        firstAdd = true; // we want to dump out the next insert statement if there is one.
                    }

                    if(updateCommandText.Length >= 32768)
                    {
                        SendCommand(updateCommandText, connection);
                    }

                    if(deleteCommandText.Length >= 32768)
                    {
                        SendCommand(deleteCommandText, connection);
                    }
                }

                // Leftover text is sent as inserts, then updates, then deletes; size-triggered
                // flushes inside the loop may already have run in a different order.
                if(insertCommandText.Length > 0) SendCommand(insertCommandText, connection);
                if(updateCommandText.Length > 0) SendCommand(updateCommandText, connection);
                if(deleteCommandText.Length > 0) SendCommand(deleteCommandText, connection);

                // Commits the work; without this call, disposing the scope rolls it back.
                liTransactionScope.Complete();
            }
        }

        /// <summary>
        /// Removes session log rows that started before purgeDate and LineItemOptions rows created
        /// before it. The returned count covers only the LineItemOptions delete.
        /// </summary>
        public static int PurgeLineItemOptionsTables(SqlConnection openSQlConnection, DateTime purgeDate)
        {
            if(openSQlConnection.State != ConnectionState.Open)
            {
                throw new ArgumentException("You must pass in an open SQL connection");
            }

            using(SqlCommand command = new SqlCommand("DELETE FROM [LineItemOptionsSessionLog] WHERE StartTime < @PurgeDate", openSQlConnection))
            {
                command.CommandType = CommandType.Text;
                command.Parameters.Add(new SqlParameter("@PurgeDate", purgeDate));
                command.ExecuteNonQuery();
            }

            using(SqlCommand command = new SqlCommand("DELETE FROM [LineItemOptions] WHERE CreationTimeStamp < @PurgeDate", openSQlConnection))
            {
                command.CommandType = CommandType.Text;
                command.Parameters.Add(new SqlParameter("@PurgeDate", purgeDate));
                return command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// ExecuteScalar gives null when no quote matches and DBNull for a NULL column. DBNull
        /// becomes an empty string that TryParse rejects, so both cases return DateTime.MinValue.
        /// </summary>
        public static DateTime GetQuoteLastModified(SqlConnection connection, Guid quoteID)
        {
            string commandText = "SELECT QuoteLastModified From Quotes WHERE QuoteID = @QuoteID";
            DateTime greatestQuoteLastModified = DateTime.MinValue;
            using(SqlCommand command = new SqlCommand(commandText, connection))
            {
                command.CommandType = CommandType.Text;
                command.Parameters.AddWithValue("@QuoteID", quoteID);
                DateTime tempDateTime = DateTime.Today;

                object temp = command.ExecuteScalar();
                if(temp != null && DateTime.TryParse(temp.ToString(), out tempDateTime))
                {
                    greatestQuoteLastModified = tempDateTime;
                }
            }

            return greatestQuoteLastModified;
        }

        /// <summary>
        /// Gives the latest GreatestQuoteLastModified recorded by any session. MAX over an empty
        /// table returns NULL, and the result then stays at the value from
        /// MinValueForSmallDateTime. A query failure is logged and returns that same value instead
        /// of throwing.
        /// </summary>
        public static DateTime GetGreatestQuoteLastModifiedFromSessions(SqlConnection connection)
        {
            DateTime greatestQuoteLastModified = new DateTime();
            greatestQuoteLastModified = greatestQuoteLastModified.MinValueForSmallDateTime();
            try
            {
                using(SqlCommand command = new SqlCommand("SELECT MAX(GreatestQuoteLastModified) From LineItemOptionsSessionLog", connection))
                {
                    command.CommandType = CommandType.Text;
                    DateTime tempDateTime = DateTime.Today;
                    object temp = command.ExecuteScalar();
                    if(temp != null && DateTime.TryParse(temp.ToString(), out tempDateTime))
                    {
                        greatestQuoteLastModified = tempDateTime;
                    }
                }
            }
            catch(Exception ex)
            {
                LogError("Error getting GreatestQuoteLastModified record", ex);
            }

            return greatestQuoteLastModified;
        }

        /// <summary>
        /// Records one extraction run, with EndTime taken from the clock when the insert runs.
        /// Failures are logged and swallowed, so the caller is not told when the record is missing.
        /// </summary>
        public static void AddSessionLog(SqlConnection connection, DateTime startTime, int limsProcessed, DateTime greatestQuoteLastModified)
        {
            try
            {
                using(SqlCommand command = new SqlCommand("INSERT INTO  LineItemOptionsSessionLog (StartTime, EndTime, LineItemMastersProcessed, GreatestQuoteLastModified) VALUES (@StartTime, @EndTime, @LineItemMastersProcessed, @GreatestQuoteLastModified)", connection))
                {
                    command.Parameters.Add(new SqlParameter("@StartTime", startTime));
                    command.Parameters.Add(new SqlParameter("@EndTime", DateTime.Now));
                    command.Parameters.Add(new SqlParameter("@LineItemMastersProcessed", limsProcessed));
                    command.Parameters.Add(new SqlParameter("@GreatestQuoteLastModified", greatestQuoteLastModified));
                    command.ExecuteNonQuery();
                }
            }
            catch(Exception ex)
            {
                LogError("Error adding session log record", ex);
            }
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Turns a value into a SQL literal for the text built by UpdateLineItemOptions. Null and
        /// DBNull become NULL; everything else, numbers included, is quoted after passing through
        /// MakeSQLStatementSafeQuotesAllowed.
        /// </summary>
        private static string GetFieldValue(object Field)
        {
            if(Field == null || DBNull.Value.Equals(Field))
            {
                return "NULL";
            }

            if(Field.GetType() == typeof(DateTime))
            {
                // The fixed yyyyMMdd HH:mm:ss.fff form with the invariant culture keeps the
                // literal independent of the machine's regional settings, and SQL Server reads the
                // unseparated date form regardless of its language setting.
                return "'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(((DateTime)Field).ToString("yyyyMMdd HH:mm:ss.fff", CultureInfo.InvariantCulture)) + "'";
            }

            return "'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(Field.ToString()) + "'";
        }

        private static void SendCommand(StringBuilder commandText, SqlConnection connection)
        {
            // Uses a fixed 300-second timeout, not the commandTimeout passed to
            // UpdateLineItemOptions.
            SqlCommand command = new SqlCommand(commandText.ToString(), connection) { CommandTimeout = 300 };

            command.ExecuteNonQuery();

            // Clearing the builder lets the caller keep appending to the same object for the next
            // batch.
            commandText.Length = 0;
        }

        #endregion

        #region Line Item Options Extraction

        #region Select Line Items

        /// <summary>
        /// Selects line item masters whose options have not been extracted yet, with their quote
        /// ID, quote status and quote last-modified time.
        /// </summary>
        public static List<LineItemMasterForExtract> GetLineItemMastersForLineItemOptionExtract(SqlConnection connection, int commandTimeout,
                                                                                                int rowCount, List<int> quoteStatusList,
                                                                                                DateTime lastModifiedProcessed, bool skipProcessingOldLines)
        {
            List<LineItemMasterForExtract> LineItemMasterList = new List<LineItemMasterForExtract>();

            string commandText = string.Empty;

            commandText += "SELECT ";
            // TOP is added only when rowCount is positive; zero or less returns every match.
            if(rowCount > 0)
            {
                commandText += "TOP " + rowCount + " ";
            }

            commandText += "LIM.LineItemMasterID, LIM.QuoteID, Q.Status, Q.QuoteLastModified ";


            commandText += "FROM Quotes AS Q INNER JOIN LineItemMaster AS LIM ON Q.QuoteID = LIM.QuoteID ";

            // When set, only masters whose stored QuoteLastModified equals the quote's, and whose
            // quote changed at or after lastModifiedProcessed, are joined. On an inner join these
            // ON conditions filter just as a WHERE clause would.
            if(skipProcessingOldLines)
            {
                commandText += "AND Q.QuoteLastModified = LIM.QuoteLastModified ";
                commandText += "AND Q.QuoteLastModified >= @LastModifiedProcessed ";
            }

            // A NULL flag counts the same as NotStarted.
            commandText += "WHERE (LIM.LineItemOptionsExtracted = " + ((int) LineItemOptionsExtractedStatus.NotStarted) + " ";
            commandText += "OR LIM.LineItemOptionsExtracted IS NULL) ";
            // Only masters for this one configurator ID are selected.
            commandText += "AND LIM.ConfiguratorID = '201891C3-47B7-4B32-926F-68FA57E4834F' ";

            // Status values are written inline; for example, a list of 1 and 3 gives AND (Q.Status
            // IN (1,3)). A null or empty list applies no status filter.
            if(quoteStatusList != null && quoteStatusList.Count > 0)
            {
                commandText += "AND (Q.Status IN (";
                for(int iLoop = 0; iLoop < quoteStatusList.Count; iLoop++)
                {
                    commandText += quoteStatusList[iLoop];
                    if(iLoop < quoteStatusList.Count - 1)
                    {
                        commandText += ",";
                    }
                }
                commandText += ")) ";
            }

            // Sorts oldest quote first, so with TOP the earliest changes at or after
            // lastModifiedProcessed come back. Outside this mode no order is set, and TOP keeps
            // whichever rows the server returns first.
            if(skipProcessingOldLines)
            {
                commandText += "ORDER BY Q.QuoteLastModified";
            }

            SqlCommand command = new SqlCommand(commandText, connection) { CommandTimeout = commandTimeout, CommandType = CommandType.Text };

            if(skipProcessingOldLines)
            {
                command.Parameters.AddWithValue("@LastModifiedProcessed", lastModifiedProcessed);
            }

            using(SqlDataReader reader = command.ExecuteReader())
            {
                while(reader.Read())
                {
                    LineItemMasterForExtract liMaster = new LineItemMasterForExtract
                            {
                                LineItemMasterID = (Guid)reader["LineItemMasterID"],
                                QuoteID = (Guid)reader["QuoteID"],
                                Status = Convert.ToInt32(reader["Status"])
                            };

                    // A NULL quote time is replaced by the value from MinValueForSmallDateTime, so
                    // the field is always set.
                    if(reader["QuoteLastModified"] != DBNull.Value)
                    {
                        liMaster.QuoteLastModified = Convert.ToDateTime(reader["QuoteLastModified"]);
                    }
                    else
                    {
                        DateTime dateTime = new DateTime();
                        dateTime = dateTime.MinValueForSmallDateTime();
                        liMaster.QuoteLastModified = dateTime;
                    }

                    LineItemMasterList.Add(liMaster);
                }
            }

            return LineItemMasterList;
        }

        /// <summary>
        /// Lists LineItemOptions IDs whose line items are canceled or deleted. An empty
        /// lineItemOptionsDatabase uses the table in the connection's own database; otherwise a
        /// three-part name such as Master.dbo.lineitemoptions reads the table from another database
        /// on the same server.
        /// </summary>
        public static List<Guid> GetListOfOrphanedAndCanceledLineItemOptionsToBeRemoved(SqlConnection connection, int commandTimeout, Guid quoteID, string lineItemOptionsDatabase)
        {
            List<Guid> lineItemOptionsToRemove = new List<Guid>();
            string lineItemOptionsDB = String.IsNullOrEmpty(lineItemOptionsDatabase) ? "lineitemoptions" : lineItemOptionsDatabase + ".dbo.lineitemoptions";

            var selectcommand = new SqlCommand
                    {
                        Connection = connection,
                        CommandTimeout = commandTimeout
                    };


            string liSelectCommandText;
            // Guid.Empty scans every option and also catches orphans: the LEFT OUTER JOIN leaves
            // LineItemID NULL when no line item exists. A specific quote uses inner joins, so its
            // orphans are not returned.
            if (quoteID == Guid.Empty )
            {
                liSelectCommandText = "SELECT LIO.ID " +
                        "FROM " + lineItemOptionsDB + " LIO LEFT OUTER JOIN LineItems ON LineItems.LineItemID = LIO.LineItemID " +
                        "WHERE LineItems.LineItemID IS NULL OR LineItems.CanceledTiny = 1 OR LineItems.Deleted = 1";
            }
            else
            {
                liSelectCommandText = "SELECT LIO.ID " +
                        "FROM " + lineItemOptionsDB + " LIO INNER JOIN LineItems ON LineItems.LineItemID = LIO.LineItemID " +
                        "INNER JOIN LineItemMaster ON LineItemMaster.LineItemMasterID = LineItems.LineItemMasterID " +
                        "INNER JOIN Quotes ON Quotes.QuoteID = LineItemMaster.QuoteID " +
                        "WHERE (LineItems.CanceledTiny = 1 OR LineItems.Deleted = 1) AND Quotes.QuoteID = @QuoteID";

                selectcommand.Parameters.AddWithValue("@QuoteID", quoteID);
            }

            selectcommand.CommandText = liSelectCommandText;

            using (SqlDataReader reader = selectcommand.ExecuteReader())
            {
                while (reader.Read())
                {
                    lineItemOptionsToRemove.Add(new Guid(reader["ID"].ToString()));
                }
            }
            return lineItemOptionsToRemove;
        }

        /// <summary>
        /// Sets the extraction flag of one master, the same column that
        /// GetLineItemMastersForLineItemOptionExtract filters on; the status is sent as a tinyint.
        /// </summary>
        public static void SetLIMLineItemOptionsExtracted(SqlConnection connection, int commandTimeout, Guid lineItemMasterID, LineItemOptionsExtractedStatus status)
        {
            SqlCommand updateCommand = new SqlCommand("UPDATE LineItemMaster SET LineItemOptionsExtracted = @Status WHERE LineItemMasterID = @LineItemMasterID", connection) { CommandTimeout = commandTimeout };

            SqlParameter paramAddress = new SqlParameter("@Status", SqlDbType.TinyInt) { Value = (int)status };
            updateCommand.Parameters.Add(paramAddress);

            paramAddress = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier) { Value = lineItemMasterID };
            updateCommand.Parameters.Add(paramAddress);

            updateCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Runs dbo.GetUnitConfigurationForLIM and reads both results from output parameters. The
        /// configuration comes back as null when the procedure returns none.
        /// </summary>
        public static void GetLIMUnitConfiguration(SqlConnection connection, int commandTimeout, Guid lineItemMasterID, out byte[] unitConfiguration, out bool hashingUsed)
        {
            SqlCommand command = new SqlCommand("dbo.GetUnitConfigurationForLIM", connection) { CommandType = CommandType.StoredProcedure, CommandTimeout = commandTimeout };

            SqlParameter paramLIMID = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier) { Value = lineItemMasterID };
            command.Parameters.Add(paramLIMID);

            SqlParameter unitConfigurationParameter = new SqlParameter("@UnitConfigurationComp", SqlDbType.VarBinary, Int32.MaxValue) { Direction = ParameterDirection.Output };
            command.Parameters.Add(unitConfigurationParameter);

            SqlParameter hashingUsedParameter = new SqlParameter("@HashingUsed", SqlDbType.Bit) { Direction = ParameterDirection.Output };
            command.Parameters.Add(hashingUsedParameter);

            command.ExecuteNonQuery();

            object UnitConfiguration = unitConfigurationParameter.Value;
            unitConfiguration = UnitConfiguration == null || UnitConfiguration == DBNull.Value ? null : (byte[])UnitConfiguration;

            hashingUsed = Convert.ToBoolean(hashingUsedParameter.Value);
        }

        #endregion

        #region Line Item Record Reader

        /// <summary>
        /// Returns one DataTable per result set of dbo.GetLineItemRecords for the given ID list
        /// string; the adapter's Fill runs the command and collects those tables.
        /// </summary>
        public static DataSet GetLineItemRecords(SqlConnection connection, string listOfLineItemIDs, int timeoutPeriod)
        {
            using(SqlCommand command = new SqlCommand("dbo.GetLineItemRecords", connection))
            {
                command.CommandType = CommandType.StoredProcedure;
                command.CommandTimeout = timeoutPeriod;
                command.Parameters.AddWithValue("@ListOfLineItemIDs", listOfLineItemIDs);

                command.ExecuteNonQuery();

                using(SqlDataAdapter lineItemOptionsDataAdapter = new SqlDataAdapter(command))
                {
                    DataSet ds = new DataSet();
                    lineItemOptionsDataAdapter.Fill(ds);

                    return ds;
                }
            }
        }

        #endregion

        #region Unit Drawing Images

        /// <summary>
        /// Saves a line item's drawing either as a rendered PNG file or as raw bytes in the
        /// database, depending on ExportLineItemImagesMethod; any other value does nothing. Null or
        /// empty data is logged and skipped.
        /// </summary>
        public static void SaveLineItemUnitDrawingImageOverlay(SqlConnection connection, LineItemOptionsConfig configurationData, Guid lineItemID, byte[] imageData)
        {
            if(imageData == null || (imageData != null && imageData.Length == 0))
            {
                LogError("Could not save Line Item Unit Drawing Image Overlay for line item '" + lineItemID + "'. Ensure that the line item has images associated with it.", null);
                return;
            }

            switch(configurationData.ExportLineItemImagesMethod)
            {
                case (int)LineItemOptionsConfig.ExportLineItemImagesMethodType.Filesystem:

                    // The file is named after the line item ID inside the configured folder,
                    // giving <folder>\<lineItemID>.png.
                    var fileName = Path.Combine(configurationData.ExportLineItemImagesFilePath, lineItemID.ToString());

                    //render and save the image
                    var oDrawer = new RenderDrawing
                                      {
                                          //Call this here to reset these values rather than relying completely on the constructor resetting them
                                          RemoveLeadingSpace = true,

                                          HideDimensions = configurationData.ExportLineItemImagesHideDimensions,
                                          HideTextPrimes = configurationData.ExportLineItemImagesHideText,
                                          Margin = configurationData.ExportLineItemImagesMargin
                                      };

                    try
                    {
                        // The bytes are unzipped and converted into drawing primes before
                        // rendering. If that fails, the error is logged and drawing still goes
                        // ahead with whatever primes the drawer holds.
                        oDrawer.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(DrawingPrimesSerialization(imageData));
                    }
                    catch(Exception ex)
                    {
                        LogError("Exception while initializing LineItemOptionsExtractManager", ex);
                    }

                    // The bitmap size comes from the configured resolution, not from the drawing's
                    // own extent.
                    Image image = new Bitmap(configurationData.ExportLineItemImagesResolutionWidth, configurationData.ExportLineItemImagesResolutionHeight);
                    using(Graphics graphics = Graphics.FromImage(image))
                    {
                        oDrawer.DrawOnMe(graphics, image.Width, image.Height, true, true);
                    }

                    try
                    {
                        // An existing file is kept: the image is rendered either way but saved
                        // only when no file with that name exists.
                        if(!File.Exists(fileName + ".png"))
                        {
                            image.Save(fileName + ".png", ImageFormat.Png);
                        }
                    }
                    catch(Exception ex)
                    {
                        LogError("Exception while saving image", ex);
                    }
                    finally
                    {
                        // Disposed in finally so the bitmap is released whether or not saving
                        // failed.
                        image.Dispose();
                    }
                    break;

                case (int)LineItemOptionsConfig.ExportLineItemImagesMethodType.Database:

                    SqlCommand command = new SqlCommand("dbo.SaveLineItemUnitDrawingImageOverlay", connection)
                    {
                        CommandType = CommandType.StoredProcedure,
                        CommandTimeout = configurationData.CommandTimeOut
                    };

                    command.Parameters.AddWithValue("@LineItemID", lineItemID);
                    // In this mode the compressed bytes are stored as received, not the rendered
                    // image.
                    command.Parameters.AddWithValue("@LineItemImageOverlay", imageData);

                    command.ExecuteNonQuery();

                    break;
            }
        }

        #endregion

        /// <summary>
        /// Runs the named stored procedure with a hash code and check digit and returns the single
        /// binary value it yields; null means there is no data for that hash.
        /// </summary>
        public static byte[] LoadHashData(string storedProcedure, string hashCode, int checkDigit, SqlConnection connectionObject, int commandTimeOut)
        {
            object resultFromCommand;

            using(SqlCommand command = new SqlCommand(storedProcedure, connectionObject))
            {
                command.CommandTimeout = commandTimeOut;
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@CheckDigit", checkDigit);
                command.Parameters.AddWithValue("@HashCode", hashCode);

                resultFromCommand = command.ExecuteScalar();
            }

            //any returned value??
            if(resultFromCommand != null && resultFromCommand != DBNull.Value)
                return (byte[])resultFromCommand;  //yes - so return it

            // no - signal we don't have it
            return null;
        }

        #region Initialization/private methods

        /// <summary>
        /// Sets the static log folder and error log shared by all instances. A failure is passed to
        /// LogError, which then falls back to writing the file directly.
        /// </summary>
        private void Initialize()
        {
            try
            {
                //load various class level variables
                m_sAppPath = typeof(LineItemOptionsDataAccess).Assembly.Location;
                // The log folder is the folder holding this assembly; the file name is dropped.
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);

                m_oErrorLog = new LogUtility(m_sAppPath, ERROR_LOG_FILE, false);
            }
            catch(Exception ex)
            {
                LogError("Exception while initializing LineItemOptionsDataAccess", ex);
            }
        }

        /// <summary>
        /// Unzips compressed drawing primes into a stream; null or empty input gives null instead
        /// of an error.
        /// </summary>
        private static Stream DrawingPrimesSerialization(byte[] DrawingPrimesObject)
        {
            Stream s = null;

            if(DrawingPrimesObject != null && DrawingPrimesObject.Length != 0)
            {
                // only attempt to unzip the primes if they exist
                s = BaseSerializationHelper.ReadFully(Zip.UnZipDataByte(DrawingPrimesObject));
            }

            return s;
        }

        /// <summary>
        /// Prefixes the message with Error:, adds exception details when ex is given, and posts the
        /// result to the shared log, or appends it to the file when that log was never created.
        /// </summary>
        private static void LogError(string ErrorMessage, Exception ex)
        {
            string sErrMsg = "Error: " + ErrorMessage;

            if(ex != null)
            {
                sErrMsg += CRLF + "Exception detail: ";
                sErrMsg += LogUtility.GetMessageFromException(ex);
            }

            if(m_oErrorLog != null)
                m_oErrorLog.PostMessage(sErrMsg);
            else
                WriteToTextFile(ERROR_LOG_FILE, sErrMsg);
        }


        /// <summary>
        /// Appends one line stamped with the current time in brackets, creating the file on first
        /// use.
        /// </summary>
        private static void WriteToTextFile(string FileName, string FileText)
        {
            //Create The Filename with full path for Log File
            var oInfo = new FileInfo(m_sAppPath + @"\" + FileName);

            //Write the Log File
            StreamWriter oStreamWriter;
            if(!oInfo.Exists)
                oStreamWriter = oInfo.CreateText();
            else
                oStreamWriter = oInfo.AppendText();

            oStreamWriter.WriteLine("[" + DateTime.Now + "] " + FileText);
            oStreamWriter.Flush();
            oStreamWriter.Close();
        }

        private static void AddTableToDataSet(string tableName,
                                              string baseQuery,
                                              SqlDataAdapter sqlDataAdapter,
                                              SqlCommand command,
                                              ref DataSet bomTables)
        {
            // The table is named before Fill so GetBOMTables can find it by that name in the
            // DataSet.
            DataTable sqlDataTable = new DataTable(tableName);
            // Only the command text changes between calls; the adapter and command passed in are
            // reused for every table.
            command.CommandText = baseQuery.Replace("{0}", tableName);
            sqlDataAdapter.SelectCommand = command;
            sqlDataAdapter.Fill(sqlDataTable);
            bomTables.Tables.Add(sqlDataTable);
        }

        /// <summary>
        /// Sends the pending rows of one BOM table through commands that the attached
        /// SqlCommandBuilder derives from the SELECT. UpdateBOMTables calls it only after the
        /// parent table is written, so the foreign key values have already cascaded.
        /// </summary>
        private static void AddRecordsToDatabaseTable(string baseCommandText, string tableName, SqlConnection connection, DataSet bomTables,int CommandTimeout)
        {
            SqlCommand command = new SqlCommand(baseCommandText.Replace("{0}", tableName), connection) { CommandType = CommandType.Text, CommandTimeout = CommandTimeout };

            SqlDataAdapter sqlDataAdapter = new SqlDataAdapter(command);
            // ReSharper disable once ObjectCreationAsStatement
            new SqlCommandBuilder(sqlDataAdapter);
            sqlDataAdapter.Update(bomTables.Tables[tableName]);
        }

        /// <summary>
        /// Inserts BOMAssemblies rows with its own command that assigns the next AssemblyID as MAX
        /// plus one inside the INSERT. OUTPUT inserted.* combined with FirstReturnedRecord copies
        /// the stored row, new ID included, back into the DataRow; through the relations from
        /// GetBOMTables, that change updates the child rows.
        /// </summary>
        private static void AddBomAssemblyRecordToDatabaseAndUpdateKeys(SqlConnection connection, DataSet bomTables, int CommandTimeout)
        {
            SqlCommand sqlCommand = new SqlCommand("SELECT * FROM BOMAssemblies WHERE 1=0", connection) { CommandType = CommandType.Text, CommandTimeout = CommandTimeout };

            SqlDataAdapter sqlDataAdapter = new SqlDataAdapter(sqlCommand);
            new SqlCommandBuilder(sqlDataAdapter);

            // For example, if the highest AssemblyID is 41, the first added row gets 42; rows are
            // inserted one at a time, so the next one gets 43.
            var insertCommand = new SqlCommand(@"INSERT INTO [BOMAssemblies] ([AssemblyID], [Type], [ParentAssemblyID], [LineItemID], [Name], [AssmValue], [Description], [SpecialOrder], [Rush], [WindowSetNumber], [WindowNumber], [GlassNumber]) 
                  OUTPUT inserted.*
                  SELECT COALESCE(MAX(AssemblyID), 0) + 1, @Type, @ParentAssemblyID, @LineItemID, @Name, @AssmValue, @Description, @SpecialOrder, @Rush, @WindowSetNumber, @WindowNumber, @GlassNumber
                  FROM [BOMAssemblies]", connection);

            insertCommand.Parameters.Add("@Type", SqlDbType.Int, 3, "Type");
            insertCommand.Parameters.Add("@ParentAssemblyID", SqlDbType.Int, 19, "ParentAssemblyID");
            insertCommand.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier, 0, "LineItemID");
            insertCommand.Parameters.Add("@Name", SqlDbType.VarChar, 100, "Name");
            insertCommand.Parameters.Add("@AssmValue", SqlDbType.Float, 53, "AssmValue");
            insertCommand.Parameters.Add("@Description", SqlDbType.VarChar, 100, "Description");
            insertCommand.Parameters.Add("@SpecialOrder", SqlDbType.Bit, 1, "SpecialOrder");
            insertCommand.Parameters.Add("@Rush", SqlDbType.Bit, 1, "Rush");
            insertCommand.Parameters.Add("@WindowSetNumber", SqlDbType.Int, 3, "WindowSetNumber");
            insertCommand.Parameters.Add("@WindowNumber", SqlDbType.Int, 3, "WindowNumber");
            insertCommand.Parameters.Add("@GlassNumber", SqlDbType.Int, 3, "GlassNumber");
            insertCommand.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            sqlDataAdapter.InsertCommand = insertCommand;
            sqlDataAdapter.Update(bomTables.Tables["BOMAssemblies"]);
        }

        /// <summary>
        /// Uses the same scheme for parts: PartID is MAX plus one, and the returned row pushes the
        /// new PartID into BOMPartInstructions. ParentAssmID already holds the database value
        /// because assemblies were written first.
        /// </summary>
        private static void AddBomPartRecordToDatabaseAndUpdateKeys(SqlConnection connection, DataSet bomTables, int CommandTimeout)
        {
           SqlCommand sqlCommand = new SqlCommand("SELECT * FROM BomParts WHERE 1=0", connection) { CommandType = CommandType.Text, CommandTimeout = CommandTimeout };

            SqlDataAdapter sqlDataAdapter = new SqlDataAdapter(sqlCommand);
            SqlCommandBuilder sqlCommandBuilder = new SqlCommandBuilder(sqlDataAdapter);
            sqlCommandBuilder.GetInsertCommand();

            var insertCommand = new SqlCommand(@"INSERT INTO [BomParts] ([PartID], [ParentAssmID], [Code], [PartValue], [SpecialOrder], [Description]) 
                  OUTPUT inserted.*
                  SELECT COALESCE(MAX(PartID), 0) + 1, @ParentAssmID, @Code, @PartValue, @SpecialOrder, @Description
                  FROM [BomParts]", connection);
            insertCommand.Parameters.Add("@ParentAssmID", SqlDbType.Int, 19, "ParentAssmID");
            insertCommand.Parameters.Add("@Code", SqlDbType.VarChar, 100, "Code");
            insertCommand.Parameters.Add("@PartValue", SqlDbType.Float, 53, "PartValue");
            insertCommand.Parameters.Add("@SpecialOrder", SqlDbType.Bit, 1, "SpecialOrder");
            insertCommand.Parameters.Add("@Description", SqlDbType.VarChar, 200, "Description");
            insertCommand.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
            sqlDataAdapter.InsertCommand = insertCommand;
            // The table is looked up as BomParts; a DataSet name lookup falls back to a
            // case-insensitive match when only one table fits, so this finds BOMParts.
            sqlDataAdapter.Update(bomTables.Tables["BomParts"]);
        }
        #endregion

        #endregion


    }
}
