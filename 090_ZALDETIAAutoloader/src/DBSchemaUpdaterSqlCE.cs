using System;
using System.Collections.Generic;
using ZALDETIA.AutoloaderLib;
using System.Xml;
using System.Data;
using System.Data.SqlServerCe;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// DBSchemaUpdater.
    /// </summary>
    public class DBSchemaUpdaterSqlCE : IDBSchemaUpdater
    {
        #region consts
        private string m_sXMLSource;

        private DBRepository m_oDatabase;
        #endregion

        #region properties
        /// <summary>
        /// Get/Set the connection string.
        /// </summary>
        public string DatabaseLocation
        { get; set; }

        /// <summary>
        /// Set the file name of the XML document.
        /// </summary>
        public string XMLSource
        {
            set
            {
                m_sXMLSource = value;
            }
        }
        #endregion

        #region methods
        /// <summary>
        /// Update the database
        /// </summary>
        /// <param name="version">Version number of the repository database we want to update to</param>
        /// <returns></returns>
        public bool UpdateDatabaseSchema(int version, int SetNumber)
        {
            // load the xml document.
            if (m_sXMLSource == null || m_sXMLSource.Length <= 0 || !System.IO.File.Exists(m_sXMLSource))
            {
                return false;
            }
            var xmlDoc = new XmlDocument();
            xmlDoc.Load(m_sXMLSource);

            // verify the file.
            if (!DBSchemaUpdaterStatic.VerifyFile(DatabaseLocation, false))
            {
                return false;
            }

            XmlNode versionsNode = DBSchemaUpdaterStatic.FindVersionsElement(xmlDoc, SetNumber);
            if(versionsNode == null)
            {
                return false;
            }
            XmlNode versionNode = null;
            // Check if version element is within range
            if (!DBSchemaUpdaterStatic.VerifyDBVersion(version, versionsNode, ref versionNode))
            {
                return false;
            }

            XmlNode columnsNode = null; 
            XmlNode propertyNode = null;
            bool bSuccess = true; 
            bool bConnectionOpened = false;
            bool bTransactionOpened = false;            
            // The connection is typed as SqlCeConnection, so DBFactory must return a SqlCe
            // connection for the SqlCE_35 provider. Otherwise this cast throws before the try
            // block starts.
            var connection = (SqlCeConnection)DBFactory.GetConnection(DataProviderType.SqlCE_35,
                DBFactory.GetConnectionString(DataProviderType.SqlCE_35, DatabaseLocation, DBFactory.GetPassword(DataProviderType.SqlCE_35, DatabaseLocation)));
            SqlCeTransaction trans = null;

            // Open the connection to the database.
            try
            {
                connection.Open();
                bConnectionOpened = true;

                // Start transaction processing.
                trans = connection.BeginTransaction();
                bTransactionOpened = true;

                //create update repository database object
                m_oDatabase = new DBRepository(connection, trans);

                // traverse through the columns.
                foreach (XmlNode node in versionNode.ChildNodes)
                {
                    // ignore comment nodes
                    if (node.NodeType == XmlNodeType.Comment)
                        continue;
      
                    XmlNamedNodeMap map = node.Attributes;
                    // The attribute layout and action codes are the same as in the OLE DB class:
                    // name first, code second.
                    switch (map.Item(1).Value)
                    {
                        case "0":
                            bSuccess &= AddTable(map.Item(0).Value, node, connection, trans);
                            break;

                        case "1":
                            propertyNode = node.SelectSingleNode("property");
                            bSuccess &= UpdateTable(map.Item(0).Value, propertyNode.Attributes.Item(0).Value, connection, trans);
                            break;

                        case "2":
                            bSuccess &= DeleteTable(map.Item(0).Value, connection, trans);
                            break;

                        case "3":
                            columnsNode = node.SelectSingleNode("Columns");
                            bSuccess &= UpdateColumns(map.Item(0).Value, columnsNode, connection, trans);
                            break;
                    }
                }

                // Commit the transaction.
                trans.Commit(CommitMode.Immediate);
                bTransactionOpened = false;

            }
            catch
            {
                // Make sure the transaction is cancelled in the event of an exception.
                if (bTransactionOpened && connection != null && trans != null)
                {
                    try
                    {
                        trans.Rollback();
                    }
                    catch { /* And suppress the exception from cancelling. */ }
                }

                // exit this method and throw the error upwards.
                throw;
            }
            finally
            {
                if (bConnectionOpened)
                {
                    connection.Close();
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Add a table.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="tableNode">the xml node containing the elements declaring a table.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool AddTable(string sTableName, XmlNode tableNode, SqlCeConnection connection, SqlCeTransaction trans)
        {
            bool bSuccess = false;

            // An existing table is left as it is and reported as success.
            if (!m_oDatabase.TableExists(sTableName))
            {
                // get columns node, iterate through each of it's childnodes and columns to the column list
                XmlNode columnsNode = tableNode.SelectSingleNode("Columns");
                XmlNode propertyNode = null;
                XmlNamedNodeMap nameMap = null;
                XmlNamedNodeMap nameMap2 = null;

                // create a list of columns so we can create the table
                var columns = new List<Column>();
                var constraints = new List<Constraint>();
                int ordinalPosition = 0;
                // Only add actions (code 0) contribute columns. Comment nodes are skipped.
                foreach (XmlNode node in columnsNode.ChildNodes)
                {
                    // ignore comment nodes
                    if (node.NodeType == XmlNodeType.Comment)
                        continue;

                    nameMap = node.Attributes;
                    switch (nameMap.Item(1).Value)
                    {
                        case "0":
                            propertyNode = node.SelectSingleNode("property");
                            nameMap2 = propertyNode.Attributes;
                            bool isPrimaryKey = Convert.ToBoolean(nameMap2.Item(3).Value);
                            Column newColumn = CreateColumn(nameMap, nameMap2, false, isPrimaryKey);
                            columns.Add(newColumn);

                            //add constraint entries to keep track of primary keys if this is a primary key column
                            if (isPrimaryKey)
                            {
                                var constraint = new Constraint();
                                constraint.ColumnName = newColumn.ColumnName;
                                // All primary-key columns share one constraint name.
                                // OrdinalPosition orders them by their order in the XML, for
                                // example 0 and 1 for the first two key columns.
                                constraint.ConstraintName = ("PK_" + sTableName); 
                                constraint.ConstraintTableName = sTableName;
                                constraint.OrdinalPosition = ordinalPosition;
                                constraints.Add(constraint);
                                ordinalPosition++;
                            }
                            break;
                    }
                }//next node
  
                var scriptGen = new ScriptGenerator(sTableName);
                string createTableScript = scriptGen.GenerateTable(columns);
                // A new generator is created before generating the key script, so the table script
                // does not carry over into the constraint script.
                scriptGen = new ScriptGenerator(sTableName);

                string constraintScript = scriptGen.GeneratePrimaryKeys(constraints);

                //create command and execute script
                var cmd = new SqlCeCommand(createTableScript, connection, trans);
                cmd.ExecuteNonQuery();

                // An empty constraint script means there are no primary-key columns, so the table
                // is created without a key.
                if (constraintScript.Length > 0)
                {
                    cmd.CommandText = constraintScript;
                    cmd.ExecuteNonQuery();
                }

                bSuccess = true;
            }
            else
            {
                bSuccess = true;
            }

            return bSuccess;
        }

        /// <summary>
        /// Creates a column object from an xmlnamemap
        /// </summary>
        /// <param name="nameMap"></param>
        /// <returns></returns>
        private Column CreateColumn(XmlNamedNodeMap nameMap, XmlNamedNodeMap nameMap2, Boolean forceAllowNull, Boolean primaryKey)
        {
            //create a new column object and assign column name property
            var col = new Column();
            col.ColumnName = nameMap.Item(0).Value;
            
            // A type name with no mapping throws here, which rolls back the whole version.
            SqlDbType colType = ConvertToSQLCEDataType(nameMap2.Item(0).Value);
            //assign datatype
            col.DataType = colType.ToString();
            SetColumnLength(col, colType, Convert.ToInt32(nameMap2.Item(1).Value));
            
            //set nullability based off of what the script tells us
            if (Convert.ToBoolean(nameMap2.Item(2).Value) || forceAllowNull)
            {
                //go ahead and set nullable on all columns except primary keys, since they need to be not null
                if (primaryKey == false)
                {
                    col.IsNullable = YesNoOptionEnum.YES;
                }
                else
                {
                    col.IsNullable = YesNoOptionEnum.NO;
                }
            }
            else
            {
                col.IsNullable = YesNoOptionEnum.NO;
            }
            

            return col;
        }

        /// <summary>
        /// SqlCe parameters that describe column length differ depending 
        /// on the data type.  Use this sub to set the appropriate column 
        /// length given a certain length and type
        /// </summary>
        private void SetColumnLength(Column col, SqlDbType type, int length)
        {
            // Types not listed here, such as Int or Money, get no length, so the size attribute is
            // ignored for them.
            switch(type)
            {
                case SqlDbType.Decimal:
                    // For Decimal, the XML size is used as precision. For example, a size of 18
                    // gives precision 18 with no scale set here.
                    col.NumericPrecision = length;
                    break;

                case SqlDbType.Char:
                case SqlDbType.NChar:
                case SqlDbType.VarChar:
                case SqlDbType.NVarChar:
                case SqlDbType.Binary:
                case SqlDbType.VarBinary:
                    col.CharacterMaxLength = length;
                    break;
                
                case SqlDbType.DateTime:
                case SqlDbType.Bit:
                case SqlDbType.NText:
                    break;
            }
        }


        /// <summary>
        /// Update the columns.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <param name="columnsNode">the xml node containing the elements declaring a table.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool UpdateColumns(string sTableName, XmlNode columnsNode, SqlCeConnection connection, SqlCeTransaction trans)
        {
            bool bSuccess = true;
            XmlNode propertyNode = null;
            XmlNamedNodeMap nameMap = null;
            XmlNamedNodeMap nameMap2 = null;

            foreach (XmlNode node in columnsNode.ChildNodes)
            {
                // ignore comment nodes
                if (node.NodeType == XmlNodeType.Comment)
                    continue;

                // Reset for each node, so the returned value is true after any node that does not
                // throw. Unsupported updates throw instead of returning false.
                bSuccess = true;
                nameMap = node.Attributes;
                switch (nameMap.Item(1).Value)
                {
                    case "0":
                        propertyNode = node.SelectSingleNode("property");
                        nameMap2 = propertyNode.Attributes;
                        //name must not be a duplicate
                        if (!m_oDatabase.ColumnExists(sTableName, nameMap.Item(0).Value))
                        {
                            //add column
                            var generator = new ScriptGenerator(sTableName);
                            var cols = new List<Column>();
                            // Added columns are always nullable, because forceAllowNull is true
                            // and primary key is false. This lets ALTER TABLE add a column to a
                            // table that already has rows.
                            Column col = CreateColumn(nameMap, nameMap2, true, false);
                            cols.Add(col);
                            generator.AlterTableAddColumns(cols);

                            string script = generator.GeneratedScript;
                            //create command and execute script
                            var cmd = new SqlCeCommand(script, connection, trans);
                            cmd.ExecuteNonQuery();
                        }
                        break;

                    case "1":
                        propertyNode = node.SelectSingleNode("property");
                        nameMap2 = propertyNode.Attributes;

                        // Renaming and retyping columns are rejected with an exception, which
                        // rolls back every step of this version.
                        if (nameMap2.Item(0).Name == "Name")
                        {
                            throw new Exception("Renaming columns is not supported");
                        }
                        else if (nameMap2.Item(0).Name == "DataType")
                        {
                            throw new Exception("Changing column datatypes is not supported");
                        }
                        else
                        {
                            bSuccess &= bSuccess;
                        }
                        break;

                    case "2":
                        //column must exist
                        if (m_oDatabase.ColumnExists(sTableName, nameMap.Item(0).Value))
                        {
                            //delete column
                            var generator = new ScriptGenerator(sTableName);
                            string script = generator.GenerateColumnDelete(nameMap.Item(0).Value);

                            //create command and execute script
                            var cmd = new SqlCeCommand(script, connection, trans);
                            cmd.ExecuteNonQuery();
                        }
                        break;
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Renames a table
        /// </summary>
        /// <param name="sTableName"></param>
        /// <param name="sNewTableName"></param>
        /// <returns></returns>
        private bool UpdateTable(string sTableName, string sNewTableName, SqlCeConnection connection, SqlCeTransaction trans)
        {
            // If the source is missing or the target already exists, the rename is skipped and
            // still reports success. The OLE DB version throws in that case.
            if (m_oDatabase.TableExists(sTableName) && !m_oDatabase.TableExists(sNewTableName))
            {
                // rename table.
                var generator = new ScriptGenerator(sTableName);
                string script = generator.GenerateTableRename(sNewTableName);

                var cmd = new SqlCeCommand(script, connection, trans);
                cmd.ExecuteNonQuery();
            }

            return true;
        }

        /// <summary>
        /// Delete a table.
        /// </summary>
        /// <param name="sTableName">the table name.</param>
        /// <returns>true if the process is successful.</returns>
        /// <exception cref="System.Exception">All exceptions are thrown.</exception>
        private bool DeleteTable(string sTableName, SqlCeConnection connection, SqlCeTransaction trans)
        {
            // A missing table counts as success, so the drop can be run again.
            if (m_oDatabase.TableExists(sTableName))
            {
                var scriptGen = new ScriptGenerator(sTableName);
                string dropScript = scriptGen.GenerateTableDelete();

                var deleteCommand = new SqlCeCommand(dropScript, connection, trans);
                deleteCommand.ExecuteNonQuery();
            }
            return true;
        }
        #endregion

        #region utility methods
        /// <summary>
        /// Convert to SQLCE dataType.
        /// </summary>
        /// <param name="sAccessDataType">the access data type.</param>
        /// <returns>the SQLCE data type.</returns>
        private SqlDbType ConvertToSQLCEDataType(string sAccessDataType)
        {
            SqlDbType dataType = SqlDbType.Int;

            switch (sAccessDataType)
            {
                case "Yes/No":
                    dataType = SqlDbType.Bit;
                    break;

                case "Integer":
                    dataType = SqlDbType.SmallInt;
                    break;

                case "LongInteger":
                    dataType = SqlDbType.Int;
                    break;

                case "Byte":
                    // Byte maps to SmallInt rather than TinyInt, which the OLE DB mapping uses.
                    dataType = SqlDbType.SmallInt;
                    break;

                case "Decimal":
                    dataType = SqlDbType.Decimal;
                    break;

                case "Double":
                    dataType = SqlDbType.Float;
                    break;

                case "Single":
                    dataType = SqlDbType.Real;
                    break;

                case "Currency":
                    dataType = SqlDbType.Money;
                    break;

                case "Binary":
                    dataType = SqlDbType.VarBinary;
                    break;

                case "OLE Object":
                    dataType = SqlDbType.Image;
                    break;

                case "Text":
                    dataType = SqlDbType.NVarChar;
                    break;

                case "Memo":
                    // Memo maps to NText, which SetColumnLength leaves without a length.
                    dataType = SqlDbType.NText ;
                    break;

                case "ReplicationID":
                    dataType = SqlDbType.UniqueIdentifier ;
                    break;

                case "DateTime":
                    dataType = SqlDbType.DateTime;
                    break;

                default:
                    string sMsg = "Invalid data type : " + sAccessDataType;
                    string sSource = "DBSchemaUpdater.ConvertToSQLCEDataType";
                    throw new Exception(sMsg + System.Environment.NewLine + sSource);
            }
            return dataType;
        }
        // end ConvertToSQLCEDataType
        #endregion
    }
}
