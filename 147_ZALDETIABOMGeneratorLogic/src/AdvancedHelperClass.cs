using System;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using System.Drawing;
using WeltaRia;

using Brand = ZALDETIA.CommonLibrary.Brands.Brand;

namespace ZALDETIA.BOMGenerator.Logic
{
    #region Helper Class
    public partial class AdvancedHelperClass
    {
        #region Private Member Variables

        /// <summary>
        /// Contains the information related to the short description table
        /// </summary>
        private DataSet oBaseUnitDataSet;

        /// <summary>
        /// Contains the information related to the short description type table
        /// </summary>
        private DataSet oBaseUnitTypesDataSet;

        /// <summary>
        /// Contains the information related to the assembly table
        /// </summary>
        private DataSet oAssembliesDataSet;

        /// <summary>
        /// Contains the information related to the instructions table
        /// </summary>
        private DataSet oInstructionsDataSet;

        /// <summary>
        /// Contains the information related to the parts table
        /// </summary>
        private DataSet oPartDataSet;

        /// <summary>
        /// Contains the information related to the routing codes table
        /// </summary>
        private DataSet oRoutingCodesDataSet;

        /// <summary>
        /// Contains the information related to the instruction classifications table
        /// </summary>
        private DataSet oInstructionClassificationsDataSet;

        /// <summary>
        /// Contains the information related to the short description to assemblies table
        /// </summary>
        private DataSet oShortDescriptionToAssemblyDataSet;

        /// <summary>
        /// Contains the information related to the short description to assemblies instruction table
        /// </summary>
        private DataSet oShortDescriptionToAssemblyInstructionDataSet;

        /// <summary>
        /// Contains the information related to the short description assemblies part table
        /// </summary>
        private DataSet oShortDescriptionToAssemblyPartDataSet;

        /// <summary>
        /// Contains the information related to the short description assemblies part instruction table
        /// </summary>
        private DataSet oShortDescriptionToAssemblyPartInstructionDataSet;

        /// <summary>
        /// Contains the information related to the assembly types table
        /// </summary>
        private DataSet oAssemblyTypesDataSet;

        /// <summary>
        /// Contains the information related to the instruction types table
        /// </summary>
        private DataSet oInstructionTypesDataSet;

        /// <summary>
        /// Contains the information related to the virtual functions table
        /// </summary>
        private DataSet oVirtualFunctionsDataSet;

        /// <summary>
        /// Contains the information related to the stored procedures table
        /// </summary>
        private DataSet oStoredProcedureDataSet;

        /// <summary>
        /// HelperClassSettigs contains the settings that are related to Helper Class operation
        /// </summary>
        private HelperClassSettings oSettings;

        /// <summary>
        /// Maintains the open connection to the DB
        /// </summary>
        private SqlConnection m_oConnection;

        /// <summary>
        /// Contains the templates that can be used. Used to increase load times
        /// </summary>
        private DataSet oTemplatesDataSet;

        /// <summary>
        /// Temporary Table object to hold the content
        /// </summary>
        private DataSet oTemporaryLocalDataSet;

        /// <summary>
        /// GlobalFlagSettings contains the flag settings for the entire operation of the program
        /// </summary>
        private GlobalFlags oGlobalFlagSettings = new GlobalFlags();

        /// <summary>
        /// The application's icon
        /// </summary>
        private Icon oAppIcon;
        #endregion

        #region Constructor(s)
        /// <summary>
        /// Constructor uses the AppDeployed bool to establish settings
        /// </summary>
        /// <param name="AppDeployed"></param>
        public AdvancedHelperClass(bool AppDeployed)
            : base()
        {
            // Load Settings
            oSettings = this.ReloadSettings(AppDeployed);

            // Establish and test connection to DB
            m_oConnection = new SqlConnection(oSettings.ConnectionString);
            // Opening here is only a check. On failure the field is set to null, and each Execute
            // method then builds and opens a new connection on its next call.
            try { m_oConnection.Open(); }
            catch
            {
                // A null connection is the signal that makes the Execute methods reconnect using
                // the connection string they are given.
                m_oConnection = null;
            }
        }
        /// <summary>
        /// Default Constructor
        /// </summary>
        public AdvancedHelperClass()
            : this(false)
        {   // not deployed
        }
        /// <summary>
        /// Alternative constructor
        /// </summary>
        /// <param name="NewSettings"></param>
        public AdvancedHelperClass(HelperClassSettings NewSettings)
            : this(false)
        {   // not deployed
            //ensure to use override
            this.oSettings = NewSettings;
            // Drop the connection made with the default settings so the next Execute call
            // connects using the supplied settings.
            if (m_oConnection != null)
                m_oConnection.Close();
            m_oConnection = null;
        }
        #endregion Constuctor(s)

        #region DB Query Methods

        /// <summary>
        /// Establishes a connection to the database
        /// </summary>
        /// <param name="ConnectionString"></param>
        public SqlConnection GetSQLConnection(string ConnectionString)
        {
            // Only builds the connection object. Callers must open it, and they own it afterwards.
            SqlConnection ConnObject = null;
            // Add the Connection Timeout to the connection string if it already isn't there
            if (!ConnectionString.Contains("connection timeout"))
                ConnectionString += ";connection timeout=120";

            // A string that already holds "connection timeout" in this exact lower case is left
            // unchanged. Any other string gets a timeout of 120 seconds.
            ConnObject = new SqlConnection(ConnectionString);
            return ConnObject;
        }

        /// <summary>
        /// Sets up a data adapter using the provided SQL Command and Connection Object
        /// </summary>
        /// <param name="SelectString">SQL Command to be executed</param>
        /// <param name="ConnectionObject">Connection Object to the DB</param>
        /// <returns>A Data Adapter (prepared)</returns>
        public SqlDataAdapter GetSQLDataAdapter(string SelectString, SqlConnection ConnectionObject)
        {
           
            // CommandTimeout is in seconds. It applies to every Fill done through this adapter, so
            // a query running longer than 120 seconds fails.
            return new SqlDataAdapter(SelectString, ConnectionObject) { SelectCommand = { CommandTimeout = 120 } };
        }

        /// <summary>
        /// Sets up a data adapter using the provided SQL Command and connection string
        /// </summary>
        /// <param name="SelectString">SQL Command to be executed</param>
        /// <param name="ConnectionString">Connection String to the DB</param>
        /// <returns>A Data Adapter (prepared)</returns>
        public SqlDataAdapter GetSQLDataAdapter(string SelectString, string ConnectionString)
        {
            // This adapter gets the connection string rather than an open connection, so Fill
            // opens and closes its own connection. m_oConnection is not used.
            return new SqlDataAdapter(SelectString, ConnectionString) { SelectCommand = { CommandTimeout = 120 } };
        }


        /// <summary>
        /// Executes the SQL Query passed in to this routine. Returns a DataSet object
        /// that contains the information from the DB.
        /// </summary>
        /// <param name="ConnectionString">Connection String to the DB to be accessed</param>
        /// <param name="SelectString">Select String to be executed</param>
        /// <returns>DataSet with the information from the sql query</returns>
        public DataSet ExecuteSQLQuery(string ConnectionString, string SelectString)
        {
            // On success the caller gets a DataSet, possibly with empty tables. On a failed
            // connect it gets null, so callers must check for null.
            DataSet ReturnSet = new DataSet();

            // The shared connection is reused while it is open. ConnectionString is only read when
            // a new connection has to be made, so passing a different string has no effect while
            // one is open.
            if ((m_oConnection == null) || (m_oConnection.State != ConnectionState.Open))
            {
                m_oConnection = GetSQLConnection(ConnectionString);
                try { m_oConnection.Open(); }
                catch
                {
                    // Null, not an empty DataSet, marks a failed connect.
                    return null;
                }
            }
            // Create the DataAdapter object
            SqlDataAdapter oDataAdapter = this.GetSQLDataAdapter(SelectString, m_oConnection);
            // Errors raised by Fill are not caught here and reach the caller.
            if (HelperRoutines.ObjectExists(oDataAdapter))
            {
                oDataAdapter.Fill(ReturnSet);
            }
            return ReturnSet;
        }

        /// <summary>
        /// Executes the SQL Query passed in to this routine with the given parameters. Returns a DataSet object
        /// that contains the information from the DB.
        /// </summary>
        /// <param name="ConnectionString">Connection String to the DB to be accessed</param>
        /// <param name="SelectString">Select String to be executed</param>
        /// <param name="Parameters">Parameters used by the select string</param>
        /// <returns>DataSet with the information from the sql query</returns>
        private DataSet ExecuteParameterizedSQLQuery(string ConnectionString, string SelectString, params SqlParameter[] Parameters)
        {
            // Same connection rules as ExecuteSQLQuery: the shared connection is reused while
            // open, and null is returned when a connect fails.
            DataSet ReturnSet = new DataSet();

            if ((m_oConnection == null) || (m_oConnection.State != ConnectionState.Open))
            {
                m_oConnection = GetSQLConnection(ConnectionString);
                try { m_oConnection.Open(); }
                catch
                {
                    return null;
                }
            }
            // Values passed in Parameters travel as SQL parameters. Anything concatenated into
            // SelectString goes into the SQL text as written.
            SqlDataAdapter oDataAdapter = this.GetSQLDataAdapter(SelectString, m_oConnection);
            // The parameters become owned by this command. A SqlParameter already attached to
            // another command cannot be added again.
            oDataAdapter.SelectCommand.Parameters.AddRange(Parameters);
            oDataAdapter.Fill(ReturnSet);
            return ReturnSet;
        }

        /// <summary>
        /// Executes the SQL Query passed in to this routine. Returns a DataSet object
        /// that contains the information from the DB.
        /// </summary>
        /// <param name="ConnectionString">Connection String to the DB to be accessed</param>
        /// <param name="SelectString">Select String to be executed</param>
        /// <returns>DataSet with the information from the sql query</returns>
        public DataSet ExecuteSQLQuery(string ConnectionString, string[] SelectString, string[] TableNames)
        {
            // Each query fills its own named table in one DataSet, using one connection and one
            // adapter.
            DataSet ReturnSet = new DataSet();

            if ((m_oConnection == null) || (m_oConnection.State != ConnectionState.Open))
            {
                m_oConnection = GetSQLConnection(ConnectionString);
                try { m_oConnection.Open(); }
                catch
                {
                    return null;
                }
            }
            // Create the DataAdapter object
            SqlDataAdapter oDataAdapter = this.GetSQLDataAdapter("", m_oConnection);
            if (HelperRoutines.ObjectExists(oDataAdapter))
            {
                // GetUpperBound(0) + 1 is the array length. TableNames needs at least as many
                // entries as SelectString. Example: 3 queries need 3 table names.
                for (int index = 0; index < SelectString.GetUpperBound(0) + 1; index++)
                {
                    // The adapter is reused, so only the command text changes between fills.
                    oDataAdapter.SelectCommand.CommandText = SelectString[index];
                    // Filling a table name that is already present appends rows to that table
                    // instead of making a new one.
                    oDataAdapter.Fill(ReturnSet, TableNames[index]);
                }
            }
            return ReturnSet;
        }

        /// <summary>
        /// Executes the SQL Query passed in to this routine. Returns an integer representing the
        /// number of rows affected.
        /// </summary>
        /// <param name="ConnectionString">Connection String to the DB to be accessed</param>
        /// <param name="CommandString">Command String to be executed</param>
        /// <returns>number of rows affected</returns>
        public int ExecuteSQLNonQuery(string ConnectionString, string CommandString)
        {
            // -1 is returned both for a failed connect and for a command that was not run.
            int ReturnValue = -1;
            if ((m_oConnection == null) || (m_oConnection.State != ConnectionState.Open))
            {
                m_oConnection = GetSQLConnection(ConnectionString);
                try { m_oConnection.Open(); }
                catch
                {
                    return -1;
                }
            }

            // The command runs on the shared connection that stays open. The connection is not
            // closed after the command.
            SqlCommand oCommand = new SqlCommand(CommandString, m_oConnection);
            if (HelperRoutines.ObjectExists(oCommand))
            {
                // ExecuteNonQuery returns rows affected for INSERT, UPDATE and DELETE, and -1 for
                // other statements.
                ReturnValue = oCommand.ExecuteNonQuery();
            }
            return ReturnValue;
        }

        /// <summary>
        /// Executes the scalar associated with the passed in SQL Query. Returns the
        /// scalar value.
        /// </summary>
        /// <param name="ConnectionString">Connection String to the DB to be accessed</param>
        /// <param name="CommandString">Command String to be executed</param>
        /// <param name="ScalarSelectString">Select Count(*) String to be executed</param>
        /// <returns>value of the scalar</returns>
        public object ExecuteSQLScalar(string ConnectionString, string CommandString, string ScalarSelectString)
        {
            object ReturnValue = null;
            if ((m_oConnection == null) || (m_oConnection.State != ConnectionState.Open))
            {
                m_oConnection = GetSQLConnection(ConnectionString);
                try { m_oConnection.Open(); }
                catch
                {
                    return null;
                }
            }

            // Both strings are sent as one batch, joined by a space. ExecuteScalar returns the
            // first column of the first row of the first result set, so ScalarSelectString only
            // supplies the value when CommandString returns no rows itself.
            SqlCommand oCommand = new SqlCommand(CommandString + " " + ScalarSelectString, m_oConnection);
            if (HelperRoutines.ObjectExists(oCommand))
            {
                // Null comes back when the batch gives no rows. DBNull comes back when the value
                // itself is NULL.
                ReturnValue = oCommand.ExecuteScalar();
            }
            return ReturnValue;
        }

        #endregion

        #region DataSet Accessor

        /// <summary>
        /// this function creates a new data set with the information from the lookup query
        /// </summary>
        /// <param name="SourceDataSet">The source data set that is going to be queried</param>
        /// <param name="SourceTableIndex">The index of the source table that is going to be queried from the source data set</param>
        /// <param name="SourceSelectCommand">The select string that is used to reduce the dataset</param>
        /// <returns>A new reduced data set</returns>
        public DataSet CreateDataSetFromDataSetQuery(DataSet SourceDataSet, int SourceTableIndex, string SourceSelectCommand)
        {
            // Builds a copy of one table holding only the rows that match SourceSelectCommand. The
            // source DataSet is not changed.
            DataSet Newdataset = new DataSet();
            // Clone copies the schema and table name but no rows. This lets the next lookup find
            // the table by the source table's name.
            Newdataset.Tables.Add(SourceDataSet.Tables[SourceTableIndex].Clone());
            // Select uses DataTable filter syntax, not SQL. An empty or null filter returns every
            // row.
            foreach (DataRow MyRow in SourceDataSet.Tables[SourceTableIndex].Select(SourceSelectCommand))
            {
                // ImportRow keeps each row's values and row state.
                Newdataset.Tables[SourceDataSet.Tables[SourceTableIndex].TableName].ImportRow(MyRow);
            }
            return Newdataset;
        }
        #endregion

        #region Database Tests

        /// <summary>
        /// Tests to ensure that the given database exists
        /// </summary>
        /// <param name="ConnectionString">Connection string used to establish the connection object</param>
        /// <returns>True if the database exists. False otherwise.</returns>
        public bool DatabaseExists(string ConnectionString)
        {
            // False is returned only from the catch path. A successful open returns true straight
            // away.
            bool CanEstablishConnection = false;

            try
            {
                // The connection made here is separate from the shared m_oConnection.
                SqlConnection ConnObject = this.GetSQLConnection(ConnectionString);
                ConnObject.Open();
                return true;
            }
            catch
            {
                // The failure is passed to HandleIntegrityError with the connection string before
                // false is returned.
                this.HandleIntegrityError(IntegrityErrorTypes.CannotEstablishConnection, ConnectionString);
            }
            return CanEstablishConnection;
        }

        /// <summary>
        /// Tests to see if the given table exists.
        /// </summary>
        /// <param name="ConnectionString"></param>
        /// <param name="TableName"></param>
        /// <returns></returns>
        public bool SQLTableExists(string ConnectionString, string TableName)
        {
            // The database name comes from the connection string and goes into the SQL text. The
            // table name is sent as a parameter. A null name becomes an empty string, which
            // matches no table. Type 'U' limits the match to user tables.
            if (System.Convert.ToInt32(this.ExecuteParameterizedSQLQuery(ConnectionString, "Select COUNT(*) from " + HelperRoutines.GetDatabaseNameFromConnectionString(ConnectionString) + ".dbo.sysobjects Where Name = @TableName And type = 'U'", new SqlParameter("@TableName", (object)TableName ?? string.Empty)).Tables[0].Rows[0][0]) > 0)
                return true;
            else
                return false;
        }


        /// <summary>
        /// Determines if a table column exists
        /// </summary>
        /// <param name="ConnectionString"></param>
        /// <param name="TableName"></param>
        /// <param name="ColumnName"></param>
        /// <returns></returns>
        public bool SQLTableColumnExists(string ConnectionString, string TableName, string ColumnName)
        {
            // COL_LENGTH returns NULL when the table or column is missing. COALESCE turns that
            // into 0, so any positive length means the column exists.
            if (System.Convert.ToInt32(this.ExecuteParameterizedSQLQuery(ConnectionString, "SELECT COALESCE(COL_LENGTH(@TableName, @ColumnName), 0)", new SqlParameter("@TableName", (object)TableName ?? string.Empty), new SqlParameter("@ColumnName", (object)ColumnName ?? string.Empty)).Tables[0].Rows[0][0]) > 0)
                return true;
            else
                return false;
        }
        #endregion

        #region DataSetQuery Methods

        /// <summary>
        /// Returns the column name associated with that position
        /// </summary>
        /// <param name="ConnectionString"></param>
        /// <param name="TableName"></param>
        /// <param name="ColumnIndex"></param>
        /// <returns></returns>
        public string GetSQLTableColumnName(string ConnectionString, string TableName, int ColumnIndex)
        {
            // An empty string is returned when no column sits at that position.
            string ColumnName = "";
            DataSet TempDS = new DataSet();
            // The query runs against oSettings.ConnectionString, not the ConnectionString
            // argument. ORDINAL_POSITION starts at 1, so ColumnIndex 1 is the first column.
            TempDS = this.ExecuteParameterizedSQLQuery(oSettings.ConnectionString, "SELECT COLUMN_NAME, ORDINAL_POSITION FROM INFORMATION_SCHEMA.Columns WHERE TABLE_NAME = @TableName AND ORDINAL_POSITION = " + ColumnIndex + " ORDER BY ORDINAL_POSITION", new SqlParameter("@TableName", (object)TableName ?? string.Empty));
            if (HelperRoutines.DataSetHasRecords(TempDS))
                ColumnName = TempDS.Tables[0].Rows[0]["COLUMN_NAME"].ToString();
            return ColumnName;
        }


        /// <summary>
        /// Gets the Object ID of a table
        /// </summary>
        /// <param name="TableName"></param>
        /// <returns></returns>
        public int GetTableObjectID(string TableName)
        {
            // -1 is returned when no object with that name is found.
            int TableObjectID = -1;
            // The name is matched against all of sysobjects, not only user tables. When several
            // objects share the name, the first row returned is used.
            DataSet TempDS = this.ExecuteParameterizedSQLQuery(oSettings.ConnectionString, "SELECT name, id FROM sysobjects WHERE name = @TableName", new SqlParameter("@TableName", (object)TableName ?? string.Empty));
            if (HelperRoutines.DataSetHasRecords(TempDS))
                TableObjectID = System.Convert.ToInt32(TempDS.Tables[0].Rows[0]["id"]);
            return TableObjectID;
        }

        #endregion

        #region DataSet Reload Routines

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadAllDataSets()
        {
            // Each reload replaces one cached DataSet. A reload whose connect fails stores null,
            // and the GetAll methods that read that set then fail.
            this.ReloadTemplatesDataSet();
            this.ReloadBaseUnitDataSet();
            this.ReloadBaseUnitTypesDataSet();
            this.ReloadAssembliesDataSet();
            this.ReloadInstructionsDataSet();
            this.ReloadPartsDataSet();
            this.ReloadRoutingCodesDataSet();
            this.ReloadInstructionClassificationsDataSet();
            // Only the part-instruction link table is loaded here. The other short-description
            // link sets are not filled by this method.
            this.ReloadShortDescriptionToAssemblyPartInstructionDataSet();
            this.ReloadAssemblyTypesDataSet();
            this.ReloadInstructionTypesDataSet();
            this.ReloadVirtualFunctionsDataSet();
            this.ReloadStoredProcedureDataSet();
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadBaseUnitDataSet()
        {
            DataSet TempSet;
            // The table name comes from settings and is concatenated into the SQL text.
            TempSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.ShortDescriptionIDTableName + ";");
            oBaseUnitDataSet = TempSet;
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadBaseUnitTypesDataSet()
        {
            DataSet TempSet;
            TempSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.ShortDescriptionTypesTableName + ";");
            oBaseUnitTypesDataSet = TempSet;
        }
        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadAssembliesDataSet()
        {
            DataSet TempSet;
            TempSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.AssemblyTableName + ";");
            oAssembliesDataSet = TempSet;
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadInstructionsDataSet()
        {
            DataSet TempSet;
            TempSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.InstructionTableName + ";");
            oInstructionsDataSet = TempSet;
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadPartsDataSet()
        {
            oPartDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.PartTableName + ";");
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadRoutingCodesDataSet()
        {
            // The routing codes are loaded only when BOM_RoutingCodes exists. Otherwise the
            // previous contents of oRoutingCodesDataSet are kept, which may be null.
            if (SQLTableExists(oSettings.ConnectionString, "BOM_RoutingCodes"))
            {
                DataSet TempSet;
                TempSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM BOM_RoutingCodes;");
                oRoutingCodesDataSet = TempSet;
            }
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadInstructionClassificationsDataSet()
        {
            oInstructionClassificationsDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.InstructionClassificationTableName + ";");
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadShortDescriptionToAssemblyPartInstructionDataSet()
        {
            oShortDescriptionToAssemblyPartInstructionDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.ShortDescriptionToPartInstructionTableName + ";");
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadAssemblyTypesDataSet()
        {
            oAssemblyTypesDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.AssemblyTypeTableName + ";");
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadInstructionTypesDataSet()
        {
            oInstructionTypesDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT * FROM " + oSettings.InstructionTypeTableName + ";");
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadVirtualFunctionsDataSet()
        {
            // Only these columns are loaded. GetVirtualFunction can only read these fields from
            // the cache.
            oVirtualFunctionsDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT vf_ID, vf_Name, vf_FunctionName, vf_FunctionParametersString, vf_RepositoryFunction, vf_RepositoryVersion FROM " + oSettings.VirtualFunctionTableName + ";");
        }

        /// <summary>
        /// Reload the data set from the database
        /// </summary>
        public void ReloadStoredProcedureDataSet()
        {
            // Only these columns are loaded into the cache.
            oStoredProcedureDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT sp_ID, sp_Name, sp_ProcedureIdentifier, sp_Description FROM " + oSettings.StoredProcedureTableName + ";");
        }


        /// <summary>
        /// Reload the data set from the library database
        /// </summary>
        public void ReloadTemplatesDataSet()
        {
            // Only active templates are loaded, sorted by display name.
            oTemplatesDataSet = this.ExecuteSQLQuery(oSettings.ConnectionString, "SELECT Type, BackendName, DisplayName FROM Templates WHERE Active = 1 ORDER BY DisplayName");
        }
        #endregion

        #region Accessors/Mutators
        /// <summary>
        /// The flags most specific to the operation of the generator. Conatins information about how to operate.
        /// </summary>
        public GlobalFlags GlobalFlagSettings
        {
            get { return oGlobalFlagSettings; }
            set { oGlobalFlagSettings = value; }
        }

        /// <summary>
        /// Returns the SQL Connection object maintained by the helper class
        /// </summary>
        public SqlConnection Connection
        {
            get { return m_oConnection; }
        }



        /// <summary>
        /// All BaseUnit Tables now need to be named relative to the brand
        /// </summary>
        /// <param name="BrandToUse"></param>
        public void SetBrandInformation(Brand BrandToUse)
        {
            // A null brand goes back to the local settings source. All other brands go through the
            // tools configuration when it is present.
            if (BrandToUse == null)
                oSettings = this.ReloadSettings(false);
            else
            {
                // ToolsConfig is set only by ReloadLocalSettings. Deployed settings always take
                // the else branch and use the brand's own connection string.
                if (oSettings.ToolsConfig != null)
                {
                    // set the config brand info based on the passed in
                    oSettings.ToolsConfig.SetBrandInformation(BrandToUse);
                    //set to pplus connection string based on the passed in brand
                    oSettings.ConnectionString = oSettings.ToolsConfig.PPlusConnectionString;
                    // Marks the connection string as fixed by the brand.
                    oSettings.CannotUpdateConnectionString = true;
                }
                else
                {
                    oSettings.ConnectionString = BrandToUse.SqlConnectionString;
                    oSettings.CannotUpdateConnectionString = true;
                } 
            }

            // The old connection is closed before it is replaced, so it is not left open.
            if (m_oConnection != null)
                m_oConnection.Close();
            // On failure the connection is set to null, and the next Execute call reconnects with
            // oSettings.ConnectionString.
            m_oConnection = new SqlConnection(oSettings.ConnectionString);
            try
            {
                m_oConnection.Open();
            }
            catch
            {
                m_oConnection = null;
            }
        }
        #endregion Accessors/Mutators

        #region Settings Routines
        /// <summary>
        /// Reloads the relevant settings based on how the program is deployed
        /// </summary>
        /// <param name="AppDeployed"></param>
        /// <returns></returns>
        public HelperClassSettings ReloadSettings(bool AppDeployed)
        {
            // Deployed settings come from the program settings. Local settings take the connection
            // string from the tools configuration.
            if (AppDeployed)
                return this.ReloadDeployedSettings();
            else
                return this.ReloadLocalSettings();
        }

        /// <summary>
        /// Updates the settings based on how the program is deployed
        /// </summary>
        /// <param name="AppDeployed"></param>
        /// <returns></returns>
        public void UpdateSettings(bool AppDeployed)
        {
            // Only the connection string is written, either way.
            if (AppDeployed)
                this.UpdateDeployedSettings();
            else
                this.UpdateLocalSettings();
        }

        /// <summary>
        /// Saves over the settings based on how the program is deployed
        /// </summary>
        /// <param name="AppDeployed"></param>
        /// <param name="Settings"></param>
        public void SaveSettings(bool AppDeployed, HelperClassSettings Settings)
        {
            // Only Settings.ConnectionString is saved. The other fields of Settings are not
            // written.
            if (AppDeployed)
                this.SaveDeployedSettings(Settings);
            else
                this.SaveLocalSettings(Settings);
        }
        #endregion

        #region Deployed Settings
        /// <summary>
        /// Loads the settings from the programs defined settings file. Returns the stored settings.
        /// </summary>
        /// <returns></returns>
        public HelperClassSettings ReloadDeployedSettings()
        {
            // Connection String Information
            HelperClassSettings oReturnSettings = new HelperClassSettings();
            Properties.Settings BOMGeneratorSettings;
            BOMGeneratorSettings = new  Properties.Settings();

            // ToolsConfig stays null in deployed mode.
            oReturnSettings.IsDeployed = true;

           
            oReturnSettings.ConnectionString = BOMGeneratorSettings.ConnectionString;
            oReturnSettings.MasterDBConnectionString = BOMGeneratorSettings.ConnectionStringToMaster;
            oReturnSettings.ShortDescriptionIDTableName = BOMGeneratorSettings.ShortDescriptionTableName;
            oReturnSettings.ShortDescriptionTypesTableName = BOMGeneratorSettings.ShortDescriptionTypesTableName;
           
            oReturnSettings.AssemblyTableName = BOMGeneratorSettings.AssembliesTableName;
            oReturnSettings.InstructionTableName = BOMGeneratorSettings.InstructionsTableName;
            oReturnSettings.PartTableName = BOMGeneratorSettings.PartsTableName;
            oReturnSettings.AssemblyTypeTableName = BOMGeneratorSettings.AssemblyTypesTableName;
            oReturnSettings.InstructionTypeTableName = BOMGeneratorSettings.InstructionTypesTableName;
            oReturnSettings.InstructionClassificationTableName = BOMGeneratorSettings.InstructionClassificationsTableName;

            oReturnSettings.ShortDescriptionToAssemblyTableName = BOMGeneratorSettings.ShortDescToAssemblyTableName;
            oReturnSettings.ShortDescriptionToAssemblyInstructionTableName = BOMGeneratorSettings.ShortDescToAssemblyInstructionTableName;
            oReturnSettings.ShortDescriptionToAssemblyPartTableName = BOMGeneratorSettings.ShortDescToAssemblyPartTableName;
            oReturnSettings.ShortDescriptionToPartInstructionTableName = BOMGeneratorSettings.ShortDescToPartInstructionTableName;

            oReturnSettings.ValueRuleTableName = BOMGeneratorSettings.ValueRulesTableName;
            oReturnSettings.VirtualFunctionTableName = BOMGeneratorSettings.VirtualFunctionsTableName;
            oReturnSettings.StoredProcedureTableName = BOMGeneratorSettings.StoredProceduresTableName;

            oReturnSettings.ValueRuleToVirtualFunctionTableName = BOMGeneratorSettings.ValueRuleToVirtualFunctionTableName;
            oReturnSettings.ValueRuleToStoredProcedureTableName = BOMGeneratorSettings.ValueRuleToStoredProcedureTableName;
            oReturnSettings.CompoundValueRuleToValueRuleTableName = BOMGeneratorSettings.CompoundRuleToValueRuleTableName;

            oReturnSettings.AssemblyInstructionToValueRuleTableName = BOMGeneratorSettings.AssemblyInstructionToValueRuleTableName;
            oReturnSettings.AssemblyPartToValueRuleTableName = BOMGeneratorSettings.AssemblyPartToValueRuleTableName;
            oReturnSettings.AssemblyPartIDToValueRuleTableName = BOMGeneratorSettings.AssemblyPartIDToValueRuleTableName;
            oReturnSettings.PartInstructionToValueRuleTableName = BOMGeneratorSettings.PartInstructionToValueRuleTableName;

            return oReturnSettings;
        }

        /// <summary>
        /// Updates the settings file with the information in the settings structure
        /// </summary>
        public void UpdateDeployedSettings()
        {
            // This local variable hides the field of the same name. this.oSettings is the helper's
            // settings object.
            Properties.Settings oSettings = new Properties.Settings();
            oSettings.ConnectionString = this.oSettings.ConnectionString;

            // Only ConnectionString is changed before Save.
            oSettings.Save();
        }

        /// <summary>
        /// Saves over the settings file with the information in the settings structure
        /// </summary>
        /// <param name="Settings"></param>
        public void SaveDeployedSettings(HelperClassSettings Settings)
        {
            Properties.Settings oSettings = new Properties.Settings();
            oSettings.ConnectionString = Settings.ConnectionString;
            oSettings.Save();
        }
        #endregion

        #region Local Settings

        /// <summary>
        /// Loads the settings for the local version. The connection string comes from the tools
        /// configuration; all other settings come from the program's default settings.
        /// </summary>
        /// <returns></returns>
        public HelperClassSettings ReloadLocalSettings()
        {
            // Connection String Information
            HelperClassSettings oReturnSettings = new HelperClassSettings();
            oReturnSettings.IsDeployed = false;
            // Settings.Default is the shared settings instance, unlike the new instance used in
            // deployed mode.
            Properties.Settings BOMGeneratorSettings = Properties.Settings.Default;

            XmlDocument oTempDoc = new XmlDocument();

            // The connection string comes from the tools configuration loaded here. The table
            // names come from the program settings below.
            PKToolsConfig ToolsConfig = new PKToolsConfig(PKToolsConfig.PKTools.BOMGenerator);
            ToolsConfig.LoadConfiguration();
            oReturnSettings.ConnectionString = ToolsConfig.ParadigmPlusConnectionString;
            // The connection string counts as fixed whenever the tools file was loaded.
            oReturnSettings.CannotUpdateConnectionString = ToolsConfig.LoadedPKToolsFile;
            oReturnSettings.HelpLogo = ToolsConfig.HelpLogo;
            // This object is kept so that SetBrandInformation can switch brands through it.
            oReturnSettings.ToolsConfig = ToolsConfig;


            oReturnSettings.MasterDBConnectionString = BOMGeneratorSettings.ConnectionStringToMaster;
            oReturnSettings.ShortDescriptionIDTableName = BOMGeneratorSettings.ShortDescriptionTableName;
            oReturnSettings.ShortDescriptionTypesTableName = BOMGeneratorSettings.ShortDescriptionTypesTableName;
            oReturnSettings.AssemblyTableName = BOMGeneratorSettings.AssembliesTableName;
            oReturnSettings.InstructionTableName = BOMGeneratorSettings.InstructionsTableName;
            oReturnSettings.PartTableName = BOMGeneratorSettings.PartsTableName;
            oReturnSettings.AssemblyTypeTableName = BOMGeneratorSettings.AssemblyTypesTableName;
            oReturnSettings.InstructionTypeTableName = BOMGeneratorSettings.InstructionTypesTableName;
            oReturnSettings.InstructionClassificationTableName = BOMGeneratorSettings.InstructionClassificationsTableName;

            oReturnSettings.ShortDescriptionToAssemblyTableName = BOMGeneratorSettings.ShortDescToAssemblyTableName;
            oReturnSettings.ShortDescriptionToAssemblyInstructionTableName = BOMGeneratorSettings.ShortDescToAssemblyInstructionTableName;
            oReturnSettings.ShortDescriptionToAssemblyPartTableName = BOMGeneratorSettings.ShortDescToAssemblyPartTableName;
            oReturnSettings.ShortDescriptionToPartInstructionTableName = BOMGeneratorSettings.ShortDescToPartInstructionTableName;

            oReturnSettings.ValueRuleTableName = BOMGeneratorSettings.ValueRulesTableName;
            oReturnSettings.VirtualFunctionTableName = BOMGeneratorSettings.VirtualFunctionsTableName;
            oReturnSettings.StoredProcedureTableName = BOMGeneratorSettings.StoredProceduresTableName;

            oReturnSettings.ValueRuleToVirtualFunctionTableName = BOMGeneratorSettings.ValueRuleToVirtualFunctionTableName;
            oReturnSettings.ValueRuleToStoredProcedureTableName = BOMGeneratorSettings.ValueRuleToStoredProcedureTableName;
            oReturnSettings.CompoundValueRuleToValueRuleTableName = BOMGeneratorSettings.CompoundRuleToValueRuleTableName;

            oReturnSettings.AssemblyInstructionToValueRuleTableName = BOMGeneratorSettings.AssemblyInstructionToValueRuleTableName;
            oReturnSettings.AssemblyPartToValueRuleTableName = BOMGeneratorSettings.AssemblyPartToValueRuleTableName;
            oReturnSettings.AssemblyPartIDToValueRuleTableName = BOMGeneratorSettings.AssemblyPartIDToValueRuleTableName;
            oReturnSettings.PartInstructionToValueRuleTableName = BOMGeneratorSettings.PartInstructionToValueRuleTableName;

            return oReturnSettings;
        }

        private void SaveLocalSettingConnStr(string ConnectionStr)
        {
            // Local Connection String Information
            // the settings file needs to be written to the folder containing the application
            string GeneratorDirectory = Application.StartupPath;
            // The file sits next to the executable. Writing there needs write access to that
            // folder.
            string strFilePath = GeneratorDirectory + "\\bomgenerator.config";
            // Load the file if it is already there.
            XmlDocument oTempDoc = new XmlDocument();
            // A missing file starts as an empty Settings root, so the save below always has a root
            // element.
            if (File.Exists(strFilePath))
                oTempDoc.Load(strFilePath);
            else
                oTempDoc.LoadXml("<Settings/>");

            // True means no ConnectionString entry has been found yet. An entry is appended only
            // while it stays true.
            Boolean blnDidWeFindThem = true;
            foreach (XmlNode oChildNode in oTempDoc.GetElementsByTagName("Setting"))
            {
                // Entries without both Name and Value attributes are skipped and left as they are.
                if ((oChildNode.Attributes["Name"] != null) && (oChildNode.Attributes["Value"] != null))
                {
                    string strCheckValue = oChildNode.Attributes["Name"].Value;
                    switch (strCheckValue)
                    {
                        case "ConnectionString":
                            {
                                // Every entry named ConnectionString is updated, not only the
                                // first one.
                                oChildNode.Attributes["Value"].Value = ConnectionStr;
                                blnDidWeFindThem = false;
                                break;
                            }
                        default:
                            break;
                    }
                }
            }

            if (blnDidWeFindThem)
            {
                XmlElement oElement;
                XmlAttribute oAttribute;

                oElement = oTempDoc.CreateElement("Setting");

                oAttribute = oTempDoc.CreateAttribute("Name");
                oAttribute.Value = "ConnectionString";
                oElement.Attributes.Append(oAttribute);
                oAttribute = oTempDoc.CreateAttribute("Value");
                oAttribute.Value = ConnectionStr;
                oElement.Attributes.Append(oAttribute);

                // The new entry is added directly under the root element.
                oTempDoc.DocumentElement.AppendChild(oElement);
            }
            XmlSettingHelper.SaveDocumentToFile(oTempDoc, strFilePath);
        }

        /// <summary>
        /// Updates the local settings with the new connection string etc.
        /// </summary>
        public void UpdateLocalSettings()
        {
           
           // Writes the helper's current connection string to the local config file.
           SaveLocalSettingConnStr(oSettings.ConnectionString);
        }

        /// <summary>
        /// Saves over the local settings with the given connection string etc.
        /// </summary>
        /// <param name="Settings"></param>
        public void SaveLocalSettings(HelperClassSettings Settings)
        {
        
            SaveLocalSettingConnStr(Settings.ConnectionString);
        }
        #endregion

        #region Settings
        public HelperClassSettings Settings
        {
            get { return oSettings; }
            set { oSettings = value; }
        }
        #endregion

        #region AppIcon
        public Icon AppIcon
        {
            get { return oAppIcon; }
            set { oAppIcon = value; }
        }
        #endregion AppIcon

        #region Master Retrieval

        /// <summary>
        /// Gets all basic units in the master data set
        /// </summary>
        /// <returns>A List of BaseUnits</returns>
        public BOMGenerator.Logic.BaseObjects.BaseUnitList GetAllBaseUnits()
        {
            // Each ID appears once in the result, even if several rows share it.
            BOMGenerator.Logic.BaseObjects.BaseUnitList oReturnList = new BOMGenerator.Logic.BaseObjects.BaseUnitList();
            // This needs ReloadBaseUnitDataSet to have run successfully first. Only the first
            // table is read.
            DataRow[] TempRows = this.oBaseUnitDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                // Contains checks by ID, so duplicate rows are skipped before GetBaseUnit is
                // called.
                if (!oReturnList.Contains(MyRow["sd_ID"].ToString()))
                {
                    oReturnList.Add(this.GetBaseUnit(MyRow["sd_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all BaseUnits in the master data set of a certain type
        /// </summary>
        /// <param name="SourceBaseUnitType"></param>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.BaseUnitList GetAllBaseUnits(BOMGenerator.Logic.BaseObjects.BaseUnitTypes SourceBaseUnitType)
        {
            BOMGenerator.Logic.BaseObjects.BaseUnitList oReturnList = new BOMGenerator.Logic.BaseObjects.BaseUnitList();
            // The type ID is placed into a DataTable filter expression, not a SQL query.
            DataRow[] TempRows = this.oBaseUnitDataSet.Tables[0].Select("sd_DescriptionTypeID = " + this.GetBaseUnitTypeID(SourceBaseUnitType));

            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["sd_ID"].ToString()))
                {
                    oReturnList.Add(this.GetBaseUnit(MyRow["sd_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the window options in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.BaseUnitList GetAllWindowBaseUnits()
        {
            BOMGenerator.Logic.BaseObjects.BaseUnitList oReturnList = new BOMGenerator.Logic.BaseObjects.BaseUnitList();
            DataRow[] TempRows = this.oBaseUnitDataSet.Tables[0].Select("sd_DescriptionTypeID = " + this.GetBaseUnitTypeID(BOMGenerator.Logic.BaseObjects.BaseUnitTypes.Window));

            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["sd_ID"].ToString()))
                {
                    oReturnList.Add(this.GetBaseUnit(MyRow["sd_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the wrapping options in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.BaseUnitList GetAllWrappingBaseUnits()
        {
            BOMGenerator.Logic.BaseObjects.BaseUnitList oReturnList = new BOMGenerator.Logic.BaseObjects.BaseUnitList();
            DataRow[] TempRows = this.oBaseUnitDataSet.Tables[0].Select("sd_DescriptionTypeID = " + this.GetBaseUnitTypeID(BOMGenerator.Logic.BaseObjects.BaseUnitTypes.Wrapping));

            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["sd_ID"].ToString()))
                {
                    oReturnList.Add(this.GetBaseUnit(MyRow["sd_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the system options in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.BaseUnitList GetAllSystemBaseUnits()
        {
            BOMGenerator.Logic.BaseObjects.BaseUnitList oReturnList = new BOMGenerator.Logic.BaseObjects.BaseUnitList();
            DataRow[] TempRows = this.oBaseUnitDataSet.Tables[0].Select("sd_DescriptionTypeID = " + this.GetBaseUnitTypeID(BOMGenerator.Logic.BaseObjects.BaseUnitTypes.System));
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["sd_ID"].ToString()))
                {
                    oReturnList.Add(this.GetBaseUnit(MyRow["sd_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the assembly options in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.AssemblyList GetAllAssemblies()
        {
            BOMGenerator.Logic.BaseObjects.AssemblyList oReturnList = new BOMGenerator.Logic.BaseObjects.AssemblyList();
            DataRow[] TempRows = this.oAssembliesDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["asm_ID"].ToString()))
                {
                    oReturnList.Add(this.GetAssembly(MyRow["asm_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the instructions in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.InstructionList GetAllInstructions()
        {
            BOMGenerator.Logic.BaseObjects.InstructionList oReturnList = new BOMGenerator.Logic.BaseObjects.InstructionList();
            DataRow[] TempRows = this.oInstructionsDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["inst_ID"].ToString()))
                {
                    oReturnList.Add(this.GetInstruction(MyRow["inst_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the instructions categorized as 'assembly' and 'both'
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.InstructionList GetAllAssemblyInstructions()
        {
            BOMGenerator.Logic.BaseObjects.InstructionList oReturnList = new BOMGenerator.Logic.BaseObjects.InstructionList();
            // The column name inst_Clasification must match the table exactly as written. The
            // values 'Assembly' and 'Both' are matched literally.
            DataRow[] TempRows = this.oInstructionsDataSet.Tables[0].Select("inst_Clasification = 'Assembly' OR inst_Clasification = 'Both'");
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["inst_ID"].ToString()))
                {
                    oReturnList.Add(this.GetInstruction(MyRow["inst_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the instructions categorized as 'part' and 'both'
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.InstructionList GetAllPartInstructions()
        {
            BOMGenerator.Logic.BaseObjects.InstructionList oReturnList = new BOMGenerator.Logic.BaseObjects.InstructionList();
            // Instructions classified as 'Both' are also returned by GetAllAssemblyInstructions.
            DataRow[] TempRows = this.oInstructionsDataSet.Tables[0].Select("inst_Clasification = 'Part' OR inst_Clasification = 'Both'");
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["inst_ID"].ToString()))
                {
                    oReturnList.Add(this.GetInstruction(MyRow["inst_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all the parts in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.PartList GetAllParts()
        {
            BOMGenerator.Logic.BaseObjects.PartList oReturnList = new BOMGenerator.Logic.BaseObjects.PartList();
            DataRow[] TempRows = this.oPartDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["prt_ID"].ToString()))
                {
                    oReturnList.Add(this.GetPart(MyRow["prt_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Gets all routing codes in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.BaseObjects.RoutingCodeList GetAllRoutingCodes()
        {
            BOMGenerator.Logic.BaseObjects.RoutingCodeList oReturnList = new BOMGenerator.Logic.BaseObjects.RoutingCodeList();
            // oRoutingCodesDataSet is only filled when BOM_RoutingCodes exists.
            DataRow[] TempRows = this.oRoutingCodesDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["rc_ID"].ToString()))
                {
                    oReturnList.Add(this.GetRoutingCode(MyRow["rc_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Returns all instruction classification types in the master data set
        /// </summary>
        /// <returns></returns>
        public string[] GetAllInstructionClassifications()
        {
            string[] ReturnStringList;
            DataRow[] TempRows;
            // Classifications are not deduplicated. Duplicate rows give duplicate strings, in row
            // order.
            System.Collections.ArrayList TempList = new System.Collections.ArrayList();
            TempRows = this.oInstructionClassificationsDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                TempList.Add(MyRow["ic_Clasification"].ToString());
            }
            ReturnStringList = (string[])TempList.ToArray(typeof(string));
            return ReturnStringList;
        }

        /// <summary>
        /// Return all assembly types in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.Other.AssemblyTypeList GetAllAssemblyTypes()
        {
            BOMGenerator.Logic.Other.AssemblyTypeList oReturnList = new BOMGenerator.Logic.Other.AssemblyTypeList();
            DataRow[] TempRows = this.oAssemblyTypesDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["at_ID"].ToString()))
                {
                    oReturnList.Add(this.GetAssemblyType(MyRow["at_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Return all instruction types in the master data set
        /// </summary>
        /// <returns></returns>
        public BOMGenerator.Logic.Other.InstructionTypeList GetAllInstructionTypes()
        {
            BOMGenerator.Logic.Other.InstructionTypeList oReturnList = new BOMGenerator.Logic.Other.InstructionTypeList();
            DataRow[] TempRows = this.oInstructionTypesDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["it_ID"].ToString()))
                {
                    oReturnList.Add(this.GetInstructionType(MyRow["it_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Return all virtual functions in the master data set
        /// </summary>
        /// <returns>VirtualFunctionList containing VirtualFunctionObjects</returns>
        public BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunctionList GetAllVirtualFunctions()
        {
            BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunctionList oReturnList = new BOMGenerator.Logic.DataObjects.VirtualFunctionObjects.VirtualFunctionList();
            // Only the columns loaded by ReloadVirtualFunctionsDataSet are available.
            DataRow[] TempRows = this.oVirtualFunctionsDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["vf_ID"].ToString()))
                {
                    oReturnList.Add(this.GetVirtualFunction(MyRow["vf_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        /// <summary>
        /// Return all stored procedures in the master data set
        /// </summary>
        /// <returns>StoredProcedureList containing StoredProcedureObjects</returns>
        public BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedureList GetAllStoredProcedures()
        {
            BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedureList oReturnList = new BOMGenerator.Logic.DataObjects.StoredProcedureObjects.StoredProcedureList();
            DataRow[] TempRows = this.oStoredProcedureDataSet.Tables[0].Select();
            foreach (DataRow MyRow in TempRows)
            {
                if (!oReturnList.Contains(MyRow["sp_ID"].ToString()))
                {
                    oReturnList.Add(this.GetStoredProcedure(MyRow["sp_ID"].ToString()));
                }
            }
            return oReturnList;
        }

        #endregion Master Retrieval
    }

    #endregion Helper Class
}
