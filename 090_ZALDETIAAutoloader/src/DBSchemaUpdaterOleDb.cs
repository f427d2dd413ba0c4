using System;
using ZALDETIA.AutoloaderLib;
using System.Xml;
using ADODB;
using ADOX;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// DBSchemaUpdater.
    /// </summary>
    public class DBSchemaUpdaterOleDb : IDBSchemaUpdater
    {
        #region consts
        #endregion

        #region members
        /// <summary>
        /// Set only by OpenConnection and cleared only by CloseConnection; it is read only through
        /// IsConnected.
        /// </summary>
        private bool m_bIsConnected;

        /// <summary>
        /// XML document.
        /// </summary>
        private XmlDocument m_oXMLDocument;

        /// <summary>
        /// ADOX Catalog.
        /// </summary>
        private Catalog m_oCatalog;

        /// <summary>
        /// ADODB Connection.
        /// </summary>
        private Connection m_oConnection;
        #endregion

        #region constructors
        /// <summary>
        /// Instantiate an instance of a DBSchemaUpdater.
        /// </summary>
        public DBSchemaUpdaterOleDb()
            : this("") { }


        /// <summary>
        /// Instantiate an instance of a DBSchemaUpdater.
        /// </summary>
        /// <param name="sXMLSource">the file name of the XML document.</param>
        public DBSchemaUpdaterOleDb(string sXMLSource)
        {
            // The XMLSource setter runs next, so a non-empty file name loads and parses the
            // document inside the constructor, and a load error propagates out of it.
            m_bIsConnected = false;
            XMLSource = sXMLSource;
            m_oCatalog = new Catalog();
            m_oConnection = new Connection();
        }
        #endregion

        #region utility methods
        /// <summary>
        /// Check for database connection.
        /// </summary>
        private bool IsConnected
        {
            get { return m_bIsConnected; }
        }
        #endregion

        #region override methods
        /// <summary>
        /// Get/Set the connection string.
        /// </summary>
        public string DatabaseLocation
        { get; set; }

        /// <summary>
        /// Get/Set the file name of the XML document.
        /// </summary>
        public string XMLSource
        {
            set
            {
                // A null or empty name leaves no document. UpdateDatabaseSchema then passes null
                // to FindVersionsElement.
                if (string.IsNullOrEmpty(value))
                {
                    m_oXMLDocument = null;
                }
                else
                {
                    m_oXMLDocument = new XmlDocument();
                    // Loading happens at assignment, so later changes to the file on disk are not
                    // seen until XMLSource is set again.
                    m_oXMLDocument.Load(value);
                }
            }
        }

        /// <summary>
        /// Update the database schema.
        /// </summary>
        /// <param name="version">the version number.</param>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        public bool UpdateDatabaseSchema(int version, int SetNumber)
        {
            // verify the file.
            if (!DBSchemaUpdaterStatic.VerifyFile(DatabaseLocation, false))
            {
                return false;
            }

            // The steps come from the versions element chosen by SetNumber. If no such element
            // exists, the method returns false before any connection is opened.
            XmlNode versionsNode = DBSchemaUpdaterStatic.FindVersionsElement(m_oXMLDocument, SetNumber);
            if(versionsNode == null)
            {
                return false;
            }

            // Filled in by VerifyDBVersion through the ref parameter. It is used only after that
            // check succeeds.
            XmlNode versionNode = null;
            // Check if version element is within range
            if (!DBSchemaUpdaterStatic.VerifyDBVersion(version, versionsNode, ref versionNode))
            {
                return false;
            }

            // Reused across loop iterations. Each case that reads it assigns it first.
            XmlNode columnsNode = null;
            XmlNode propertyNode = null;
            // Starts true and is only ANDed with step results, so one false step makes the whole
            // result false. Later steps still run, and the transaction is still committed.
            bool bSuccess = true;
            // These flags track how far setup got, so the catch and finally blocks undo only what
            // was actually opened.
            bool bConnectionOpened = false;
            bool bTransactionOpened = false;

            // Open the connection to the database.
            try
            {
                OpenConnection();
                // Set only after Open succeeds. If OpenConnection throws, finally does not try to
                // close a connection that was never opened.
                bConnectionOpened = true;

                // Start transaction processing.
                m_oConnection.BeginTrans();
                // Every catalog change below runs inside this one transaction. Any exception rolls
                // back all steps of this version together.
                bTransactionOpened = true;

                // traverse through the columns.
                foreach (XmlNode node in versionNode.ChildNodes)
                {
                    // Comment nodes have no attributes, so reading map.Item(1) on one would throw
                    // a NullReferenceException.
                    if (node.NodeType == XmlNodeType.Comment)
                        continue;
                    XmlNamedNodeMap map = node.Attributes;
                    // Attributes are read by position, not by name. The first attribute is the
                    // table name and the second is the action code, so the XML must keep that
                    // attribute order.
                    switch (map.Item(1).Value)
                    {
                        // An unknown action code matches no case. That node is skipped silently
                        // and does not change bSuccess.
                        case "0":
                            bSuccess &= AddTable(map.Item(0).Value, node);
                            break;

                        case "1":
                            propertyNode = node.SelectSingleNode("property");
                            // Renaming reads the new name from the first attribute of the child
                            // property element. A missing property element throws here and rolls
                            // back the transaction.
                            bSuccess &= UpdateTable(map.Item(0).Value, propertyNode.Attributes.Item(0).Value);
                            break;

                        case "2":
                            bSuccess &= DeleteTable(map.Item(0).Value);
                            break;

                        case "3":
                            columnsNode = node.SelectSingleNode("Columns");
                            bSuccess &= UpdateColumns(map.Item(0).Value, columnsNode);
                            break;
                    }
                }

                // Commit the transaction.
                m_oConnection.CommitTrans();
                // Cleared right after commit, so an exception thrown after this point does not
                // attempt a rollback of a transaction that has already ended.
                bTransactionOpened = false;
            }
            catch
            {
                // Make sure the transaction is cancelled in the event of an exception.
                if (bTransactionOpened && m_oConnection != null)
                {
                    // The rollback is wrapped in its own try so that a rollback failure does not
                    // replace the original exception, which the bare throw below rethrows.
                    try
                    {
                        m_oConnection.RollbackTrans();
                    }
                    catch { /* And suppress the exception from cancelling. */ }
                }

                // exit this method and throw the error upwards.
                throw;
            }
            finally
            {
                // Runs on success and on failure alike, so the connection is closed whether the
                // method returns or throws.
                if (bConnectionOpened)
                {
                    CloseConnection();
                }
            }
            // Reached only when the transaction has committed. A false result here means some step
            // reported failure, not that the changes were rolled back.
            return bSuccess;
        }

        /// <summary>
        /// Open the connection.
        /// </summary>
        private void OpenConnection()
        {
            string sConnectionString;

            // DatabaseLocation must be non-null. Trim on a null value throws a
            // NullReferenceException instead of the empty-string exception below.
            if (DatabaseLocation.Trim() != "")
            {
                // The flag is set before Open is called, so it stays true if Open throws.
                m_bIsConnected = true;
                // The connection string and password both come from DBFactory for the Esent
                // provider type, keyed by the database location.
                sConnectionString = DBFactory.GetConnectionString(DataProviderType.Esent, DatabaseLocation, DBFactory.GetPassword(DataProviderType.Esent, DatabaseLocation));
                m_oConnection.Open(sConnectionString, "", "", 0);
                // The catalog must be bound to this same connection for its table and column
                // changes to fall under the open transaction.
                m_oCatalog.ActiveConnection = m_oConnection;
            }
            else
            {
                string sMsg = "Empty connection string.";
                string sSource = "DBSchemaUpdater.OpenConnection";
                throw new Exception(sMsg + System.Environment.NewLine + sSource);
            }
        }

        /// <summary>
        /// Close the connection.
        /// </summary>
        private void CloseConnection()
        {
            m_bIsConnected = false;
            // The catalog is detached before the connection closes, so it does not hold a
            // reference to a closed connection.
            m_oCatalog.ActiveConnection = null;
            if (m_oConnection != null)
            {
                m_oConnection.Close();
            }
        }
        #endregion

        #region update schema methods
        /// <summary>
        /// Add a column.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <param name="dataType">the column data type.</param>
        /// <param name="iByteSize">the column size.</param>
        /// <param name="bAllowNull">true if the column allows null.</param>
        /// <param name="bPrimaryKey">true if the column is encoded with primary key.</param> 
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool AddColumn(string sTableName, string sColumnName, DataTypeEnum dataType,
            int iByteSize, bool bAllowNull, bool bPrimaryKey)
        {
            // This overload works on a table that already exists in the catalog. The overload
            // taking a Table is used for tables that are still being built.
            Table tblSource;
            ADOX.Column colEmployeeName;
            Key primaryKey;
            bool bSuccess = false;

            // If the table is missing, the method returns false. A column that already exists
            // counts as success, so running the step again changes nothing.
            if (FindTable(sTableName))
            {
                tblSource = m_oCatalog.Tables[sTableName];
                if (!FindColumn(tblSource, sColumnName))
                {
                    // Return the index of the new column.
                    colEmployeeName = new ADOX.Column();
                    primaryKey = new Key();
                    colEmployeeName.Name = sColumnName;
                    colEmployeeName.Type = dataType;
                    colEmployeeName.ParentCatalog = m_oCatalog;
                    colEmployeeName.DefinedSize = iByteSize;

                    // Don't set the Attributes property for Boolean columns.
                    if (colEmployeeName.Type != DataTypeEnum.adBoolean)
                    {
                        if (bAllowNull)
                        {
                            colEmployeeName.Attributes = ColumnAttributesEnum.adColNullable;
                        }
                        else
                        {
                            colEmployeeName.Attributes = ColumnAttributesEnum.adColFixed;
                        }                        
                    }
                    // The column goes through Append with an explicit type and size, repeating the
                    // values already set on the column object.
                    tblSource.Columns.Append(colEmployeeName, dataType, iByteSize);

                    // Test for the type of key for the table columns.
                    if (bPrimaryKey)
                    {
                        // A primary key is created only when the table has no keys. With exactly
                        // one key, the column is added to that key. With two or more keys, the
                        // primary-key flag is ignored without any error.
                        int iKeyCount = tblSource.Keys.Count;
                        if (iKeyCount == 0)
                        {
                            // Every primary key this method creates is named "PrimaryKey".
                            tblSource.Keys.Append("PrimaryKey", KeyTypeEnum.adKeyPrimary, sColumnName);
                        }
                        else if (iKeyCount == 1)
                        {
                            tblSource.Keys[0].Columns.Append(sColumnName, dataType, iByteSize);
                        }
                    }

                    // Refreshed so that later FindColumn calls on this table see the new column.
                    tblSource.Columns.Refresh();
                    bSuccess = true;
                }
                else
                {
                    bSuccess = true;
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Add a column.
        /// </summary>
        /// <param name="tblUpdated">the updated table.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <param name="dataType">the column data type.</param>
        /// <param name="iByteSize">the column size.</param>
        /// <param name="bAllowNull">true if the column allows null.</param>
        /// <param name="bPrimaryKey">true if the column is encoded with primary key.</param> 
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool AddColumn(Table tblUpdated, string sColumnName, DataTypeEnum dataType,
            int iByteSize, bool bAllowNull, bool bPrimaryKey)
        {
            ADOX.Column colEmployeeName;
            bool bSuccess = false;

            // An existing column is left unchanged and still counts as success.
            if (!FindColumn(tblUpdated, sColumnName))
            {
                // Return the index of the new column.
                colEmployeeName = new ADOX.Column();
                Key primaryKey = new Key();
                colEmployeeName.Name = sColumnName;
                colEmployeeName.Type = dataType;
                colEmployeeName.ParentCatalog = m_oCatalog;
                colEmployeeName.DefinedSize = iByteSize;
                // Unlike the overload that takes a table name, this one sets Attributes for
                // Boolean columns too.
                if (bAllowNull)
                {
                    colEmployeeName.Attributes = ColumnAttributesEnum.adColNullable;
                }
                else
                {
                    colEmployeeName.Attributes = ColumnAttributesEnum.adColFixed;
                }
                // The new column is appended to a table that may not be in the catalog yet.
                // AddTable appends the table only after all its columns are added.
                tblUpdated.Columns.Append(colEmployeeName, dataType, iByteSize);

                // Test for the type of key for the table columns.
                if (bPrimaryKey)
                {
                    // Same key rule as the other overload: create the key when none exists, extend
                    // it when exactly one exists, and do nothing when there are more.
                    int iKeyCount = tblUpdated.Keys.Count;
                    if (iKeyCount == 0)
                    {
                        tblUpdated.Keys.Append("PrimaryKey", KeyTypeEnum.adKeyPrimary, sColumnName);
                    }
                    else if (iKeyCount == 1)
                    {
                        tblUpdated.Keys[0].Columns.Append(sColumnName, dataType, iByteSize);
                    }
                }

                tblUpdated.Columns.Refresh();
                bSuccess = true;
            }
            else
            {
                bSuccess = true;
            }
            return bSuccess;
        }

        /// <summary>
        /// Delete a column.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool DeleteColumn(string sTableName, string sColumnName)
        {
            Table tblSource;
            ADOX.Column col;
            bool bSuccess = false;

            // A missing table returns false, while a missing column returns true. Deleting is
            // therefore repeatable only for tables that exist.
            if (FindTable(sTableName))
            {
                tblSource = m_oCatalog.Tables[sTableName];
                if (FindColumn(tblSource, sColumnName))
                {
                    col = tblSource.Columns[sColumnName];
                    // The column is deleted by name. The col variable fetched above is not used
                    // for the delete.
                    tblSource.Columns.Delete(sColumnName);
                    tblSource.Columns.Refresh();
                    bSuccess = true;
                }
                else
                {
                    bSuccess = true;
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Update the field name of a column.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <param name="sNewColumnName">the new column name.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateFieldName(string sTableName, string sColumnName, string sNewColumnName)
        {
            Table tblSource;
            ADOX.Column col;
            bool bSuccess = false;

            // A missing table returns false without throwing, while a missing source column or an
            // existing target name throws.
            if (FindTable(sTableName))
            {
                tblSource = m_oCatalog.Tables[sTableName];
                // The rename happens only if the old name exists and the new name does not, so two
                // columns never share a name.
                if (FindColumn(tblSource, sColumnName) && (!FindColumn(tblSource, sNewColumnName)))
                {
                    col = tblSource.Columns[sColumnName];
                    col.Name = sNewColumnName;
                    tblSource.Columns.Refresh();
                    bSuccess = true;
                }
                else
                {
                    // This message is also used when the new name already exists, and the source
                    // text names DeleteColumn even though the error comes from UpdateFieldName.
                    string sMsg = "Cannot update the field name of a non-existing column in [" + sTableName + "] table.";
                    string sSource = "DBSchemaUpdater.DeleteColumn";
                    throw new Exception(sMsg + System.Environment.NewLine + sSource);
                }
            }
            return bSuccess;
        }
        // end UpdateFieldName        

        /// <summary>
        /// Update the datatype of a column.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <param name="dataType">the column data type.</param>
        /// <param name="iByteSize">the column size.</param>
        /// <param name="bAllowNull">true if the column is allowed to contain null value.</param>
        /// <param name="bPrimaryKey">true if the column has been encoded as primary key.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateDataType(string sTableName, string sColumnName,
            DataTypeEnum dataType, int iByteSize, bool bAllowNull, bool bPrimaryKey)
        {
            Table tblSource;
            ADOX.Column col;
            Key primaryKey;
            bool bSuccess = false;

            // Reached through an update node whose property element's first attribute is DataType.
            // The type, size, nullability and key flags come from the next three attributes in
            // that order.
            if (FindTable(sTableName))
            {
                tblSource = m_oCatalog.Tables[sTableName];
                if (FindColumn(tblSource, sColumnName))
                {
                    primaryKey = new Key();
                    col = tblSource.Columns[sColumnName];
                    // Type, size and attributes are set on a column that already exists. Whether
                    // the provider applies these changes is up to ADOX and the OLE DB provider.
                    col.Type = dataType;
                    col.ParentCatalog = m_oCatalog;
                    col.DefinedSize = iByteSize;
                    // Unlike the Boolean special case in AddColumn, nullability is always set
                    // here.
                    if (bAllowNull)
                    {
                        col.Attributes = ColumnAttributesEnum.adColNullable;
                    }
                    else
                    {
                        col.Attributes = ColumnAttributesEnum.adColFixed;
                    }

                    // Same key rule as AddColumn: create the key when none exists, extend it when
                    // exactly one exists, and do nothing otherwise.
                    if (bPrimaryKey)
                    {
                        int iKeyCount = tblSource.Keys.Count;
                        if (iKeyCount == 0)
                        {
                            tblSource.Keys.Append("PrimaryKey", KeyTypeEnum.adKeyPrimary, sColumnName);
                        }
                        else if (iKeyCount == 1)
                        {
                            tblSource.Keys[0].Columns.Append(sColumnName, dataType, iByteSize);
                        }
                    }

                    tblSource.Columns.Refresh();
                    bSuccess = true;
                }
                else
                {
                    // The message and source text are the same ones UpdateFieldName uses.
                    string sMsg = "Cannot update the field name of a non-existing column in [" + sTableName + "] table.";
                    string sSource = "DBSchemaUpdater.DeleteColumn";
                    throw new Exception(sMsg + System.Environment.NewLine + sSource);
                }
            }
            return bSuccess;
        }
        // end UpdateDataType.

        /// <summary>
        /// Update the field size of a column.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <param name="iNewFieldSize">the new field size.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateFieldSize(string sTableName, string sColumnName, int iNewFieldSize)
        {
            Table tblSource;
            ADOX.Column col;
            bool bSuccess = false;

            if (FindTable(sTableName))
            {
                tblSource = m_oCatalog.Tables[sTableName];
                if (FindColumn(tblSource, sColumnName))
                {
                    col = tblSource.Columns[sColumnName];
                    int colDefinedSize = col.DefinedSize;
                    tblSource.Columns.Refresh();
                    bSuccess = true;
                }
                else
                {
                    string sMsg = "Cannot update the field size of a non-existing column in [" + sTableName + "] table";
                    string sSource = "DBSchemaUpdater.UpdateFieldSize";
                    throw new Exception(sMsg + System.Environment.NewLine + sSource);
                }
            }
            return bSuccess;
        }
        // end UpdateFieldSize.

        /// <summary>
        /// Update the data type of a column.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <param name="newDataType">the new data type.</param>
        /// <param name="iNewFieldSize">the new field size.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateDataType(string sTableName, string sColumnName,
            DataTypeEnum newDataType, int iNewFieldSize)
        {
            Table tblSource;
            ADOX.Column col;
            DataTypeEnum currType;
            bool bSuccess = false;

            if (FindTable(sTableName))
            {
                tblSource = m_oCatalog.Tables[sTableName];

                if (FindColumn(tblSource, sColumnName))
                {
                    col = tblSource.Columns[sColumnName];
                    currType = col.Type;
                    tblSource.Columns.Refresh();
                    bSuccess = true;
                }
                else
                {
                    string sMsg = "Cannot update the data type of a non-existing column in [" + sTableName + "] table";
                    string sSource = "DBSchemaUpdater.UpdateDataType";
                    throw new Exception(sMsg + System.Environment.NewLine + sSource);
                }
            }
            return bSuccess;
        }
        // end UpdateDataType.

        /// <summary>
        /// Add a table.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="tableNode">the xml node containing the elements declaring a table.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool AddTable(string sTableName, XmlNode tableNode)
        {
            bool bSuccess = false;

            // An existing table counts as success and its column list is not applied, so adding a
            // table again does not change it.
            if (!FindTable(sTableName))
            {
                bSuccess = true;
                
                Table tblNewMember = new Table();
                tblNewMember.Name = sTableName;
                tblNewMember.ParentCatalog = m_oCatalog;

                XmlNode columnsNode = tableNode.SelectSingleNode("Columns");
                // The columns are built on the detached Table object before the table is appended.
                // Only add actions count here, because the Table overload of UpdateColumns ignores
                // codes 1 and 2.
                bSuccess &= UpdateColumns(tblNewMember, columnsNode);

                try
                {
                    // A failure during append is wrapped with the table name. The original
                    // exception is kept as the inner exception, and the outer catch then rolls
                    // back.
                    m_oCatalog.Tables.Append(tblNewMember);
                }
                catch (Exception ex)
                {
                    throw new Exception("Error adding table " + sTableName + " to local database schema", ex);
                }
                // Refreshed so that later FindTable calls in the same version see the new table.
                m_oCatalog.Tables.Refresh();
            }
            else
            {
                bSuccess = true;                
            }

            return bSuccess;
        }

        /// <summary>
        /// Delete a table.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool DeleteTable(string sTableName)
        {
            bool bSuccess = false;
            // Dropping a table that is not there counts as success, so the step can be run again.
            if (FindTable(sTableName))
            {
                m_oCatalog.Tables.Delete(sTableName);
                m_oCatalog.Tables.Refresh();
                bSuccess = true;
            }
            else
            {
                bSuccess = true; 
            }
            return bSuccess;
        }

        /// <summary>
        /// Update the table name.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="sNewTableName">the new table name.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateTable(string sTableName, string sNewTableName)
        {
            Table tblSource;
            bool bSuccess = false;

            // This throws both when the source table is missing and when the target name is taken.
            // The message describes only the duplicate case.
            if (FindTable(sTableName) && (!FindTable(sNewTableName)))
            {
                tblSource = m_oCatalog.Tables[sTableName];
                // This guard only matters if the new name equals the old one, which the check
                // above already excludes.
                if (tblSource.Name != sNewTableName)
                {
                    tblSource.Name = sNewTableName;
                }

                m_oCatalog.Tables.Refresh();
                bSuccess = true;
            }
            else
            {
                string sMsg = "Cannot have a duplicate table [" + sNewTableName + "] in a database.";
                string sSource = "DBSchemaUpdater.UpdateTable";
                throw new Exception(sMsg + System.Environment.NewLine + sSource);
            }
            return bSuccess;
        }
        // end UpdateTable.

        /// <summary>
        /// Update the columns.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="columnsNode">the xml node containing the elements declaring a table.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateColumns(string sTableName, XmlNode columnsNode)
        {
            bool bSuccess = false;
            XmlNode propertyNode = null;
            XmlNamedNodeMap nameMap = null;
            XmlNamedNodeMap nameMap2 = null;

            // As in the top-level loop, comment nodes are skipped.
            foreach (XmlNode node in columnsNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Comment)
                    continue;
                // bSuccess is reset to true for each node, so the result reflects only the last
                // column node. An empty Columns element returns false.
                bSuccess = true;
                nameMap = node.Attributes;
                // The first attribute is the column name and the second is the action code: 0 to
                // add, 1 to update, 2 to delete.
                switch (nameMap.Item(1).Value)
                {
                    case "0":
                        propertyNode = node.SelectSingleNode("property");
                        nameMap2 = propertyNode.Attributes;
                        // The property attributes are read by position: type name, size,
                        // allow-null, primary key. For example, Text, 50, true, false adds a
                        // nullable adVarWChar(50) column.
                        bSuccess &= AddColumn(sTableName, nameMap.Item(0).Value, ConvertToADOXDataType(nameMap2.Item(0).Value),
                            Convert.ToInt32(nameMap2.Item(1).Value), Convert.ToBoolean(nameMap2.Item(2).Value),
                            Convert.ToBoolean(nameMap2.Item(3).Value));
                        break;

                    case "1":
                        propertyNode = node.SelectSingleNode("property");
                        nameMap2 = propertyNode.Attributes;
                        // Which update to apply depends on the name of the first property
                        // attribute, Name or DataType. Any other name leaves bSuccess unchanged.
                        if (nameMap2.Item(0).Name == "Name")
                        {
                            bSuccess &= UpdateFieldName(sTableName, nameMap.Item(0).Value, nameMap2.Item(0).Value);
                        }
                        else if (nameMap2.Item(0).Name == "DataType")
                        {
                            bSuccess &= UpdateDataType(sTableName, nameMap.Item(0).Value, ConvertToADOXDataType(nameMap2.Item(0).Value),
                                Convert.ToInt32(nameMap2.Item(1).Value), Convert.ToBoolean(nameMap2.Item(2).Value),
                                Convert.ToBoolean(nameMap2.Item(3).Value));
                        }
                        else
                        {
                            bSuccess &= bSuccess;
                        }
                        break;

                    case "2":
                        bSuccess &= DeleteColumn(sTableName, nameMap.Item(0).Value);
                        break;
                }
            }
            return bSuccess;
        }
        // end UpdateColumns
        #endregion

        /// <summary>
        /// Update the columns.
        /// </summary>
        /// <param name="table">the table.</param>
        /// <param name="columnsNode">the columns xml node.</param>
        /// <returns>true if the process is successful.</returns>
        private bool UpdateColumns(Table table, XmlNode columnsNode)
        {
            bool bSuccess = false;
            XmlNode propertyNode = null;
            XmlNamedNodeMap nameMap = null;
            XmlNamedNodeMap nameMap2 = null;

            // This overload serves only AddTable. Codes 1 and 2 do nothing because the table is
            // not yet in the database.
            foreach (XmlNode node in columnsNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Comment)
                    continue;
                // Reset for each node, as in the other overload. A Columns element with no
                // children makes AddTable report false but still create the table.
                bSuccess = true;
                nameMap = node.Attributes;
                switch (nameMap.Item(1).Value)
                {
                    case "0":
                        propertyNode = node.SelectSingleNode("property");
                        nameMap2 = propertyNode.Attributes;
                        bSuccess &= AddColumn(table, nameMap.Item(0).Value, ConvertToADOXDataType(nameMap2.Item(0).Value),
                            Convert.ToInt32(nameMap2.Item(1).Value), Convert.ToBoolean(nameMap2.Item(2).Value),
                            Convert.ToBoolean(nameMap2.Item(3).Value));
                        break;

                    case "1":
                        break;

                    case "2":
                        break;
                }
            }
            return bSuccess;
        }
        // end UpdateColumns

        #region utility methods
        /// <summary>
        /// Convert to ADOX dataType.
        /// </summary>
        /// <param name="sAccessDataType">the access data type.</param>
        /// <returns>the ADOX data type.</returns>
        private DataTypeEnum ConvertToADOXDataType(string sAccessDataType)
        {
            DataTypeEnum dataType = DataTypeEnum.adEmpty;

            // The match is exact and case-sensitive. Any other name throws, which aborts and rolls
            // back the whole version.
            switch (sAccessDataType)
            {
                case "Yes/No":
                    dataType = DataTypeEnum.adBoolean;
                    break;

                case "Integer":
                    // These names follow the Access field types. Integer is 16-bit, so it maps to
                    // adSmallInt, while LongInteger maps to adInteger.
                    dataType = DataTypeEnum.adSmallInt;
                    break;

                case "LongInteger":
                    dataType = DataTypeEnum.adInteger;
                    break;

                case "Byte":
                    dataType = DataTypeEnum.adTinyInt;
                    break;

                case "Decimal":
                    dataType = DataTypeEnum.adDecimal;
                    break;

                case "Double":
                    dataType = DataTypeEnum.adDouble;
                    break;

                case "Single":
                    dataType = DataTypeEnum.adSingle;
                    break;

                case "Currency":
                    dataType = DataTypeEnum.adCurrency;
                    break;

                case "Binary":
                    dataType = DataTypeEnum.adVarBinary;
                    break;

                case "OLE Object":
                    dataType = DataTypeEnum.adLongVarBinary;
                    break;

                case "Text":
                    dataType = DataTypeEnum.adVarWChar;
                    break;

                case "Memo":
                    dataType = DataTypeEnum.adLongVarWChar;
                    break;

                case "ReplicationID":
                    dataType = DataTypeEnum.adGUID;
                    break;

                case "DateTime":
                    dataType = DataTypeEnum.adDate;
                    break;

                default:
                    dataType = DataTypeEnum.adError;
                    string sMsg = "Invalid ADOX data type.";
                    string sSource = "DBSchemaUpdater.ConvertToADOXDataType";
                    throw new Exception(sMsg + System.Environment.NewLine + sSource);
            }
            return dataType;
        }
        // end ConvertToADOXDataType

        /// <summary>
        /// Find a table.
        /// </summary>
        /// <param name="sTableName">the table name to search.</param>
        /// <returns>true if the table is found.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool FindTable(string sTableName)
        {
            bool bFound = false;
            // The name is compared case-sensitively against each catalog entry, while the database
            // may treat names without regard to case.
            for (int i = 0; i < m_oCatalog.Tables.Count; ++i)
            {
                if (m_oCatalog.Tables[i].Name == sTableName)
                {
                    bFound = true;
                    break;
                }
            }
            return bFound;
        }
        // end FindTable

        /// <summary>
        /// Find a column in the source table.
        /// </summary>
        /// <param name="tblSource">the source table.</param>
        /// <param name="sColumnName">the column name.</param>
        /// <returns>true if the column is found.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool FindColumn(Table tblSource, string sColumnName)
        {
            bool bFound = false;
            // A linear scan of the table's current Columns collection. It depends on the Refresh
            // calls made after each change.
            for (int i = 0; i < tblSource.Columns.Count; ++i)
            {
                if (tblSource.Columns[i].Name == sColumnName)
                {
                    bFound = true;
                    break;
                }
            }
            return bFound;
        }
        // end FindColumn
        #endregion
        // end utility methods
    }
}
