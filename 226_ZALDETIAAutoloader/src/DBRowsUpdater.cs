/*
 * Applies row changes, described in an XML document, to a database through a connection and
 * transaction that the caller supplies. UpdateDatabaseRows2 reads the XML from a file and applies
 * only the version whose number is taken from that file's name. UpdateDatabaseRows takes the XML
 * as a string and applies every version that has a Tables element. Both walk Database > Versions >
 * version > Tables > table > action > row. For each row, the first attribute chooses delete or
 * add-or-update. Add-or-update runs a keyed SELECT in VerifyAddOrUpdate, which fills one shared
 * DataSet that AddRow or UpdateRow then write back. The DataSet is cleared after every row, so
 * Tables[0] only ever holds the current row's query result.
 */
using System;
using System.IO;
using System.Collections;
using System.Xml;
using System.Data;
using System.Data.Common;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.Exception;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Summary description for DBRowsUpdater.
    /// </summary>
    public static class DBRowsUpdater
    {
        /// <summary>
        /// Find a database version in an XML file
        /// </summary>
        /// <param name="xmlSource">XML file path</param>
        /// <param name="version">Database version</param>
        /// <returns>answer</returns>
        public static bool FindDatabaseVersion(string xmlSource, int version)
        {
            XmlDocument xmldocData = new XmlDocument();
            // Setting XmlResolver to null stops the loader from resolving external resources such
            // as DTDs or entities.
            xmldocData.XmlResolver = null;
            xmldocData.Load(xmlSource);

            XmlNode root = xmldocData.DocumentElement;
            // Both nodes are looked up as direct children, first Database under the document
            // element and then Versions under Database, so the XML must have that shape.
            XmlNode database = root.SelectSingleNode("Database");
            XmlNode versions = database.SelectSingleNode("Versions");
            XmlNode tables = null;

            XmlNamedNodeMap attr = database.Attributes;
            // Returns true only when some child of Versions has a first attribute whose text
            // equals version.ToString(); for example, 12 matches "12" but not "012". The Tables
            // node that is found is not used here.
            if (VerifyDBVersion(version, versions, ref tables))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Updates row change records
        /// </summary>
        /// <param name="oConnection">database connection</param>
        /// <param name="oTransaction">database transaction</param>
        /// <param name="rootDirectory">full path for root directory of execution</param>
        /// <param name="DatabaseLocation">full path for target database</param>
        /// <param name="xmlSource">XML file path</param>
        /// <returns>answer</returns>
        public static bool UpdateDatabaseRows2(IDbConnection oConnection, IDbTransaction oTransaction, string rootDirectory, string DatabaseLocation, string xmlSource)
        {
            // When either the connection or the transaction is null, the method returns false
            // without throwing and without reading any file.
            bool bRetVal = false;
            if(oConnection == null || oTransaction == null)
                return bRetVal;

            // The provider type comes from the database path and is passed on to every command,
            // adapter and GUID formatting call below.
            DataProviderType dataProviderType = DBFactory.GetDataProviderType(DatabaseLocation);

            //obtain target version from the file name
            int targetVersion = -1;
            // Takes the target version from the file name. The path is split on underscores and
            // scanned from the last part backwards, with anything after the last dot removed. For
            // example, "upd_db_42.xml" gives "upd", "db" and "42.xml"; the last part becomes "42",
            // so targetVersion is 42. If no part parses, the value stays -1.
            string[] fParts = xmlSource.Split(new char[] { '_' });
            for (int i = fParts.Length - 1; i >= 0; i--)
            {
                string part = "";
                // Only the text after the last dot is removed, so "42.v.xml" becomes "42.v", which
                // does not parse.
                if (fParts[i].Contains("."))
                    part = fParts[i].Substring(0, fParts[i].LastIndexOf('.'));
                else
                    part = fParts[i];

                // A failed parse is swallowed and targetVersion keeps its previous value. A part
                // that parses to a negative number does not stop the scan.
                try
                {
                    targetVersion = int.Parse(part);
                }
                catch { }
                if (targetVersion > -1)//stop after the first valid number
                    break;
            }

            try
            {
                // The two strings are joined with no separator added, so the caller must supply
                // one. The database file must also be writable, while the XML file only has to
                // exist. A failed check surfaces as the SolvaLin that is rethrown below.
                if (VerifyFile(rootDirectory + DatabaseLocation, false) && VerifyFile(xmlSource, true))
                {
                    DataSet dsData = new DataSet();
                    XmlDocument xmldocData = new XmlDocument();
                    xmldocData.XmlResolver = null;
                    xmldocData.Load(xmlSource);

                    XmlNode root = xmldocData.DocumentElement;
                    XmlNode database = root.SelectSingleNode("Database");
                    XmlNode versions = database.SelectSingleNode("Versions");
                    XmlNode tables = null;

                    XmlNamedNodeMap attr = database.Attributes;
                    // The second attribute of Database, read by position rather than by name, must
                    // name the same file as DatabaseLocation. The version is looked up only after
                    // that check passes, and VerifyDB throws on a mismatch.
                    if(VerifyDB(attr.Item(1).Value, DatabaseLocation) && VerifyDBVersion(targetVersion, versions, ref tables))
                    {
                        // The result starts as true and is ANDed with each row's result. One
                        // failed row makes the whole call return false, but the remaining rows are
                        // still processed.
                        bRetVal = true;
                        foreach (XmlNode table in tables.ChildNodes)
                        {
                            attr = table.Attributes;
                            // The table name is the first attribute of the table node, read by
                            // position.
                            string tblName = attr.Item(0).Value;

                            // The action nodes are only walked through. The operation comes from
                            // each row's own first attribute.
                            foreach (XmlNode tblAction in table.ChildNodes)
                            {
                                foreach (XmlNode row in tblAction.ChildNodes)
                                {
                                    attr = row.Attributes;
                                    ArrayList keyColumn = FindKeyColumn(row);
                                    // "0" and "1" both lead to add-or-update, and any other value
                                    // deletes the row. Whether the row is inserted or updated
                                    // depends on whether the key already exists in the database,
                                    // not on which of the two values was given.
                                    if (attr.Item(0).Value == "0" || attr.Item(0).Value == "1")
                                    {
                                        DbDataAdapter mySqlDataAdapter;
                                        IDbCommand mySqlCommand;
                                        DbCommandBuilder mySqlCommandBuilder;

                                        // Creates the command, builder and adapter through out
                                        // parameters and fills dsData with the rows that match the
                                        // keys. It returns true when no row matched.
                                        bool bAdd = VerifyAddOrUpdate(row, keyColumn, tblName, out mySqlDataAdapter,
                                                            out mySqlCommand, out mySqlCommandBuilder, dsData, dataProviderType, oConnection, oTransaction);
                                        // The stacked using statements dispose the adapter, then
                                        // the builder, then the command after each row, so these
                                        // objects are never reused across rows.
                                        using (mySqlCommand)
                                        using (mySqlCommandBuilder)
                                        using (mySqlDataAdapter)
                                        {
                                            if(bAdd)
                                                bRetVal &= AddRow(row, keyColumn, tblName, mySqlDataAdapter, dsData);
                                            else
                                                bRetVal &= UpdateRow(row, keyColumn, tblName, mySqlDataAdapter, dsData, dataProviderType);
                                        }
                                    }
                                    else
                                        bRetVal &= DeleteRow(row, keyColumn, tblName, dataProviderType, oConnection, oTransaction);
                                    // Clear empties the rows but keeps the tables.
                                    // VerifyAddOrUpdate also clears the Tables collection before
                                    // its next Fill.
                                    dsData.Clear();
                                }
                            }
                        }
                    }
                    else
                        bRetVal = false;
                }
            }
            catch (SolvaLin ex)
            {
                // Only SolvaLin and DbException are wrapped. Errors such as XML parse or
                // file errors reach the caller unchanged.
                throw new SolvaLin(ex.ErrorDescription, ex.ErrorSource);
            }
            catch (DbException e)
            {
                // Database errors are rethrown as SolvaLin, keeping only the message and
                // source.
                throw new SolvaLin(e.Message, e.Source);
            }
            
            // A matched version whose Tables element has no rows still returns true.
            return bRetVal;
        }

        /// <summary>
        /// Updates row change records
        /// </summary>
        /// <param name="oConnection">database connection</param>
        /// <param name="oTransaction">database transaction</param>
        /// <param name="XMLUpdates">Full path for XML records</param>
        /// <param name="rootDirectory">full path for root directory of execution</param>
        /// <param name="databaseLocation">full path for target database</param>
        /// <returns></returns>
        public static bool UpdateDatabaseRows(IDbConnection oConnection, IDbTransaction oTransaction, string XMLUpdates, string rootDirectory, string databaseLocation)
        {
            bool bRetVal = false;
            if (oConnection == null || oTransaction == null)
                return bRetVal;

            DataProviderType dataProviderType = DBFactory.GetDataProviderType(databaseLocation);

            try
            {
                // Unlike UpdateDatabaseRows2, there is no XML file to check and no target version.
                // Every version in the document is applied in document order.
                if (VerifyFile(rootDirectory + databaseLocation, false))
                {
                    DataSet dsData = new DataSet();
                    XmlDocument xmldocData = new XmlDocument();
                    xmldocData.XmlResolver = null;

                    // LoadXml parses XMLUpdates as XML text, not as a path.
                    xmldocData.LoadXml(XMLUpdates);

                    XmlNode root = xmldocData.DocumentElement;
                    XmlNode database = root.SelectSingleNode("Database");
                    XmlNode versions = database.SelectSingleNode("Versions");
                    XmlNode tables = null;

                    XmlNamedNodeMap attr = database.Attributes;
                    if (VerifyDB(attr.Item(1).Value, databaseLocation))
                    {
                        foreach (XmlNode version in versions.ChildNodes)
                        {
                            attr = version.Attributes;
                            // A first attribute that is not numeric throws FormatException, which
                            // the handlers below do not catch.
                            int Versioning = Convert.ToInt32(attr.Item(0).Value);

                            tables = version.SelectSingleNode("Tables");

                            // A version without a Tables child is skipped and leaves the result
                            // unchanged.
                            if (tables != null)
                            {
                                // The result is set to true at the start of each version that has
                                // Tables, and is then ANDed with that version's row results.
                                bRetVal = true;
                                foreach (XmlNode table in tables.ChildNodes)
                                {
                                    attr = table.Attributes;
                                    string tblName = attr.Item(0).Value;

                                    foreach (XmlNode tblAction in table.ChildNodes)
                                    {
                                        foreach (XmlNode row in tblAction.ChildNodes)
                                        {
                                            attr = row.Attributes;
                                            ArrayList keyColumn = FindKeyColumn(row);

                                            // Same rule as in UpdateDatabaseRows2: "0" or "1"
                                            // means add-or-update, and anything else means delete.
                                            if (attr.Item(0).Value == "0" || attr.Item(0).Value == "1")
                                            {
                                                DbDataAdapter mySqlDataAdapter;
                                                IDbCommand mySqlCommand;
                                                DbCommandBuilder mySqlCommandBuilder;

                                                bool bAdd = VerifyAddOrUpdate(row, keyColumn, tblName, out mySqlDataAdapter,
                                                                    out mySqlCommand, out mySqlCommandBuilder, dsData, dataProviderType, oConnection, oTransaction);
                                                using (mySqlCommand)
                                                using (mySqlCommandBuilder)
                                                using (mySqlDataAdapter)
                                                {
                                                    if (bAdd)
                                                        bRetVal &= AddRow(row, keyColumn, tblName, mySqlDataAdapter, dsData);
                                                    else
                                                        bRetVal &= UpdateRow(row, keyColumn, tblName, mySqlDataAdapter, dsData, dataProviderType);
                                                }
                                            }
                                            else
                                                bRetVal &= DeleteRow(row, keyColumn, tblName, dataProviderType, oConnection, oTransaction);
                                            // Clearing here keeps one row's query result out of
                                            // the next row's Tables[0].
                                            dsData.Clear();
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else
                        bRetVal = false;
                }
            }
            catch (SolvaLin ex)
            {
                // A SolvaLin is rebuilt from its description and source, exactly as in
                // UpdateDatabaseRows2.
                throw new SolvaLin(ex.ErrorDescription, ex.ErrorSource);
            }
            catch (DbException e)
            {
                // Database errors are rethrown as SolvaLin with only their message and source. XML
                // and format errors reach the caller unchanged.
                throw new SolvaLin(e.Message, e.Source);
            }

            // Returns false when no version has a Tables child.
            return bRetVal;
        }

        /// <summary>
        /// Finds the key column of a table row
        /// </summary>
        /// <param name="rowNode">non-key row data</param>
        /// <returns>answer</returns>
        private static ArrayList FindKeyColumn(XmlNode rowNode)
        {
            // Reads each column's attributes by position: the second is compared
            // case-insensitively to "TRUE" and the first gives the name. For example, Name="Id"
            // Key="true" adds "Id", which assumes Name comes before Key.
            string keyColumn = "";
            int count = 0;
            XmlNamedNodeMap columnAttr = null;
            ArrayList keyColumns = new ArrayList();
            foreach (XmlNode column in rowNode.ChildNodes)
            {
                columnAttr = column.Attributes;
                if (columnAttr.Item(1).Value.ToUpper() == "TRUE")
                {
                    keyColumn = columnAttr.Item(0).Value.ToString();
                    keyColumns.Add(keyColumn);
                }
                count++;
            }
            // A row with no key columns gives an empty list.
            return keyColumns;
        }

        /// <summary>
        /// Verifies existence of a file
        /// </summary>
        /// <param name="sFile">full path of the file</param>
        /// <param name="bReadOnly">true in case of read only conditions</param>
        /// <returns>answer</returns>
        private static bool VerifyFile(string sFile, bool bReadOnly)
        {
            bool bRetVal = false;
            // This method never returns false. A missing file, or a read-only file when bReadOnly
            // is false, throws a SolvaLin.
            if (File.Exists(sFile))
            {
                // In read-only mode only the file's existence matters.
                if (bReadOnly)
                    bRetVal = true;
                else
                {
                    FileAttributes fa = File.GetAttributes(sFile);
                    // Only the ReadOnly flag is tested. Other attributes, such as Hidden or
                    // Archive, do not block an update.
                    bool bRO = ((fa & FileAttributes.ReadOnly) > 0);
                    if (!bRO)
                        bRetVal = true;
                    else
                    {
                        bRetVal = false;
                        string msg = "Cannot update file [" + sFile + "] as it is read-only.";
                        string c = "DBRowUpdater.VerifyFile";
                        throw new SolvaLin(msg, c);
                    }
                }
            }
            else
            {
                bRetVal = false;
                string msg = "File [" + sFile + "] doesn't exist.";
                string c = "DBRowUpdater.VerifyFile";
                throw new SolvaLin(msg, c);
            }
            return bRetVal;
        }

        /// <summary>
        /// Verifies the target database in the XML with the selected (source) database
        /// </summary>
        /// <param name="sTargetDatabase">target database</param>
        /// <param name="sSourceDatabase">source database</param>
        /// <returns>answer</returns>
        private static bool VerifyDB(string sTargetDatabase, string sSourceDatabase)
        {
            bool bRetVal = false;
            // Only the file names are compared, after trimming and upper-casing, so directories
            // are ignored. For example, "C:\a\Data.mdb" matches "D:\b\DATA.MDB ".
            if (Path.GetFileName(sSourceDatabase).Trim().ToUpper() == Path.GetFileName(sTargetDatabase).Trim().ToUpper())
                bRetVal = true;
            else
            {
                bRetVal = false;
                string msg, c;
                msg = "Source database [" + sSourceDatabase + "] and target database [" + sTargetDatabase + "] doesn't match.";
                c = "DBRowUpdater.VerifyDB";
                throw new SolvaLin(msg, c);
            }
            return bRetVal;
        }


        /// <summary>
        /// Veifies if the current version is available in the records
        /// </summary>
        /// <param name="targetVersion">target version</param>
        /// <param name="versionsNode">Versions node data</param>
        /// <param name="tablesNode">Tables node data</param>
        /// <returns>answer</returns>
        private static bool VerifyDBVersion(int targetVersion, XmlNode versionsNode, ref XmlNode tablesNode)
        {
            // Text comparison against the decimal form of targetVersion, and the first match wins.
            // tablesNode is assigned only on a match, so it keeps its incoming value otherwise,
            // and it becomes null when the matching version has no Tables child.
            bool bVerified = false;
            XmlNamedNodeMap attr = null;
            foreach (XmlNode version in versionsNode.ChildNodes)
            {
                attr = version.Attributes;
                if (attr.Item(0).Value == targetVersion.ToString())
                {
                    bVerified = true;
                    tablesNode = version.SelectSingleNode("Tables");
                    break;
                }
            }
            return bVerified;
        }

        /// <summary>
        /// Formats a key column value for equality check
        /// (column followed by value)
        /// </summary>
        /// <param name="rowNode">row data</param>
        /// <param name="tableName">table name</param>
        /// <returns>answer</returns>
        private static string GetFullKeyEqualityClause(XmlNode rowNode, string tableName, 
            DataProviderType ProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            // Reads the Key and Name attributes by name, unlike FindKeyColumn. bool.Parse accepts
            // only "true" or "false" in any case, so a value such as "1" throws FormatException.
            string sFullKeyEqualityClause = string.Empty;
            bool bAndNeeded = false;
            //Go through the key columns and form a where clause using 
            //the value from XML, the column name and table name
            for (int i = 0; i < rowNode.ChildNodes.Count; i++)
            {
                XmlNode element = rowNode.ChildNodes[i];
                if (bool.Parse(element.Attributes["Key"].Value))
                {
                    string columnName = element.Attributes["Name"].Value.ToString();
                    string sValue = rowNode.ChildNodes[i].InnerText.ToString();
                    string sValueFmtd;

                    // The literal format is chosen in this order: GUID, date, integer, then quoted
                    // string. The integer test is the only one that queries the database.
                    if (IsGuid(sValue))
                        sValueFmtd = DBFactory.FormatGuid(ProviderType, sValue);
                    else if (IsDate(sValue) && sValue.IndexOf('#') < 0)
                        sValueFmtd = "#" + sValue + "#";
                    else if (IsInteger(sValue, columnName, tableName, ProviderType, connection, transaction))
                        sValueFmtd = sValue;
                    else
                    {
                        // Single quotes are doubled so the value stays one SQL literal. For
                        // example, O'Brien becomes 'O''Brien'.
                        if (sValue.Contains("'"))
                            sValue = sValue.Replace("'", "''");
                        sValueFmtd = "'" + sValue + "'";
                    }
                    // Each pair has the form [Column] = literal. A second key column is joined
                    // with " AND ", as in [A] = 1 AND [B] = 'x'.
                    string s = QuoteIdentifier(columnName) + " = " + sValueFmtd;
                    if (bAndNeeded)
                        s = " AND " + s;
                    sFullKeyEqualityClause += s;
                    bAndNeeded = true;
                }
            }
            // With no key columns the clause is empty, and the callers' statements end with
            // nothing after WHERE.
            return sFullKeyEqualityClause;
        }

        /// <summary>
        /// Verifies if the row should be added or updated
        /// </summary>
        /// <param name="rowNode">row data</param>
        /// <param name="keyColumn">key column data</param>
        /// <param name="tableName">table name</param>
        /// <param name="mySqlDataAdapter">adapter</param>
        /// <param name="mySqlCommand">command</param>
        /// <param name="mySqlCommandBuilder">command builder</param>
        /// <param name="dsData">dataset</param>
        /// <returns>answer</returns>
        private static bool VerifyAddOrUpdate(XmlNode rowNode, ArrayList keyColumn, string tableName, out DbDataAdapter mySqlDataAdapter,
                                    out IDbCommand mySqlCommand, out DbCommandBuilder mySqlCommandBuilder, DataSet dsData,
                                    DataProviderType ProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            // Selects the existing rows whose key values equal the ones in the XML row.
            string sSQLGrab = "SELECT * from " + QuoteIdentifier(tableName) + " WHERE " + GetFullKeyEqualityClause(rowNode, tableName, ProviderType, connection, transaction);

            mySqlCommand = DBFactory.GetCommand(ProviderType, sSQLGrab, connection);
            mySqlCommand.CommandType = CommandType.Text;
            // The command is enlisted in the caller's transaction. ADO.NET providers reject
            // commands on a connection that has a pending local transaction unless Transaction is
            // set.
            mySqlCommand.Transaction = transaction;

            mySqlDataAdapter = DBFactory.GetDataAdapter(ProviderType, mySqlCommand);
            // The builder derives insert, update and delete commands from this SELECT. Generating
            // the update and delete commands needs key or unique column information in the result,
            // or the builder throws InvalidOperationException.
            mySqlCommandBuilder = DBFactory.GetCommandBuilder(ProviderType, mySqlDataAdapter);

            //Quote the table and column
            mySqlCommandBuilder.QuotePrefix = "[";
            mySqlCommandBuilder.QuoteSuffix = "]";
            // The commands are generated after the bracket quote characters are set.
            // DbCommandBuilder does not allow QuotePrefix or QuoteSuffix to change once a command
            // has been generated.
            mySqlDataAdapter.InsertCommand = mySqlCommandBuilder.GetInsertCommand();
            mySqlDataAdapter.UpdateCommand = mySqlCommandBuilder.GetUpdateCommand();
            mySqlDataAdapter.DeleteCommand = mySqlCommandBuilder.GetDeleteCommand();
            // AddWithKey loads primary key information with the schema. The tables of an earlier
            // row are dropped first, so Fill makes the table named tableName as Tables[0] and adds
            // the matching rows to it.
            mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            dsData.Tables.Clear();
            mySqlDataAdapter.Fill(dsData, tableName);

            //If a row with same key exists, update that row otherwise 
            //add a new row to be inserted
            if (dsData.Tables[0].Rows.Count > 0)
                return false;//not a new row
            else
                return true;//new row
        }

        /// <summary>
        /// Adds a new row
        /// </summary>
        /// <param name="rowNode">row data</param>
        /// <param name="keyColumn">key column data</param>
        /// <param name="tableName">table name</param>
        /// <param name="mySqlDataAdapter">adapter</param>
        /// <param name="dsData">dataset</param>
        /// <returns>answer</returns>
        private static bool AddRow(XmlNode rowNode, ArrayList keyColumn, string tableName, DbDataAdapter mySqlDataAdapter, DataSet dsData)
        {
            bool bRetVal = true;

            // Inserts only when the keyed SELECT found nothing. Any other count returns false
            // without writing.
            if (dsData != null && dsData.Tables[0].Rows.Count == 0)
            {
                DataRow newRow = dsData.Tables[0].NewRow();
                for (int i = 0; i < rowNode.ChildNodes.Count; i++)
                {
                    XmlNode element = rowNode.ChildNodes[i];
                    // For key columns, bool.Parse on Key throws on text other than true or false.
                    // A column name that is not in the table throws when it is assigned.
                    bool isKeyColumn = bool.Parse(element.Attributes["Key"].Value);
                    string columnName = element.Attributes["Name"].Value.ToString();
                    if (isKeyColumn)
                    {
                        string strData = element.InnerText;
                        // GUID-looking key text is stored as a Guid. Other text is assigned as a
                        // string, and the DataColumn converts it to the column's type.
                        if (IsGuid(strData))
                            newRow[columnName] = new Guid(strData);
                        else
                            newRow[columnName] = strData;
                    }
                    else
                    {
                        bool isNull = false;
                        // The Null attribute is optional and applies only to non-key columns. When
                        // it is absent, the element text is stored, so an empty element stores an
                        // empty string, not DBNull.
                        XmlNode attribute = element.Attributes.GetNamedItem("Null");
                        if (attribute != null)
                            isNull = bool.Parse(attribute.Value);

                        if (isNull)
                            newRow[columnName] = DBNull.Value;
                        else
                            newRow[columnName] = element.InnerText;
                    }
                }
                dsData.Tables[0].Rows.Add(newRow);
                // Update sees one Added row and runs the builder's InsertCommand for it.
                mySqlDataAdapter.Update(dsData, tableName);
                bRetVal = true;
            }
            else
            {
                bRetVal = false;
            }

            return bRetVal;
        }

        /// <summary>
        /// Updates a row
        /// </summary>
        /// <param name="rowNode">row data</param>
        /// <param name="keyColumn">key column</param>
        /// <param name="tableName">table name</param>
        /// <param name="mySqlDataAdapter">adapter</param>
        /// <param name="dsData">dataset</param>
        /// <returns>answer</returns>
        private static bool UpdateRow(XmlNode rowNode, ArrayList keyColumn, string tableName, DbDataAdapter mySqlDataAdapter,
                                                        DataSet dsData, DataProviderType dataProviderType)
        {
            bool bRetVal = false;

            // Updates only when exactly one row matched. A key that matches several rows returns
            // false and writes nothing.
            if (dsData != null && dsData.Tables[0].Rows.Count == 1)
            {
                for (int i = 0; i < rowNode.ChildNodes.Count; i++)
                {
                    XmlNode element = rowNode.ChildNodes[i];

                    bool isKeyColumn = bool.Parse(element.Attributes["Key"].Value);
                    string columnName = element.Attributes["Name"].Value.ToString();
                    // Key columns are assigned again with the same values they were selected by,
                    // using the same GUID conversion as AddRow.
                    if (isKeyColumn)
                    {
                        string strData = element.InnerText;
                        if (IsGuid(strData))
                            dsData.Tables[0].Rows[0][columnName] = new Guid(element.InnerText);
                        else
                            dsData.Tables[0].Rows[0][columnName] = element.InnerText;
                    }
                    else
                    {
                        bool isNull = false;
                        XmlNode attribute = element.Attributes.GetNamedItem("Null");
                        if (attribute != null)
                            isNull = bool.Parse(attribute.Value);

                        if (isNull)
                            dsData.Tables[0].Rows[0][columnName] = DBNull.Value;
                        else
                            dsData.Tables[0].Rows[0][columnName] = element.InnerText;
                    }
                }
                // Update sees the Modified row and runs the builder's UpdateCommand for it.
                mySqlDataAdapter.Update(dsData, tableName);
                bRetVal = true;
            }
            else
            {
                bRetVal = false;
            }

            return bRetVal;
        }


        /// <summary>
        /// Deletes a row
        /// </summary>
        /// <param name="rowNode">row data</param>
        /// <param name="keyColumn">key column</param>
        /// <param name="tableName">table name</param>
        /// <param name="dataProviderType">type of DB</param>
        /// <param name="connection">database connection</param>
        /// <param name="transaction">database transaction</param>
        /// <returns>answer</returns>
        private static bool DeleteRow(XmlNode rowNode, ArrayList keyColumn, string tableName, DataProviderType dataProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            bool bRetVal = true;
            // Deletes by the same key clause that VerifyAddOrUpdate uses for its SELECT.
            string sSQL = "DELETE from " + QuoteIdentifier(tableName) + " WHERE " + GetFullKeyEqualityClause(rowNode, tableName, dataProviderType, connection, transaction);

            using (IDbCommand mySqlCommand = DBFactory.GetCommand(dataProviderType, sSQL, connection))
            {
                mySqlCommand.CommandType = CommandType.Text;
                mySqlCommand.Transaction = transaction;
                // The affected-row count is ignored, so the method returns true even when no row
                // matched the keys.
                mySqlCommand.ExecuteNonQuery();
            }
            return bRetVal;
        }

        /// <summary>
        /// Wraps a table or column name in brackets
        /// </summary>
        /// <param name="name">table or column name</param>
        /// <returns>bracketed name</returns>
        private static string QuoteIdentifier(string name)
        {
            // Closing brackets inside the name are doubled so the name stays one identifier. For
            // example, a]b becomes [a]]b].
            return "[" + name.Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Returns true if the parameter is guid
        /// </summary>
        /// <param name="Data">parameter to verify</param>
        /// <returns>answer</returns>
        private static bool IsGuid(string Data)
        {
            bool bIsGuid = false;
            try
            {
                // The Guid constructor accepts several text forms, such as with or without hyphens
                // or braces. Any exception, including one for null, yields false.
                new Guid(Data);
                bIsGuid = true;
            }
            catch {}
            return bIsGuid;
        }

        /// <summary>
        /// Returns true if the parameter is integer, assuming that it is a value for Identity column.
        /// </summary>
        /// <param name="Data">parameter to verify</param>
        /// <param name="sColumn">key column</param>
        /// <param name="sTable">table name</param>
        /// <param name="ProviderType">type of DB</param>
        /// <param name="connection">database connection</param>
        /// <param name="transaction">database transaction</param>
        /// <returns>answer</returns>
        private static bool IsInteger(string Data, string sColumn, string sTable,
            DataProviderType ProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            bool bIsInteger = false;
            int val;
            // The value must parse as Int32, so a number too large for Int32 is treated as a
            // string literal even for a 64-bit column.
            bIsInteger = int.TryParse(Data, out val);
            if (bIsInteger)
            {
                DbDataAdapter myAdapter = DBFactory.GetDataAdapter(ProviderType,
                                        "SELECT * FROM " + QuoteIdentifier(sTable) + " WHERE 1=0", connection, transaction);
                DataSet myDataSet = new DataSet();
                myAdapter.FillSchema(myDataSet, SchemaType.Source);
                foreach (DataColumn column in myDataSet.Tables[0].Columns)
                {
                    // The column name match is case-sensitive. If no column matches, the result
                    // stays true from the parse. A matched column that is not one of the listed
                    // integer types makes a numeric value, for example "7" in a text column,
                    // become the quoted literal '7'.
                    if (column.ColumnName == sColumn)
                        bIsInteger = column.DataType == Type.GetType("System.Int16") ||
                                     column.DataType == Type.GetType("System.Int32") ||
                                     column.DataType == Type.GetType("System.Int64") ||
                                     column.DataType == Type.GetType("System.UInt16") ||
                                     column.DataType == Type.GetType("System.UInt32") ||
                                     column.DataType == Type.GetType("System.UInt64") ||
                                     column.DataType == Type.GetType("System.Byte");
                }
            }
            return bIsInteger;
        }

        /// <summary>
        /// Returns true if the parameter is date
        /// </summary>
        /// <param name="Data">parameter to verify</param>
        /// <returns>answer</returns>
        private static bool IsDate(string Data)
        {
            bool bIsDate = false;
            try
            {
                // DateTime.Parse uses the current culture, so whether a value is treated as a date
                // depends on the machine's settings. Any exception yields false.
                DateTime.Parse(Data);
                bIsDate = true;
            }
            catch { }
            return bIsDate;
        }
    }
}
