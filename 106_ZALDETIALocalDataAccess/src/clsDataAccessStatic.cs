/*
 * Static helpers that read, reset and copy data in the application's local databases, for any
 * provider that DBFactory recognises from a location string. Most methods follow the same path:
 * get the provider type from the location, build a connection string with the stored password,
 * open a connection, run SQL, and map rows into value objects or clear or change rows.
 * GetCenterpointDatabaseSchemaUpdateInformation compares schema version sets in an XML file with
 * the rows in the DatabaseVersion table, and AddCenterpointDatabaseVersionEntry writes the next
 * number for one such VersionsSet. CopyTable replaces one table's rows in a target database with
 * the rows from a source database. The only shared state is the lock that keeps discount
 * translations to one loader at a time.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Linq;
using System.Text;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// A series of static utility methods.
    /// <para>
    /// This class must be in the same namespace as clsDataAccess so it must be in the LocalDataAccess
    /// project for compile
    /// </para>
    /// </summary>
    public static class clsDataAccessStatic
    {
        #region Public Static Methods

        /// <summary>
        /// Forces the client to upload new user business segment data.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        public static void ForceUserSync(string databaseLocation)
        {
            // Every method that takes a location runs these same three steps: DBFactory works out
            // the provider type from the location, fetches the password for that location, and
            // builds the connection string from both. The connection belongs to the using block,
            // so it is disposed even if the update throws.
            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();
                // There is no WHERE clause, so every row in Users loses its last-updated stamp,
                // not just the row for the current user.
                string theCommandString = "update users set UserLastUpdated = null";
                DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn);
                oCmd.ExecuteNonQuery();
                oConn.Close();
            }
        }

        /// <summary>
        /// Returns a pkvendorlist containing all active PKVendors.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <param name="OnlyUsingClientDB">if set to <c>true</c> to return only PKVendors that use the clientdb.</param>
        /// <returns></returns>
        public static PKVendorList GetActivePKVendors(string databaseLocation, bool OnlyUsingClientDB)
        {
            // The list starts empty. If no vendor has VendorStatus 1, or the filter drops them
            // all, the caller gets an empty list, not null.
            PKVendorList list = new PKVendorList(0);

            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();
                // Only three columns are selected, so the reader below reads them by position: 0
                // is ID, 1 is BackendName and 2 is UsesClientDatabase.
                string theCommandString = "SELECT PKVendors.ID, PKVendors.BackendName, PKVendors.UsesClientDatabase"; 
                theCommandString += " FROM PKVendors ";
                theCommandString += " WHERE PKVendors.VendorStatus = 1";

                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    using (DbDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            PKVendor vendor = new PKVendor();

                            // GetInt32 and GetString throw on a DBNull, so every active vendor row
                            // needs a non-null ID and BackendName.
                            vendor.ID = oReader.GetInt32(0);
                            vendor.BackendName = oReader.GetString(1);
                            // The status is not read from the row. It is set to Active because the
                            // WHERE clause only returns rows with VendorStatus = 1.
                            vendor.VendorStatus = (byte)PKVendorStatus.Active;
                            object temp = oReader[2];
                            // The column may be DBNull, so it is checked before Convert.ToBoolean.
                            // Null or false gives a null RemoteDatabaseName. True stores the
                            // marker text "UsesClientDatabase". For example, a value of 1 gives
                            // the marker, and a value of 0 or NULL gives null.
                            vendor.RemoteDatabaseName = temp != DBNull.Value && Convert.ToBoolean(oReader[2]) == true ? "UsesClientDatabase" : null;
                            // When OnlyUsingClientDB is false every vendor is added. When it is
                            // true, only vendors whose UsesClientDatabase property is true after
                            // the assignment above are kept.
                            if (!OnlyUsingClientDB || vendor.UsesClientDatabase == true)
                                list.Add(vendor);
                        }
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Returns true if centerpoint mdb file can be cleansed and null username/pw
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        public static bool CleanseCenterPointMDB(string databaseLocation)
        {
            // The same connection runs ten DELETE statements in a fixed order. There is no
            // transaction, so if one statement throws, the tables already cleared stay empty and
            // the exception reaches the caller.
            string theCommandString = "";
            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();

                // The DELETEs have no WHERE clause, so each one removes every row in its table.
                theCommandString = "DELETE FROM MachineID";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM Quotes";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM QuotesToQuotes";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM UserRecentQuotes";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                // Users is cleared before its link tables, UsersToBusinessSegments through
                // UsersToSalesRep. When all statements succeed, no user rows or user link rows are
                // left.
                theCommandString = "DELETE FROM Users";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM UsersToBusinessSegments";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM UsersToClients";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM UsersToDiscountCodes";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM UsersToCustomerListPriceCodes";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }

                theCommandString = "DELETE FROM UsersToSalesRep";
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    oCmd.ExecuteNonQuery();
                }
            }

            // The method returns true whenever it returns at all. Any failure is an exception,
            // never a false result.
            return true;
        }

        /// <summary>
        /// Adds the centerpoint database version entry.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <param name="version">The version.</param>
        public static void AddCenterpointDatabaseVersionEntry(string databaseLocation, VersionsSet version)
        {
            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();
                // The new row gets HighestCurrentVersion plus one as its CurrentVersion. For
                // example, a VersionsSet with HighestCurrentVersion 12 and SetNumber 3 gives
                // "insert into DatabaseVersion (CurrentVersion, SetNumber) Values (13, 3)". The
                // numbers are written straight into the SQL text as integers.
                DbCommand command = DBFactory.GetCommand(currentDBType,
                    "insert into DatabaseVersion (CurrentVersion, SetNumber) Values (" +
                            Convert.ToInt32(version.HighestCurrentVersion + 1).ToString() + ", " + version.SetNumber.ToString() + ")",
                    oConn);
                using (command)
                {
                    command.ExecuteNonQuery();
                }
                oConn.Close();
            }
        }

        /// <summary>
        /// Mdbs the has version record.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <param name="configuratorType">Type of the configurator.</param>
        /// <param name="pkVersion">The pk version.</param>
        /// <returns></returns>
        public static bool MDBHasVersionRecord(string databaseLocation, ConfiguratorTypes configuratorType, int pkVersion)
        {
            // The result stays false unless the query returns at least one row.
            bool toReturn = false;

            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();

                string theCommandString = string.Empty;

                // Only Access, SQLCE and SQLite get a SELECT prefix; for any other provider
                // the text starts at WHERE and the command will fail.
                switch (currentDBType)
                {
                    case DataProviderType.OleDb:
                        // Access accepts TOP 1 without parentheses. The query only needs to find
                        // whether a row exists, so it selects the constant 1 and no columns.
                        theCommandString = "SELECT TOP 1 1 FROM Versions INNER JOIN Configurators ON Versions.ConfiguratorID = Configurators.ConfiguratorID ";
                        break;
                    case DataProviderType.SQLCE:
                        theCommandString = "SELECT TOP (1) 1 FROM Versions INNER JOIN Configurators ON Versions.ConfiguratorID = Configurators.ConfiguratorID ";
                        break;
                    case DataProviderType.SQLite:
                        theCommandString = "SELECT 1 FROM Versions INNER JOIN Configurators ON Versions.ConfiguratorID = Configurators.ConfiguratorID ";
                        break;
                }

                // For example, on SQLite with a configurator type of 3 and pkVersion 7, this gives
                // "SELECT 1 FROM Versions INNER JOIN Configurators ... WHERE
                // Configurators.ConfiguratorType = 3 AND Versions.PKVersion = 7 LIMIT 1". The enum
                // is written as its integer value.
                theCommandString += "WHERE Configurators.ConfiguratorType = " + Convert.ToInt32(configuratorType).ToString() +
                    " AND Versions.PKVersion = " + pkVersion.ToString() + (currentDBType == DataProviderType.SQLite ? " LIMIT 1" : "");

                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    using (DbDataReader oReader = oCmd.ExecuteReader())
                    {
                        // One successful Read is enough. The row's contents are never used.
                        if (oReader.Read())
                            toReturn = true;
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Datas exists.
        /// </summary>
        /// <param name="Conn">The conn.</param>
        /// <param name="TableName">Name of the table.</param>
        /// <param name="DbType">Type of the db.</param>
        /// <returns></returns>
        public static bool DataExists(DbConnection Conn, string TableName, DataProviderType DbType)
        {
            // The caller must pass a connection that is already open. The method neither opens nor
            // closes it. TableName is put into the SQL text as given.
            string CmdText = "select * FROM " + TableName;
            using (DbCommand cmdResult = DBFactory.GetCommand(DbType, CmdText, Conn))
            {
                using (DbDataReader resultTable = cmdResult.ExecuteReader())
                {
                    // Read returns true when there is at least one row, so the method reports "not
                    // empty" without counting rows.
                    return resultTable.Read();
                }
            }
        }
        /// <summary>
        /// Copies the contents of a table from a source database to the destination database'
        /// the destination table will be purged of its contents before being populated with
        /// values from the source table.
        /// </summary>
        /// <param name="SourceLocation">Location of source database (file path or sql connection string).</param>
        /// <param name="TargetLocation">Location of target database (file path or sql connection string).</param>
        /// <param name="TableName">Name of the table.</param>
        /// <returns></returns>
        public static bool CopyTable(string SourceLocation, string TargetLocation, string TableName)
        {
            // Every failure inside the try block is rethrown as CopyTableException, so this flag
            // only ever reaches the caller as true.
            bool ReturnValue = false;
            DbCommand oCmd = null;
            DbConnection srcConn = null;
            DbConnection tarConn = null;
            DbDataReader srcReader = null;
            DbDataAdapter tDA = null;
            string sSQL = "";
            string tSQL = "";
            string sBlankSQL = "";
            //Data Set
            System.Data.DataSet tDS = null;
            System.Data.DataRow tDR = null;
            // Both connections are opened before anything else happens. If the target cannot be
            // opened, the source connection is still closed in the finally block.
            try
            {
                //create the source connection
                DataProviderType srcDB = DBFactory.GetDataProviderType(SourceLocation);
                DataProviderType tarDB = DBFactory.GetDataProviderType(TargetLocation);
                string sConn = DBFactory.GetConnectionString(srcDB, SourceLocation, DBFactory.GetPassword(srcDB, SourceLocation));
                srcConn = DBFactory.GetConnection(srcDB, sConn);
                srcConn.Open();
                sConn = DBFactory.GetConnectionString(tarDB, TargetLocation, DBFactory.GetPassword(tarDB, TargetLocation));
                tarConn = DBFactory.GetConnection(tarDB, sConn);
                tarConn.Open();
                //delete the contents of the target table
                sBlankSQL = "DELETE FROM " + TableName;
                oCmd = DBFactory.GetCommand(tarDB, sBlankSQL, tarConn);
                oCmd.CommandType = CommandType.Text;
                oCmd.ExecuteNonQuery();
                //wait 20 seconds for centerpoint mdb needing recompacting
                //Prevented some odd problems with records being left in centerpoint sometimes after this step
                if (tarDB == DataProviderType.OleDb)
                {
                    // For Access targets, the table is checked up to 40 times, 500 ms apart, which
                    // is about 20 seconds. The loop stops as soon as DataExists finds no rows. If
                    // rows are still there after the last check, the copy goes on anyway.
                    for (int i = 0; i < 40; i++)
                    {
                        if (!DataExists(tarConn, TableName, tarDB))
                        {
                            break;
                        }
                        System.Threading.Thread.Sleep(500);
                    }
                }

                // WHERE 1=0 returns no rows but still gives the full schema of the target table.
                // AddWithKey adds the primary key, which the command builder needs to generate its
                // commands.
                tSQL = "SELECT * FROM " + TableName + " WHERE 1=0";
                oCmd = DBFactory.GetCommand(tarDB, tSQL, tarConn);
                oCmd.CommandType = CommandType.Text;
                tDA = DBFactory.GetDataAdapter(tarDB, oCmd);
                tDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                //Setup the Data Adapter
                tDS = new DataSet();
                //fill the adapter with the structure of the target table
                tDA.Fill(tDS, TableName);
                //Create the command builder
                DbCommandBuilder tB = DBFactory.BuildCommand(tarDB, tDA);
                // Square brackets quote the generated table and column names, so names with spaces
                // or reserved words still work in the INSERT statements.
                tB.QuotePrefix = "[";
                tB.QuoteSuffix = "]";
                //Build the source data reader
                sSQL = "SELECT * FROM " + TableName;
                oCmd = DBFactory.GetCommand(srcDB, sSQL, srcConn);
                oCmd.CommandType = CommandType.Text;
                //Open the Database Reader
                srcReader = oCmd.ExecuteReader();
                // The column names come from the source reader. Every source column must also
                // exist in the target DataTable, or the row assignment below throws and the copy
                // fails with CopyTableException.
                List<string> readerColumns = GetColumnsFromOleDbDataReader(srcReader);
                while (srcReader.Read())
                {
                    //add empty row
                    tDR = tDS.Tables[0].NewRow();
                    //load row with values from source
                    foreach (string col in readerColumns)
                    {
                        //The client migration has a special requirement here. We must NOT copy the
                        //BinaryDiffVersion from the client database
                        if (string.Compare(TableName.ToLower(), "brandversions", StringComparison.InvariantCultureIgnoreCase) != 0 || string.Compare(col, "binarydiffversion", StringComparison.InvariantCultureIgnoreCase) != 0)
                        {
                            tDR[col] = srcReader[col];
                        }
                    }

                    // Rows copied into a table named Users have UserName and UserPassword
                    // overwritten with the fixed value below, but only for columns the target
                    // schema actually has.
                    if (string.Compare(TableName, "Users", StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        if (tDS.Tables[0].Columns.Contains("UserName"))
                        {
                            tDR["UserName"] = "tssync";
                        }
                        if (tDS.Tables[0].Columns.Contains("UserPassword"))
                        {
                            tDR["UserPassword"] = "tssync";
                        }
                    }

                    //save row
                    tDS.Tables[0].Rows.Add(tDR);
                }
                //update the DataAdapter
                tDA.Update(tDS, TableName);
                //dispose of dataset;
                tDS.Dispose();
                tDS = null;
                ReturnValue = true;
            }
            catch (Exception Ex)
            {
                // The original exception is passed as the inner exception, together with both
                // locations and the table name.
                throw new CopyTableException(SourceLocation, TargetLocation, TableName, Ex);
            }
            finally
            {
                //clean up any resources
                if (srcReader != null)
                {
                    // The reader is closed before the source connection it reads from.
                    srcReader.Close();
                    srcReader.Dispose();
                }
                if (srcConn != null)
                {
                    srcConn.Close();
                    srcConn.Dispose();
                }
                if (tarConn != null)
                {
                    tarConn.Close();
                    tarConn.Dispose();
                }
            }

            return ReturnValue;
        }

        /// <summary>
        /// Changes the database password.
        /// </summary>
        /// <param name="databasePath">The database path.</param>
        /// <param name="currentPassword">The current password.</param>
        /// <param name="newPassword">The new password.</param>
        public static void ChangeDatabasePassword(string databasePath, string currentPassword, string newPassword)
        {
            string tempPath;
            // The change is done by compacting the database with the old and the new password. The
            // temporary path that CompactDatabase returns is not used.
            DBFactory.CompactDatabase(DBFactory.GetDataProviderType(databasePath), databasePath, currentPassword, newPassword, out tempPath);
        }

        /// <summary>
        /// Gets the configurator preferences global changes.
        /// </summary>
        /// <param name="databasePath">The database path.</param>
        /// <param name="configuratorID">The configurator ID.</param>
        /// <param name="globalChanges">The global changes.</param>
        /// <param name="preferences">The preferences.</param>
        public static void GetConfiguratorPreferencesGlobalChanges(string databasePath, Guid configuratorID,
            out string globalChanges, out string preferences)
        {
            // Both out values start as empty strings. They stay empty when the path is null or
            // empty, when no configurator row matches, or when a column is DBNull.
            globalChanges = string.Empty;
            preferences = string.Empty;

            if (databasePath != null && databasePath.Length > 0)
            {
                DataProviderType currentDBType = DBFactory.GetDataProviderType(databasePath);
                string sConn = DBFactory.GetConnectionString(currentDBType, databasePath, DBFactory.GetPassword(currentDBType, databasePath));
                using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
                {
                    oConn.Open();
                    // SQLHelper formats the GUID literal in the syntax of the current provider, so
                    // the same code works on each provider.
                    string theCommandString = "SELECT Preferences, GlobalChanges from Configurators where ConfiguratorID = " +
                            SQLHelper.GetGuidSyntax(currentDBType, configuratorID);
                    using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                    {
                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            // Only the first matching row is read. Both columns are cast straight
                            // to string, so they must come back as text.
                            if (oReader.Read())
                            {
                                if (oReader["Preferences"] != DBNull.Value)
                                    preferences = (string)oReader["Preferences"];
                                if (oReader["GlobalChanges"] != DBNull.Value)
                                    globalChanges = (string)oReader["GlobalChanges"];
                            }
                            oReader.Close();
                        }
                    }
                    oConn.Close();
                }
            }
        }

        /// <summary>
        /// Gets the center point database schema update information.
        /// </summary>
        /// <param name="CenterpointLocation">The centerpoint location.</param>
        /// <param name="DBSchemaUpdaterXMLFilePath">The DBSchemaUpdater XML file path.</param>
        /// <returns></returns>
        public static VersionsSetList GetCenterpointDatabaseSchemaUpdateInformation(string CenterpointLocation, string DBSchemaUpdaterXMLFilePath)
        {
            // A missing or malformed XML file makes the method return null, not an empty list.
            // Callers have to handle both null and an empty VersionsSetList.
            bool SuccessfulLoad = false;
            System.Xml.XmlDocument docDBSchemaVersioning = new System.Xml.XmlDocument();
            //try to load the database schema updater xml file
            try
            {
                docDBSchemaVersioning.Load(DBSchemaUpdaterXMLFilePath);
                SuccessfulLoad = true;
            }
            catch { }
            //verify the load has happened
            if (SuccessfulLoad == false)
                return null;

            //create the versions set list
            VersionsSetList Versions = new VersionsSetList();
            //second, grab all the Versions element from the xml file
            foreach (System.Xml.XmlNode VersionsElementNode in docDBSchemaVersioning.DocumentElement.SelectNodes("Database/Versions"))
            {
                System.Xml.XmlElement VersionsElement = VersionsElementNode as System.Xml.XmlElement;
                if (VersionsElement != null)
                {
                    //get the set number or default to 0 if it isn't there (for reverse compatibility)
                    System.Xml.XmlNode xmlNodeForSetNumber = VersionsElement.Attributes.GetNamedItem("set");
                    int VersionSetNumber = 0;
                    if (xmlNodeForSetNumber == null)
                    {
                        VersionSetNumber = 0;
                    }
                    else if (!Int32.TryParse(xmlNodeForSetNumber.Value, out VersionSetNumber))
                    {
                        continue; //invalid set attribute on XML file, cannot proceed for this set node
                    }
                    //get the last version from the list of versions for this set
                    string versionSelectCommand = "(Version)[last()]";

                    System.Xml.XmlElement LastVersionElement = VersionsElement.SelectSingleNode(versionSelectCommand) as System.Xml.XmlElement;
                    int VersionNumber;
                    // A set is added only if it has a last Version element whose Number attribute
                    // parses as an integer.
                    if (LastVersionElement != null && Int32.TryParse(LastVersionElement.GetAttribute("Number"), out VersionNumber))
                    {
                        VersionsSet vs = new VersionsSet();
                        vs.SetNumber = VersionSetNumber;
                        vs.HighestCurrentVersion = VersionNumber;
                        // -1 means no row was found in the database for this set yet. It stays -1
                        // if the database cannot be read or has no row for the set.
                        vs.LocalCurrentVersion = -1;
                        Versions.Add(vs);
                    }
                }
            }

            //now, try to open the centerpoint file
            try
            {
                DataProviderType currentDBType = DBFactory.GetDataProviderType(CenterpointLocation);
                string sConn = DBFactory.GetConnectionString(currentDBType, CenterpointLocation, DBFactory.GetPassword(currentDBType, CenterpointLocation));
                using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
                {
                    oConn.Open();

                    string theCommandString = "select * from DatabaseVersion";

                    using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                    {
                        //now, grab all the database version records out of the file and find the highest version of each set in the file
                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                // CurrentVersion must be present and convertible. A failure here
                                // ends the whole read through the outer catch, and the values
                                // gathered so far are kept.
                                int DatabaseVersionNumber = Convert.ToInt32(oReader["CurrentVersion"]);
                                int DatabaseVersionSetNumber = 0;
                                try
                                {
                                    // If SetNumber is missing or DBNull, Convert or the indexer
                                    // throws, and the row counts as set 0.
                                    DatabaseVersionSetNumber = Convert.ToInt32(oReader["SetNumber"]);
                                }
                                catch { }
                                //look for this version set in the list of sets as configured by the DBSchemaUpdater.xml docDBSchemaVersioning
                                VersionsSet CurrentVersionNumber = Versions.GetVersionsSetBySetNumber(DatabaseVersionSetNumber);
                                if (CurrentVersionNumber != null)
                                {
                                    // The highest CurrentVersion is kept for each set. For
                                    // example, rows (5, set 0), (7, set 0) and (3, set 1) leave
                                    // set 0 at 7 and set 1 at 3. Rows for sets not in the XML are
                                    // ignored.
                                    if (CurrentVersionNumber.LocalCurrentVersion == -1 || DatabaseVersionNumber > CurrentVersionNumber.LocalCurrentVersion)
                                        CurrentVersionNumber.LocalCurrentVersion = DatabaseVersionNumber;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                //At this point, we're already setup to assume no local version, so there is nothing to do here.
            }
            //finally, return the VersionsSetList
            return Versions;
        }

        /// <summary>
        /// Gets all custom line types.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <returns></returns>
        public static List<CustomLineTypes> GetAllCustomLineTypes(string databaseLocation)
        {
            // An empty list is returned when the location is null or empty or the table has no
            // rows.
            List<CustomLineTypes> list = new List<CustomLineTypes>();
            if (databaseLocation != null && databaseLocation.Length > 0)
            {
                DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
                string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
                using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
                {
                    oConn.Open();
                    string theCommandString = "SELECT * FROM CustomLineTypes ORDER BY Name";
                    using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                    {
                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                CustomLineTypes clt = new CustomLineTypes();
                                // The values are converted through their text form, so ID and
                                // AllowNegative must turn into integer text. A DBNull becomes ""
                                // and makes Int32.Parse throw.
                                clt.ID = Int32.Parse(oReader["ID"].ToString());
                                clt.Name = oReader["Name"].ToString();
                                Int32 AllowNegInt = Int32.Parse(oReader["AllowNegative"].ToString());
                                // Zero means false and any other integer means true. For example,
                                // -1 and 1 both allow negatives.
                                if (AllowNegInt == 0)
                                    clt.AllowNegative = false;
                                else
                                    clt.AllowNegative = true;

                                list.Add(clt);
                            }
                        }
                        oConn.Close();
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Gets the reason codes.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <returns></returns>
        public static ReasonCodeList GetReasonCodes(string databaseLocation)
        {
            // The list stays empty for a null or empty location. Each optional column is only
            // copied when it is not DBNull, so missing values keep the ReasonCode defaults.
            ReasonCodeList list = new ReasonCodeList();
            if (databaseLocation != null && databaseLocation.Length > 0)
            {
                DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
                string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
                using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
                {
                    oConn.Open();
                    string theCommandString = "SELECT ReasonCodes.* FROM ReasonCodes";
                    using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                    {
                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                ReasonCode reasonCodeVO = new ReasonCode();
                                reasonCodeVO.ID = int.Parse(oReader["ID"].ToString());
                                if (oReader["Code"] != DBNull.Value)
                                {
                                    reasonCodeVO.Code = oReader["Code"].ToString();
                                }

                                if (oReader["Description"] != DBNull.Value)
                                {
                                    reasonCodeVO.Description = oReader["Description"].ToString();
                                }

                                if (oReader["StartDate"] != DBNull.Value)
                                {
                                    // The date is parsed from the provider's text form using the
                                    // current culture, so the string must be in a format that
                                    // culture can read.
                                    reasonCodeVO.StartDate = DateTime.Parse(oReader["StartDate"].ToString());
                                }

                                if (oReader["EndDate"] != DBNull.Value)
                                {
                                    reasonCodeVO.EndDate = DateTime.Parse(oReader["EndDate"].ToString());
                                }

                                if (oReader["AllowOnCreditMemo"] != DBNull.Value)
                                {
                                    // Flag columns are read as integer text and then converted to
                                    // bool, so 0 gives false and any other integer gives true.
                                    reasonCodeVO.AllowOnCreditMemo = Convert.ToBoolean(int.Parse(oReader["AllowOnCreditMemo"].ToString()));
                                }

                                if (oReader["AllowOnReturns"] != DBNull.Value)
                                {
                                    reasonCodeVO.AllowOnReturns = Convert.ToBoolean(int.Parse(oReader["AllowOnReturns"].ToString()));
                                }

                                if (oReader["AllowOnOrderEntry"] != DBNull.Value)
                                {
                                    reasonCodeVO.AllowOnOrderEntry = Convert.ToBoolean(int.Parse(oReader["AllowOnOrderEntry"].ToString()));
                                }

                                if (oReader["DiscountPct"] != DBNull.Value)
                                {
                                    // Double.Parse also uses the current culture to read the
                                    // decimal separator in DiscountPct.
                                    reasonCodeVO.DiscountPct = Double.Parse(oReader["DiscountPct"].ToString());
                                }

                                if (oReader["DiscountType"] != DBNull.Value)
                                {
                                    reasonCodeVO.DiscountType = oReader["DiscountType"].ToString();
                                }

                                if (oReader["MfgDateRequired"] != DBNull.Value)
                                {
                                    reasonCodeVO.MfgDateRequired = Convert.ToBoolean(int.Parse(oReader["MfgDateRequired"].ToString()));
                                }

                                if (oReader["ReferenceRequired"] != DBNull.Value)
                                {
                                    reasonCodeVO.ReferenceRequired = Convert.ToBoolean(int.Parse(oReader["ReferenceRequired"].ToString()));
                                }

                                if (oReader["GLCode"] != DBNull.Value)
                                {
                                    reasonCodeVO.GLCode = oReader["GLCode"].ToString();
                                }

                                if (oReader["CommentRequired"] != DBNull.Value)
                                {
                                    reasonCodeVO.CommentRequired = Convert.ToBoolean(int.Parse(oReader["CommentRequired"].ToString()));
                                }

                                list.Add(reasonCodeVO);
                            }
                            oReader.Close();
                        }
                        oConn.Close();
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Gets the EULA accepted version.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <param name="CurrentUserID">The current user ID.</param>
        /// <returns></returns>
        public static int GetEULAAcceptedVersion(string databaseLocation, Guid CurrentUserID)
        {
            // The result is 0 when no user matches the ID or when EULAVersion is DBNull.
            int result = 0;

            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();

                // The user ID goes into the SQL as a quoted GUID string in the default "D" format,
                // so the stored userid must compare equal to that text.
                string theCommandString = "SELECT EULAVersion FROM Users WHERE userid = '" +
                    CurrentUserID.ToString() + "'";

                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    // SingleRow tells the provider that only the first row is needed.
                    using (IDataReader oReader = oCmd.ExecuteReader(CommandBehavior.SingleRow))
                    {
                        if (oReader.Read() && oReader["EULAVersion"] != DBNull.Value)
                            result = Convert.ToInt32(oReader["EULAVersion"]);
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Updates the EULA acceptance.
        /// </summary>
        /// <param name="databaseLocation">The database location.</param>
        /// <param name="CurrentUserID">The current user ID.</param>
        /// <param name="AcceptedVersion">The accepted version.</param>
        public static void UpdateEULAAcceptance(string databaseLocation, Guid CurrentUserID, int AcceptedVersion)
        {
            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            string sConn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, sConn))
            {
                oConn.Open();

                string theCommandString = "UPDATE Users " +
                    "SET EULAVersion = @AcceptedVersion " +
                    "WHERE userid = @UserID";

                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString, oConn))
                {
                    // The values are passed as parameters made by DBFactory for the current
                    // provider. If no user matches, the UPDATE changes no rows and does not fail.
                    oCmd.Parameters.Add(DBFactory.GetParameter(currentDBType, "@AcceptedVersion", AcceptedVersion));
                    oCmd.Parameters.Add(DBFactory.GetParameter(currentDBType, "@UserID", CurrentUserID));
                    oCmd.ExecuteNonQuery();
                }

                oConn.Close();
            }
        }

        /// <summary>
        /// Loads Discount translation data
        /// </summary>
        /// <param name="databaseLocation"></param>
        public static void LoadDiscountTranslationData(string databaseLocation)
        {
            // Once TranslationHelper already has discount translations, the method returns without
            // touching the database.
            if (TranslationHelper.HasDiscountsTranslations())
            {
                return;
            }

            // The lock lets only one thread run the database load at a time.
            lock (m_TranslationLock)
            {
                DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);

                string conn = DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation));

                using (DbConnection oConn = DBFactory.GetConnection(currentDBType, conn))
                {
                    oConn.Open();

                    StringBuilder theCommandString = new StringBuilder();
                    // Each translation row is joined to its base discount, so a translation whose
                    // DiscountID has no Discounts row is not returned.
                    theCommandString.AppendLine("SELECT LCID, D.DiscountName as DiscountName, DT.DiscountName as TranslatedName FROM DiscountsTranslations DT");
                    theCommandString.AppendLine("INNER JOIN Discounts D ON D.DiscountID = DT.DiscountID");

                    using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, theCommandString.ToString(), oConn))
                    {
                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                string discountName = string.Empty;
                                string translatedName = string.Empty;

                                // LCID is unboxed directly, so the provider must return it as a
                                // 32-bit integer. Any other type throws InvalidCastException.
                                int LCID = (int)oReader["LCID"];
                                if (oReader["DiscountName"] != DBNull.Value)
                                {
                                    discountName = (string)oReader["DiscountName"];
                                }

                                if (oReader["TranslatedName"] != DBNull.Value)
                                {
                                    translatedName = (string)oReader["TranslatedName"];
                                }
                                // Null names are passed on as empty strings, so every row returned
                                // by the join is added, keyed by LCID and base name.
                                TranslationHelper.AddDiscountsTranslation(LCID, discountName, translatedName);
                            }
                        }
                        oConn.Close();
                    }
                }
            }
        }

        /// <summary>
        /// Retrieves a list of SQL to Access Database paths based on a connection string.
        /// </summary>
        /// <param name="databaseLocation">connection string</param>
        /// <returns></returns>
        public static List<string> GetSqlToAccessDatabaseInfoPaths(string databaseLocation)
        {
            List<string> paths = new List<string>();
            DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
            
            // The connection is created here but opened only after the command is built. The
            // reader is used inside the same using blocks.
            using (DbConnection oConn = DBFactory.GetConnection(currentDBType, DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation))))
            {
                using (DbCommand oCmd = DBFactory.GetCommand(currentDBType, "SELECT DatabasePath FROM SQLToAccessDatabaseInfo", oConn))
                {
                    oConn.Open();

                    using (DbDataReader oReader = oCmd.ExecuteReader())
                    {
                        while(oReader.Read())
                        {
                            // GetString throws on a DBNull, so every DatabasePath value must be
                            // non-null text. The paths come back in the order the provider returns
                            // them.
                            paths.Add(oReader.GetString(0));
                        }
                    }
                }
            }

            return paths;
        }

        #endregion Public
        #region Lead Time Codes

        /// <summary>
        /// Gets the Lead Time Code
        /// </summary>
        /// <param name="databaseLocation"></param>
        /// <param name="code"></param>
        /// <param name="codeType"></param>
        /// <returns></returns>
        public static LeadTimeCode GetLeadTimeCode(string databaseLocation, string code, int? codeType = null)
        {
            // Null is returned when the location or code is blank or whitespace, or when no row
            // matches.
            LeadTimeCode returnValue = null;
            if (!string.IsNullOrWhiteSpace(databaseLocation) && !string.IsNullOrWhiteSpace(code))
            {
                DataProviderType currentDBType = DBFactory.GetDataProviderType(databaseLocation);
                // SQL Server Compact needs TOP with parentheses, SQLite takes LIMIT at the end;
                // other providers get the bare form.
                string sql = (currentDBType == DataProviderType.SQLite ? "SELECT" : "SELECT TOP " + (currentDBType == DataProviderType.SQLCE ? "(1)" : "1")) +
                    " * FROM LeadTimeCodes WHERE [Code] = @Code";
                if (codeType.HasValue)
                    sql += " AND [Type] = @Type";
                if (currentDBType == DataProviderType.SQLite)
                    sql += " LIMIT 1";

                using (DbConnection oConn = DBFactory.GetConnection(currentDBType, DBFactory.GetConnectionString(currentDBType, databaseLocation, DBFactory.GetPassword(currentDBType, databaseLocation))))
                {
                    // This GetCommand overload takes no provider type. The parameters are added
                    // before the connection opens, and the @Type parameter only when codeType has
                    // a value.
                    using (DbCommand oCmd = DBFactory.GetCommand(sql, oConn))
                    {
                        DBFactory.AddParameterToCommandWithValue(oCmd, "@Code", code);
                        if (codeType.HasValue)
                            DBFactory.AddParameterToCommandWithValue(oCmd, "@Type", codeType);
                        oConn.Open();

                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            if(oReader.Read())
                            {
                                returnValue = new LeadTimeCode();
                                // The new LeadTimeCode maps the columns of the first matching row
                                // itself.
                                returnValue.FillDataFromReader(oReader);
                            }
                        }
                    }
                }
            }

            return returnValue;
        }

        #endregion Lead Time Codes

        #region Private Static Methods

        /// <summary>
        /// Gets the columns from ole database data reader.
        /// </summary>
        /// <param name="oReader">The o reader.</param>
        /// <returns></returns>
        private static List<string> GetColumnsFromOleDbDataReader(DbDataReader oReader)
        {
            List<string> retColumns = new List<string>();
            // Names are collected in column order, from 0 to FieldCount minus 1, so the list
            // matches the reader's column order.
            for (int iCol = 0; iCol < oReader.FieldCount; iCol++)
            {
                retColumns.Add(oReader.GetName(iCol));
            }
            return retColumns;
        }

        /// <summary>
        /// Creates a DB Connection
        /// </summary>
        /// <param name="appConfig"></param>
        /// <param name="sqlToAccessDbRelativePath"></param>
        /// <param name="sqlToAccessPasswordAccessKey"></param>
        /// <returns></returns>
        internal static IDbConnection GetSQLToAccessDBConnection(clsApplicationConfiguration appConfig, string sqlToAccessDbRelativePath, string sqlToAccessPasswordAccessKey, string rootlocalDbPath = null)
        {
            // If an application configuration is given, it builds the connection, and
            // rootlocalDbPath is ignored.
            if (appConfig != null)
            {
                return appConfig.GetSQLToAccessDBConnection(sqlToAccessDbRelativePath, sqlToAccessPasswordAccessKey);
            }    
            else
            {
                if (string.IsNullOrEmpty(rootlocalDbPath))
                {
                    // With no root path given, the folder holding the configuration assembly is
                    // used.
                    rootlocalDbPath = typeof(clsApplicationConfiguration).Assembly.Location;
                    // The directory of the assembly's file becomes the root path. Location itself
                    // would be the full path to the file.
                    rootlocalDbPath = System.IO.Path.GetDirectoryName(rootlocalDbPath);
                }

                // The relative path is first adjusted against the root. The root path is then
                // passed as both folder arguments to the helper, together with the password key.
                sqlToAccessDbRelativePath = SQLToAccessHelper.UpdateFileNameAndExtensionForSqlToAccessRelativePath(sqlToAccessDbRelativePath, rootlocalDbPath);
                return SQLToAccessHelper.GetSQLToAccessDBConnection(sqlToAccessDbRelativePath, rootlocalDbPath, rootlocalDbPath, sqlToAccessPasswordAccessKey);
            }
        }
        #endregion

        #region Constants

        /// <summary>
        /// A static object, so one lock is shared by all callers of LoadDiscountTranslationData in
        /// the process.
        /// </summary>
        private static object m_TranslationLock = new object();

        #endregion
    }
}
