/*
 * Applies row changes described in an XML update document to a database, using a connection and
 * transaction that the caller owns and passes in. The document has a Database element whose second
 * attribute names the database file, and a Versions element whose version children each hold a
 * Tables element. Under Tables, each table element holds groups of row elements, and each row
 * holds column elements that carry Name and Key attributes. For each row, the key columns build a
 * WHERE clause. A SELECT then fills a shared DataSet, and the row is inserted when nothing matched
 * or updated when a match was found, while rows with other action codes are deleted directly. The
 * DataSet is cleared after every row, so the row-count checks in AddRow and UpdateRow only ever
 * see the current row's SELECT result.
 */
using System;
using System.IO;
using System.Data;
using System.Data.Common;
using System.Xml;
using System.Collections;
using ZALDETIA.AutoloaderException;

namespace ZALDETIA.AutoloaderLib
{
    public static class DBRowsUpdater
    {
        /// <summary>
        /// Loads the XML file at xmlSource and reports whether any version element under
        /// Database/Versions has a first attribute equal to version. The Tables node that the
        /// lookup finds is discarded here.
        /// </summary>
        public static bool FindDatabaseVersion(string xmlSource, int version)
        {
            XmlDocument xdocDocument = new XmlDocument();
            // With no resolver, external DTDs and entities named in the document are not fetched
            // while loading.
            xdocDocument.XmlResolver = null;
            xdocDocument.Load(xmlSource);
            // Expects the root element to have a Database child. If it has none, SelectSingleNode
            // returns null and the next line throws a NullReferenceException.
            XmlNode xhtmlDatabase = xdocDocument.DocumentElement.SelectSingleNode("Database");
            XmlNode xhtmlVersions = xhtmlDatabase.SelectSingleNode("Versions");
            XmlNode xhtmlTables = null;
            XmlNamedNodeMap nodeAttr = xhtmlDatabase.Attributes;
            // VerifyDBVersion compares the attribute as text against version.ToString(), so an
            // attribute written as "012" does not match 12.
            if (VerifyDBVersion(version, xhtmlVersions, ref xhtmlTables))
                return true;
            return false;
        }

        /// <summary>
        /// Reads the target version from the update file's name, checks the database file is
        /// writable and the name and version match, then applies every row of that version inside
        /// the caller's transaction. Returns false when the connection or transaction is null or
        /// the version or its tables are missing. It throws SolvaLin when either file check
        /// fails or the database name differs.
        /// </summary>
        public static bool UpdateDatabaseRows2(IDbConnection oConnection, IDbTransaction oTransaction, string rootDirectory, string DatabaseLocation, string xmlSource)
        {
            try
            {
                // A value of -1 means no version was found yet. If no piece of the file name
                // parses as a number, it stays -1 and the version lookup below finds no match.
                int version = -1;
                bool bReturn = false;
                if (oConnection == null || oTransaction == null)
                    return false;
                DataProviderType providerType = DataProviderType.OleDb;
                // The provider type is worked out from the database location. It decides which
                // command, adapter and builder types DBFactory creates for every row.
                providerType = DBFactory.GetDataProviderType(DatabaseLocation);
                // The whole path is split on underscores, so underscores in directory names also
                // produce pieces. Scanning from the last piece reaches the file name part first.
                string[] versions = xmlSource.Split('_');
                #region Get the database version
                // For example, "updates\Main_12.xml" splits into "updates\Main" and "12.xml". The
                // last piece loses its extension to become "12", which parses, and the loop stops
                // with version 12.
                for (int i = (versions.Length - 1); i >= 0; i--)
                {
                    string ver = "";
                    // Text after the last dot is cut off, so "12.xml" becomes "12". A piece
                    // without a dot is tried whole.
                    if (versions[i].Contains("."))
                        ver = versions[i].Substring(0, versions[i].LastIndexOf('.'));
                    else
                        ver = versions[i];
                    try
                    {
                        // A parse failure is swallowed and leaves version unchanged, so the loop
                        // simply moves on to the previous piece.
                        version = int.Parse(ver);
                    }
                    catch { }
                    if (version > -1)
                        break;
                }
                #endregion
                // The database file must exist and must not have the ReadOnly attribute, while the
                // XML file only has to exist. Both checks throw SolvaLin instead of returning
                // false. rootDirectory is joined by plain concatenation, so it must already end
                // with a path separator.
                if (VerifyFile(rootDirectory + DatabaseLocation, false) && VerifyFile(xmlSource, true))
                {
                    #region Read file and update database tables if necessary
                    //open the xml file
                    DataSet dsData = new DataSet();
                    XmlDocument xdocDocument = new XmlDocument();
                    xdocDocument.XmlResolver = null;
                    xdocDocument.Load(xmlSource);
                    XmlNode xhtmlDatabase = xdocDocument.DocumentElement.SelectSingleNode("Database");
                    XmlNode xhtmlVersions = xhtmlDatabase.SelectSingleNode("Versions");
                    XmlNode xhtmlTables = null;
                    XmlNamedNodeMap nodeAttr = xhtmlDatabase.Attributes;
                    // The name check runs first and throws when the names differ. An unknown
                    // version only makes this method return false. VerifyDBVersion can return true
                    // while leaving xhtmlTables null when the matching version has no Tables
                    // child, so that case is tested separately.
                    if (VerifyDB(nodeAttr.Item(1).Value, DatabaseLocation) && VerifyDBVersion(version, xhtmlVersions, ref xhtmlTables) && xhtmlTables != null)
                    {
                        // The result starts true and is ANDed with each row's result. A failed row
                        // therefore makes the result false, but later rows are still applied, and
                        // an empty Tables element yields true.
                        bReturn = true;
                        foreach (XmlNode xhtmlTable in xhtmlTables.ChildNodes)
                        {
                            nodeAttr = xhtmlTable.Attributes;
                            // The table name is taken by position from the table element's first
                            // attribute, not by attribute name.
                            string tableName = nodeAttr.Item(0).Value;

                            // A table's children are group nodes, and the rows are the children of
                            // those groups.
                            foreach (object o1 in xhtmlTable.ChildNodes)
                            {
                                foreach (XmlNode xhtmlRow in ((XmlNode)o1).ChildNodes)
                                {
                                    nodeAttr = xhtmlRow.Attributes;
                                    ArrayList keyCol = FindKeyColumn(xhtmlRow);
                                    //if add or update
                                    if (nodeAttr.Item(0).Value == "0" || nodeAttr.Item(0).Value == "1")
                                    {
                                        DbDataAdapter mySqlDataAdapter;
                                        IDbCommand mySqlCommand;
                                        DbCommandBuilder mySqlCommandBuilder;
                                        // Action codes "0" and "1" are handled alike, and the
                                        // existing data decides the operation. VerifyAddOrUpdate
                                        // returns true when the keyed SELECT found nothing, and
                                        // that leads to an insert. Otherwise the row is updated.
                                        // For example, a row marked "1" whose key is absent from
                                        // the table is inserted.
                                        if (VerifyAddOrUpdate(xhtmlRow, keyCol, tableName, out mySqlDataAdapter, out mySqlCommand, out mySqlCommandBuilder, dsData, providerType, oConnection, oTransaction))
                                        {
                                            // The command, builder and adapter were created for
                                            // this row only and are disposed once its insert or
                                            // update has run.
                                            using (mySqlCommand)
                                            {
                                                using (mySqlCommandBuilder)
                                                {
                                                    using (mySqlDataAdapter)
                                                    {
                                                        bReturn &= AddRow(xhtmlRow, keyCol, tableName, mySqlDataAdapter, dsData);
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            using (mySqlCommand)
                                            {
                                                using (mySqlCommandBuilder)
                                                {
                                                    using (mySqlDataAdapter)
                                                    {
                                                        // UpdateRow returns false unless the keyed SELECT
                                                        // returned exactly one row, for example when a key
                                                        // that covers only part of the primary key matches
                                                        // several rows.
                                                        bReturn &= UpdateRow(xhtmlRow, keyCol, tableName, mySqlDataAdapter, dsData, providerType);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Any action code other than "0" or "1" deletes the rows
                                        // matching the key columns. The DataSet is not involved in
                                        // this path.
                                        bReturn &= DeleteRow(xhtmlRow, keyCol, tableName, providerType, oConnection, oTransaction);
                                    }
                                    // Clear empties every table but keeps its schema. Without it,
                                    // the next row's Fill would append to the rows left from
                                    // earlier rows of the same table, and the count checks would
                                    // no longer reflect only that row's SELECT.
                                    dsData.Clear();
                                }
                            }
                        }
                    }
                    else
                        bReturn = false;
                    #endregion
                }
                return bReturn;
            }
            catch (SolvaLin ex)
            {
                // Rewraps SolvaLin and converts DbException into it. Other exception types
                // pass to the caller unchanged. Rollback is left to the owner of the transaction.
                throw new SolvaLin(ex.ErrorDescription, ex.ErrorSource);
            }
            catch (DbException ex)
            {
                throw new SolvaLin(ex.Message, ex.Source);

            }
        }

        /// <summary>
        /// Works like UpdateDatabaseRows2, but reads the XML from the XMLUpdates string and applies
        /// every version in document order instead of one version taken from a file name. Only the
        /// database file is checked, because there is no XML file here. It returns false when the
        /// connection or transaction is null.
        /// </summary>
        public static bool UpdateDatabaseRows(IDbConnection oConnection, IDbTransaction oTransaction, string XMLUpdates, string rootDirectory, string databaseLocation)
        {
            try
            {
                bool bReturn = false;
                if (oConnection == null || oTransaction == null)
                    return false;
                DataProviderType providerType = DataProviderType.OleDb;
                providerType = DBFactory.GetDataProviderType(databaseLocation);
                if (VerifyFile(rootDirectory + databaseLocation, false))
                {
                    #region Read file and update database tables if necessary
                    //open the xml file
                    DataSet dsData = new DataSet();
                    XmlDocument xdocDocument = new XmlDocument();
                    xdocDocument.XmlResolver = null;
                    // LoadXml parses the string itself, so no file access is involved. With the
                    // resolver removed, external references are not fetched.
                    xdocDocument.LoadXml(XMLUpdates);
                    XmlNode xhtmlDatabase = xdocDocument.DocumentElement.SelectSingleNode("Database");
                    XmlNode xhtmlVersions = xhtmlDatabase.SelectSingleNode("Versions");
                    XmlNode xhtmlTables = null;
                    XmlNamedNodeMap nodeAttr = xhtmlDatabase.Attributes;
                    // Only the database name is checked here, and it throws SolvaLin on a
                    // mismatch. No version lookup is needed because all versions are applied.
                    if (VerifyDB(nodeAttr.Item(1).Value, databaseLocation))
                    {
                        foreach (XmlNode nodeVersions in xhtmlVersions.ChildNodes)
                        {
                            // Convert.ToInt32 throws a FormatException on a non-numeric attribute.
                            // That exception is neither SolvaLin nor DbException, so it passes to
                            // the caller unchanged.
                            int version = Convert.ToInt32(nodeVersions.Attributes.Item(0).Value);
                            xhtmlTables = nodeVersions.SelectSingleNode("Tables");
                            // A version element without a Tables child is skipped and leaves the
                            // result as it was.
                            if (xhtmlTables != null)
                            {
                                bReturn = true;
                                foreach (XmlNode xhtmlTable in xhtmlTables.ChildNodes)
                                {
                                    nodeAttr = xhtmlTable.Attributes;
                                    string tableName = nodeAttr.Item(0).Value;

                                    foreach (object o1 in xhtmlTable.ChildNodes)
                                    {
                                        foreach (XmlNode xhtmlRow in ((XmlNode)o1).ChildNodes)
                                        {
                                            nodeAttr = xhtmlRow.Attributes;
                                            ArrayList keyCol = FindKeyColumn(xhtmlRow);
                                            //if add or update
                                            if (nodeAttr.Item(0).Value == "0" || nodeAttr.Item(0).Value == "1")
                                            {
                                                DbDataAdapter mySqlDataAdapter;
                                                IDbCommand mySqlCommand;
                                                DbCommandBuilder mySqlCommandBuilder;
                                                // As in UpdateDatabaseRows2, an empty SELECT result
                                                // leads to AddRow, and an existing row leads to
                                                // UpdateRow.
                                                if (VerifyAddOrUpdate(xhtmlRow, keyCol, tableName, out mySqlDataAdapter, out mySqlCommand, out mySqlCommandBuilder, dsData, providerType, oConnection, oTransaction))
                                                {
                                                    using (mySqlCommand)
                                                    {
                                                        using (mySqlDataAdapter)
                                                        {
                                                            using (mySqlCommandBuilder)
                                                            {
                                                                bReturn &= AddRow(xhtmlRow, keyCol, tableName, mySqlDataAdapter, dsData);
                                                            }
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    using (mySqlCommand)
                                                    {
                                                        using (mySqlDataAdapter)
                                                        {
                                                            using (mySqlCommandBuilder)
                                                            {
                                                                bReturn &= UpdateRow(xhtmlRow, keyCol, tableName, mySqlDataAdapter, dsData, providerType);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // Any action code other than "0" or "1" becomes a
                                                // keyed DELETE run directly on the connection.
                                                bReturn &= DeleteRow(xhtmlRow, keyCol, tableName, providerType, oConnection, oTransaction);
                                            }
                                            // Clearing keeps the shared DataSet's row count
                                            // limited to the next row's own SELECT result.
                                            dsData.Clear();
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else
                        bReturn = false;
                    #endregion
                }
                return bReturn;
            }
            catch (SolvaLin ex)
            {
                throw new SolvaLin(ex.ErrorDescription, ex.ErrorSource);
            }
			catch (DbException ex)
			{
				throw new SolvaLin(ex.Message, ex.Source);
			}
        }

        /// <summary>
        /// Collects the names of columns whose second attribute is "true" in any letter case.
        /// Attributes are read by position, with the name first and the key flag second, so
        /// attribute order in the XML matters here. The other methods look the same attributes up
        /// by name.
        /// </summary>
        private static ArrayList FindKeyColumn(XmlNode rowNode)
        {
            string colName = "";
            int i = 0;
            XmlNamedNodeMap nodeAttr = null;
            ArrayList arrKeyCol = new ArrayList();
            foreach (XmlNode column in rowNode.ChildNodes)
            {
                nodeAttr = column.Attributes;
                if (nodeAttr.Item(1).Value.ToUpper() == "TRUE")
                {
                    colName = nodeAttr.Item(0).Value.ToString();
                    arrKeyCol.Add(colName);
                }
                i++;
            }
            return arrKeyCol;
        }

        /// <summary>
        /// Never returns false: a missing file, or a read-only file when bReadOnly is false, throws
        /// SolvaLin.
        /// </summary>
        private static bool VerifyFile(string sFile, bool bReadOnly)
        {
            // Only true is ever returned, because every failing path throws first.
            bool bReturn = false;
            if (File.Exists(sFile))
            {
                #region Check if readonly
                // A file that is only read just has to exist. A file that will be written must
                // also have the ReadOnly attribute bit clear.
                if (bReadOnly)
                    bReturn = true;
                else if ((File.GetAttributes(sFile) & FileAttributes.ReadOnly) != FileAttributes.ReadOnly)
                    bReturn = true;
                else
                {
                    bReturn = false;
                    string err = "Cannot update file [" + sFile + "] as it is read-only.";
                    string errSource = "DBRowUpdater.VerifyFile";
                    throw new SolvaLin(err, errSource);
                }
                #endregion
            }
            else
            {
                bReturn = false;
                string err = "File [" + sFile + "] doesn't exist.";
                string errSource = "DBRowUpdater.VerifyFile";
                throw new SolvaLin(err, errSource);
            }
            return bReturn;
        }

        /// <summary>
        /// Compares only the file-name parts of the two paths, after trimming and upper-casing. For
        /// example, "C:\data\Main.mdb" and "main.MDB" match even though their directories differ. A
        /// mismatch throws SolvaLin, so false is never returned.
        /// </summary>
        private static bool VerifyDB(string sTargetDatabase, string sSourceDatabase)
        {
            bool bReturn = false;
            if (Path.GetFileName(sSourceDatabase).Trim().ToUpper() == Path.GetFileName(sTargetDatabase).Trim().ToUpper())
                bReturn = true;
            else
            {
                bReturn = false;
                string err = "Source database [" + sSourceDatabase + "] and target database [" + sTargetDatabase + "] doesn't match.";
                string errSource = "DBRowUpdater.VerifyDB";
                throw new SolvaLin(err, errSource);
            }
            return bReturn;
        }

        /// <summary>
        /// Scans the version elements in document order and stops at the first one whose first
        /// attribute text equals the target number. It then hands back that element's Tables child
        /// through tablesNode, which may be null. It returns false and leaves tablesNode untouched
        /// when no version matches.
        /// </summary>
        private static bool VerifyDBVersion(int targetVersion, XmlNode versionsNode, ref XmlNode tablesNode)
        {
            bool bReturn = false;
            foreach (XmlNode nodeVersion in versionsNode.ChildNodes)
            {
                if (nodeVersion.Attributes.Item(0).Value == targetVersion.ToString())
                {
                    bReturn = true;
                    tablesNode = nodeVersion.SelectSingleNode("Tables");
                    break;
                }
            }
            return bReturn;
        }

        #region Database Access Code

        /// <summary>
        /// Function Name	: GetFullKeyEqualityClause
        /// Description		: This function takes a Xmlnode corresponding to a row and constructs a 
        ///					  string which can be used as the where clause of a query 
        /// Parameters		: rowNode  - The node representing the row
        /// </summary>		  
        private static string GetFullKeyEqualityClause(System.Xml.XmlNode rowNode, string tableName, DataProviderType ProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            string strWhereClause = string.Empty;
            bool isKeyColumnFound = false;
            //Go through the each nodes of the row node
            for (int i = 0; i < rowNode.ChildNodes.Count; i++)
            {
                XmlNode columnNode = rowNode.ChildNodes[i];
                // bool.Parse throws a FormatException for anything other than "true" or "false" in
                // any letter case. A column without a Key attribute makes the indexer return null
                // and throws a NullReferenceException.
                if (bool.Parse(columnNode.Attributes["Key"].Value)) // Check whether the node is key
                {
                    string key = columnNode.Attributes["Name"].Value.ToString();
                    string data = rowNode.ChildNodes[i].InnerText;
                    string sClause = "";
                    if (IsGuid(data))
                        sClause = DBFactory.FormatGuid(ProviderType, data);
                    else if (IsDate(data))
                        sClause = "#" + data + "#";
                    else if (!IsInteger(data, key, tableName, ProviderType, connection, transaction))
                    {
                        if (data.Contains("'"))
                            data = data.Replace("'", "''");
                        sClause = "'" + data + "'";
                    }
                    else
                        sClause = data;
                    // The column name is bracket-quoted with any ] doubled, so names containing
                    // spaces or brackets still work.
                    sClause = QuoteName(key) + " = " + sClause;
                    // From the second key column on, clauses are joined with AND, so every key
                    // column must match.
                    if (isKeyColumnFound)
                        sClause = " AND " + sClause;
                    strWhereClause += sClause;
                    isKeyColumnFound = true;
                }
            }
            return strWhereClause;
        }

        /// <summary>
        /// Function Name	: VerifyAddOrUpdate
        /// Description		: This is used to determine whether the node passed represents a row to be added or updated
        /// Parameters		: rowNode - The node representing the row
        ///					  connection -	The connection used to connect to database
        /// </summary>
        private static bool VerifyAddOrUpdate(System.Xml.XmlNode rowNode, ArrayList keyColumn, string tableName,
            out DbDataAdapter mySqlDataAdapter, out IDbCommand mySqlCommand, out DbCommandBuilder mySqlCommandBuilder,
            DataSet dsData, DataProviderType ProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            bool bAdd = false;
            // The SELECT fetches whole rows that match all key columns, so the command builder can
            // derive insert, update and delete commands from the result.
            string strSelect = "SELECT * from " + QuoteName(tableName) + " WHERE " + GetFullKeyEqualityClause(rowNode, tableName, ProviderType, connection, transaction);
            //
            mySqlCommand = DBFactory.GetCommand(ProviderType, strSelect, connection);
            mySqlCommand.CommandType = CommandType.Text;
            // Providers such as SqlClient and OleDb refuse to execute a command on a connection
            // with a pending local transaction unless the command's Transaction is set.
            mySqlCommand.Transaction = transaction;
            //Create a data adapter
            mySqlDataAdapter = DBFactory.GetDataAdapter(ProviderType, mySqlCommand);
            //Create a command builder
            mySqlCommandBuilder = DBFactory.GetCommandBuilder(ProviderType, mySqlDataAdapter);
            // Brackets make the generated INSERT, UPDATE and DELETE quote identifiers the same way
            // QuoteName does.
            mySqlCommandBuilder.QuotePrefix = "[";
            mySqlCommandBuilder.QuoteSuffix = "]";
            // The builder derives these commands from the SELECT's schema. It throws when the
            // selected table exposes no key or unique column, because it cannot generate UPDATE
            // and DELETE then.
            mySqlDataAdapter.InsertCommand = mySqlCommandBuilder.GetInsertCommand();
            mySqlDataAdapter.UpdateCommand = mySqlCommandBuilder.GetUpdateCommand();
            mySqlDataAdapter.DeleteCommand = mySqlCommandBuilder.GetDeleteCommand();
            //Load the schema together with its primary key information.
            mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            //Fill data set with the data from the database by matching the row with the keyValue.
            mySqlDataAdapter.Fill(dsData, tableName);
            //If an empty dataset is returned
            if (dsData.Tables[tableName].Rows.Count < 1)
                bAdd = true;
            return bAdd;
        }

        /// <summary>
        /// Function Name	: AddRow
        /// Description		: This function adds a new row to the table in the database
        /// Parameters		: rowNode - The node representing the row
        ///					  mySqlDataAdapter - Used to connect to the database
        /// </summary>
        private static bool AddRow(System.Xml.XmlNode rowNode, ArrayList keyColumn, string tableName, DbDataAdapter mySqlDataAdapter, DataSet dsData)
        {
            bool bReturn = true;
            //Check for the dataset contents. If the original table was empty a new row can be added
            if (dsData != null && dsData.Tables[tableName].Rows.Count == 0)
            {
                // Create a data row and store the information of the row node in it
                DataRow updateRow = dsData.Tables[tableName].NewRow();
                //Go through each node in the rowNode and add the values to the new row
                for (int i = 0; i < rowNode.ChildNodes.Count; i++)
                {
                    XmlNode columnNode = rowNode.ChildNodes[i];
                    bool key = bool.Parse(columnNode.Attributes["Key"].Value);
                    string name = columnNode.Attributes["Name"].Value.ToString();
                    // Key columns ignore the Null attribute and always take their text, turned
                    // into a Guid when it parses as one.
                    if (key)
                    {
                        string data = columnNode.InnerText;
                        if (IsGuid(data))
                            updateRow[name] = new Guid(data);
                        else
                            updateRow[name] = data;
                    }
                    else
                    {
                        // For non-key columns, Null="true" stores DBNull. Without that attribute,
                        // an empty element stores an empty string rather than null.
                        bool bNull = false;
                        XmlNode nullNode = columnNode.Attributes.GetNamedItem("Null");
                        if (nullNode != null)
                            bNull = bool.Parse(nullNode.Value);
                        if (bNull)
                            updateRow[name] = System.DBNull.Value;
                        else
                            updateRow[name] = columnNode.InnerText;
                    }
                }
                dsData.Tables[tableName].Rows.Add(updateRow);
                // Update sends one INSERT for the added row through the adapter's InsertCommand.
                mySqlDataAdapter.Update(dsData, tableName);
                bReturn = true;
            }
            else
                bReturn = false;
            return bReturn;
        }

        /// <summary>
        /// Function Name	: UpdateRow
        /// Description		: This function updates a row in the table in the	database
        /// Parameters		: rowNode - The node representing the row
        ///					  mySqlDataAdapter - Used to connect to the database
        /// </summary>
        private static bool UpdateRow(System.Xml.XmlNode rowNode, ArrayList keyColumn, string tableName, DbDataAdapter mySqlDataAdapter, DataSet dsData, DataProviderType dataProviderType)
        {
            bool bTest = false;
            //check for the dataset contents. If row existed the number of rows inthe dataset should be one
            if (dsData != null && dsData.Tables[tableName].Rows.Count == 1)
            {
                //Go through each node in the rowNode and add the values to the row found in the database
                for (int i = 0; i < rowNode.ChildNodes.Count; i++)
                {
                    System.Xml.XmlNode columnNode = rowNode.ChildNodes[i];
                    bool key = bool.Parse(columnNode.Attributes["Key"].Value);
                    string name = columnNode.Attributes["Name"].Value.ToString();
                    if (key)
                    {
                        // Key values are written back with the same text they were selected by. A
                        // Guid-shaped key is converted so that its value matches the column type.
                        string data = columnNode.InnerText;
                        if (IsGuid(data))
                            dsData.Tables[tableName].Rows[0][name] = new Guid(data);
                        else
                            dsData.Tables[tableName].Rows[0][name] = data;
                    }
                    else
                    {
                        bool bNull = false;
                        XmlNode nullNode = columnNode.Attributes.GetNamedItem("Null");
                        if (nullNode != null)
                            bNull = bool.Parse(nullNode.Value);
                        if (bNull)
                            dsData.Tables[tableName].Rows[0][name] = System.DBNull.Value;
                        else
                            dsData.Tables[tableName].Rows[0][name] = columnNode.InnerText;
                    }
                }
                // Update writes only rows whose state is Modified, using the UpdateCommand
                // generated in VerifyAddOrUpdate.
                mySqlDataAdapter.Update(dsData, tableName);
                bTest = true;
            }
            else
                bTest = false;
            return bTest;
        }

        /// <summary>
        /// Function Name	: DeleteRow
        /// Description		: This function deletes a row in the table in the database
        /// Parameters		: rowNode - The node representing the row
        ///					  connection -	The connection used to connect to database
        /// </summary>
        private static bool DeleteRow(System.Xml.XmlNode rowNode, ArrayList keyColumn, string tableName, DataProviderType dataProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            bool bReturn = true;
            //First create a delete command to delete the row, the call the fn to make the where clause(part of the delete command).
            string data = "DELETE from " + QuoteName(tableName) + " WHERE " + GetFullKeyEqualityClause(rowNode, tableName, dataProviderType, connection, transaction);
            using (IDbCommand cmd = DBFactory.GetCommand(dataProviderType, data, connection))
            {
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Transaction = transaction;
                cmd.ExecuteNonQuery();
            }
            bReturn = true;
            return bReturn;
        }

        /// <summary>
        /// Function Name	: IsGuid
        /// Description		: This function verifies whether the given string is a valid Guid
        /// Parameters		: Data -data to be checked
        /// </summary>
        private static bool IsGuid(string Data)
        {
            bool bTest = false;
            try
            {
                Guid newID = new Guid(Data);
                bTest = true;
            }
            catch
            {
            }
            return bTest;
        }

        /// <summary>
        /// Function Name	: IsInteger
        /// Description		: This function verifies whether the given string is a valid Integer
        /// Parameters		: Data -data to be checked
        /// </summary>
        private static bool IsInteger(string Data, string sColumn, string sTable, DataProviderType ProviderType, IDbConnection connection, IDbTransaction transaction)
        {
            bool bTest = false;
            int n;
            bTest = int.TryParse(Data, out n);
            if (bTest)
            {
                // WHERE 1=0 returns no rows, so FillSchema obtains only the column definitions.
                using (DbDataAdapter adp = DBFactory.GetDataAdapter(ProviderType, "SELECT * FROM " + QuoteName(sTable) + " WHERE 1=0", connection, transaction))
                {
                    DataSet ds = new DataSet();
                    adp.FillSchema(ds, SchemaType.Source);
                    foreach (DataColumn col in ds.Tables[0].Columns)
                    {
                        // The column name comparison is case-sensitive. If no column matches, the
                        // TryParse result stands.
                        if (col.ColumnName == sColumn)
                        {
                            bTest = ((col.DataType == Type.GetType("System.Int16"))
                                || (col.DataType == Type.GetType("System.Int32"))
                                || (col.DataType == Type.GetType("System.Int64"))
                                || (col.DataType == Type.GetType("System.UInt16"))
                                || (col.DataType == Type.GetType("System.UInt32"))
                                || (col.DataType == Type.GetType("System.UInt64"))
                                || (col.DataType == Type.GetType("System.Byte")));
                        }
                    }
                }
            }
            return bTest;
        }

        /// <summary>
        /// Wraps a name in brackets and doubles any closing bracket, so "a]b" becomes "[a]]b]".
        /// </summary>
        private static string QuoteName(string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Uses DateTime.Parse with the current culture, so the same text can count as a date on
        /// one machine and not on another. A parse failure is swallowed and turned into false.
        /// </summary>
        private static bool IsDate(string Data)
        {
            bool bTest = false;
            try
            {
                DateTime dt = DateTime.Parse(Data);
                bTest = true;
            }
            catch
            {
            }
            return bTest;
        }
        #endregion
    }
}
