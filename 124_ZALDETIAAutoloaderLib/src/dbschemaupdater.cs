/*
 * Applies a list of schema changes, read from an XML file, to a SQL Server Compact database inside
 * a single transaction. UpdateDatabaseSchema loads the XML and picks the change set for SetNumber
 * and version through DBSchemaUpdaterStatic. It then opens a connection and transaction and wraps
 * them in a DBRepository. Each table element goes to AddTable, UpdateTable, DeleteTable or
 * UpdateColumns according to its operation code. These helpers read the current schema through the
 * shared m_oDatabase field, build DDL with ScriptGenerator and run it on the same connection and
 * transaction. Any exception rolls the work back and is rethrown; otherwise it is committed and
 * the combined success flag is returned.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Data.SqlClient;
using System.Data;
using System.Data.OleDb;
using ADODB;
using System.Data.SqlServerCe;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
    #region "DBSchemaUpdaterSqlCE"

    /// <summary>
    /// Attributes in the XML are read by position, not by name. A table or column element carries
    /// its name at index 0 and an operation code at index 1. A column's property element carries
    /// type, length, nullable and primary-key flags at indexes 0 to 3, so reordering attributes in
    /// the XML changes their meaning.
    /// </summary>
    public class DBSchemaUpdaterSqlCE : IDBSchemaUpdater
    {
        #region Variables Declaration

        /// <summary>
        /// Created anew on each UpdateDatabaseSchema call from that call's connection and
        /// transaction. The private helpers use it, so they only work while that call is running.
        /// </summary>
        private DBRepository m_oDatabase = null;
        /// <summary>
        /// Path of the XML change file. It is write-only from outside, and UpdateDatabaseSchema
        /// returns false when it is null, empty or names a file that does not exist.
        /// </summary>
        private string m_sXMLSource = null;

        #endregion

        #region Class Implementation and Overriden Methods

        /// <summary>
        /// Database path handed to VerifyFile, GetPassword and GetConnectionString, so it must be
        /// set before UpdateDatabaseSchema is called.
        /// </summary>
        public string DatabaseLocation { get; set; }

        public string XMLSource
        {
            set { m_sXMLSource = value; }
        }

        /// <summary>
        /// Returns false without touching the database when the XML file is missing, VerifyFile
        /// fails, no versions element matches SetNumber, or VerifyDBVersion rejects the version.
        /// Once table changes start, a false from any helper clears the result through &amp;=, but
        /// the loop continues and the transaction is still committed. Only exceptions cause a
        /// rollback.
        /// </summary>
        public bool UpdateDatabaseSchema(int version, int SetNumber, string Password)
        {
            bool bSuccess = true;

            bool bConnectionOpen = false;
            bool bTransactionOpen = false;

            if (m_sXMLSource == null || m_sXMLSource.Length <= 0 || !System.IO.File.Exists(m_sXMLSource))
            {
                return false;
            }

            XmlDocument doc = new XmlDocument();
            doc.Load(m_sXMLSource);

            // verify access file existance
            if (!DBSchemaUpdaterStatic.VerifyFile(DatabaseLocation, false))
                return false;

            XmlNode versionsNode = DBSchemaUpdaterStatic.FindVersionsElement(doc, SetNumber);
            if (versionsNode == null)
                return false;

            XmlNode tablesNode = null;
            // VerifyDBVersion returns the node holding the table elements through the ref
            // parameter, and the loop below walks its children.
            if (!DBSchemaUpdaterStatic.VerifyDBVersion(version, versionsNode, ref tablesNode))
                return false;

            XmlNode columnsNode = null;
            XmlNode propertyNode = null;

            SqlCeConnection oConnection = null;
            SqlCeTransaction oTransaction = null;

            try
            {
                // A caller-supplied password takes priority. Only a null or empty one is replaced
                // by the password DBFactory looks up for this database.
                if (string.IsNullOrEmpty(Password))
                {
                    Password = ZALDETIA.AutoloaderLib.DBFactory.GetPassword(DataProviderType.SQLCE, DatabaseLocation);
                }

                oConnection = (SqlCeConnection)DBFactory.GetConnection(DataProviderType.SQLCE, DBFactory.GetConnectionString(DataProviderType.SQLCE, DatabaseLocation, Password));

                oConnection.Open();
                bConnectionOpen = true;

                // Every command issued by the helpers and by DBRepository is created with this
                // transaction. That way later steps see tables and columns added by earlier steps
                // before anything is committed.
                oTransaction = oConnection.BeginTransaction();
                bTransactionOpen = true;

                m_oDatabase = new DBRepository(oConnection, oTransaction);

                foreach (XmlNode tableNode in tablesNode.ChildNodes)
                {
                    // XML comments in the change list are skipped. Any other node is expected to
                    // carry at least two attributes, because Item(1) is read directly.
                    if (tableNode.NodeType != XmlNodeType.Comment)
                    {
                        XmlNamedNodeMap tableNameMap = tableNode.Attributes;

                        // Operation codes: "0" creates the table, "1" renames it to the value of
                        // the first attribute of its property child, "2" drops it, and "3" applies
                        // the column changes in its Columns child. Any other code is ignored.
                        switch (tableNameMap.Item(1).Value)
                        {
                            case "0":
                                bSuccess &= AddTable(tableNameMap.Item(0).Value, tableNode, oConnection, oTransaction);
                                break;

                            case "1":
                                propertyNode = tableNode.SelectSingleNode("property");
                                bSuccess &= UpdateTable(tableNameMap.Item(0).Value, propertyNode.Attributes.Item(0).Value, oConnection, oTransaction);
                                break;

                            case "2":
                                bSuccess &= DeleteTable(tableNameMap.Item(0).Value, oConnection, oTransaction);
                                break;

                            case "3":
                                columnsNode = tableNode.SelectSingleNode("Columns");
                                bSuccess &= UpdateColumns(tableNameMap.Item(0).Value, columnsNode, oConnection, oTransaction);
                                break;
                        }
                    }
                }

                // CommitMode.Immediate makes the commit flush to the database file before
                // returning.
                oTransaction.Commit(CommitMode.Immediate);
                bTransactionOpen = false;
            }
            catch
            {
                // The rollback's own failure is swallowed so that the rethrow below surfaces the
                // original exception. bTransactionOpen is cleared after a successful commit, so a
                // committed transaction is never rolled back.
                if (bTransactionOpen && oConnection != null && oTransaction != null)
                {
                    try { oTransaction.Rollback(); }
                    catch { }
                }
                throw;
            }
            finally
            {
                // The connection is closed whether the update succeeded, returned normally or
                // threw. An open attempt that failed is not closed, because bConnectionOpen was
                // never set.
                if (bConnectionOpen)
                {
                    oConnection.Close();
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// If the table already exists nothing is run and true is returned, so repeating an add
        /// leaves the table as it is. Only column entries with operation code "0" become part of
        /// the new table.
        /// </summary>
        private bool AddTable(string sTableName, XmlNode tableNode, SqlCeConnection connection, SqlCeTransaction trans)
        {
            bool bSuccess = false;

            if (!m_oDatabase.TableExists(sTableName))
            {
                XmlNode columnsNode = tableNode.SelectSingleNode("Columns");

                XmlNamedNodeMap columnNameMap = null;
                XmlNamedNodeMap propertyMap = null;

                List<Column> columnsInTbl = new List<Column>();
                List<Constraint> primaryKeys = new List<Constraint>();
                int primaryKeyOrdinal = 0;

                foreach (XmlNode columnNode in columnsNode.ChildNodes)
                {
                    if (columnNode.NodeType == XmlNodeType.Comment)
                        continue;
                    columnNameMap = columnNode.Attributes;
                    if (columnNameMap.Item(1).Value == "0")
                    {
                        propertyMap = columnNode.SelectSingleNode("property").Attributes;

                        // Primary key columns are collected in document order. For columns A
                        // (key), B, C (key) in table T, A gets ordinal 0 and C gets ordinal 1,
                        // both under the constraint name "PK_T".
                        bool primaryKey = Convert.ToBoolean(propertyMap.Item(3).Value);
                        Column oCol = CreateColumn(columnNameMap, propertyMap, false, primaryKey);
                        columnsInTbl.Add(oCol);

                        if (primaryKey == true)
                        {
                            Constraint pk = new Constraint();
                            pk.ColumnName = oCol.ColumnName;
                            pk.ConstraintName = "PK_" + sTableName;
                            pk.ConstraintTableName = sTableName;
                            pk.OrdinalPosition = primaryKeyOrdinal;
                            primaryKeys.Add(pk);
                            primaryKeyOrdinal++;
                        }
                    }
                }

                ScriptGenerator oScriptGenerator = new ScriptGenerator(sTableName);
                string sTableQuery = oScriptGenerator.GenerateTable(columnsInTbl);

                #region Primary Keys

                ScriptGenerator oPkGenerator = new ScriptGenerator(sTableName);
                string sPK = oPkGenerator.GeneratePrimaryKeys(primaryKeys);

                #endregion

                // The table is created first and the primary key is added by a second statement on
                // the same command. The key script runs only when the generator produced non-empty
                // text, which happens when there are key columns.
                SqlCeCommand oCommand = new SqlCeCommand(sTableQuery, connection, trans);
                oCommand.ExecuteNonQuery();

                if (sPK.Length > 0)
                {
                    oCommand.CommandText = sPK;
                    oCommand.ExecuteNonQuery();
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
        /// nameMap supplies the column name at index 0. nameMap2 is the property map, giving the
        /// type name at 0, the length at 1 and a nullable flag at 2 that Convert.ToBoolean must be
        /// able to parse.
        /// </summary>
        private Column CreateColumn(XmlNamedNodeMap nameMap, XmlNamedNodeMap nameMap2, bool forceAllowNull, bool primaryKey)
        {
            Column oCol = new Column();

            oCol.ColumnName = nameMap.Item(0).Value;
            SqlDbType columnDataType = ConvertToSQLCEDataType(nameMap2.Item(0).Value);
            oCol.DataType = columnDataType.ToString();
            SetColumnLength(oCol, columnDataType, Convert.ToInt32(nameMap2.Item(1).Value));
            // A primary key column is always NOT NULL, even when the XML marks it nullable or
            // forceAllowNull is set. For example, nullable "True" with primaryKey true gives NO,
            // and nullable "False" with forceAllowNull true and no key gives YES.
            if ((Convert.ToBoolean(nameMap2.Item(2).Value) || forceAllowNull) && !primaryKey)
            {
                oCol.IsNullable = YesNoOptionEnum.YES;
            }
            else
            {
                oCol.IsNullable = YesNoOptionEnum.NO;
            }

            return oCol;
        }

        /// <summary>
        /// Places the length argument into the correct property depending on the column type.
        /// </summary>
        /// <param name="col">The column.</param>
        /// <param name="type">The column type.</param>
        /// <param name="length">The length argument.</param>
        /// <remarks>http://msdn.microsoft.com/en-us/library/system.data.sqldbtype(VS.90).aspx</remarks>
        private void SetColumnLength(Column col, SqlDbType type, int length)
        {
            // The length goes to CharacterMaxLength for character and binary types and to
            // NumericPrecision for Decimal. It is ignored for every other type. For example,
            // "Text" with 255 gives NVarChar with CharacterMaxLength 255, while "Integer" with 4
            // gives SmallInt with no length set.
            switch (type)
            {
                case SqlDbType.Char:
                case SqlDbType.NChar:
                case SqlDbType.VarChar:
                case SqlDbType.NVarChar:
                case SqlDbType.Binary:
                case SqlDbType.VarBinary:
                    col.CharacterMaxLength = length;
                    break;
                case SqlDbType.Decimal:
                    col.NumericPrecision = length;
                    break;
            }

        }


        /// <summary>
        /// Column operation codes: "0" adds the column if it is missing, "1" changes a property,
        /// and "2" drops the column if it exists. Any other code is ignored.
        /// </summary>
        private bool UpdateColumns(string sTableName, XmlNode columnsNode, SqlCeConnection connection, SqlCeTransaction trans)
        {
            bool bSuccess = true;
            XmlNamedNodeMap columnNameMap = null;
            XmlNamedNodeMap propertyMap = null;

            #region Update Columns

            foreach (XmlNode columnNode in columnsNode.ChildNodes)
            {
                if (columnNode.NodeType == XmlNodeType.Comment)
                    continue;
                bSuccess = true;
                columnNameMap = columnNode.Attributes;

                switch (columnNameMap.Item(1).Value)
                {
                    case "0": //add
                        propertyMap = columnNode.SelectSingleNode("property").Attributes;

                        if (m_oDatabase.ColumnExists(sTableName, columnNameMap.Item(0).Value) == false)
                        {
                            ScriptGenerator oAlterGenerator = new ScriptGenerator(sTableName);

                            List<Column> modifiedColumn = new List<Column>();
                            // forceAllowNull is true, so a column added to an existing table is
                            // always nullable, whatever the XML says. This lets the ALTER TABLE
                            // succeed on a table that already holds rows.
                            Column oCol = CreateColumn(columnNameMap, propertyMap, true, false);
                            modifiedColumn.Add(oCol);

                            oAlterGenerator.AlterTableAddColumns(modifiedColumn);

                            SqlCeCommand cmd = new SqlCeCommand(oAlterGenerator.GeneratedScript, connection, trans);
                            cmd.ExecuteNonQuery();
                        }
                        break;

                    // Only the first attribute of the property element is examined. A Name or
                    // DataType change throws, which makes UpdateDatabaseSchema roll back the whole
                    // update. A FieldSize change is handed to UpdateColumnFieldSize.
                    case "1": //properties

                        propertyMap = columnNode.SelectSingleNode("property").Attributes;

                        if (propertyMap.Item(0).Name == "Name")
                        {
                            throw new System.Exception("Renaming columns is not supported");
                        }

                        if (propertyMap.Item(0).Name == "DataType")
                        {
                            throw new System.Exception("Changing column datatypes is not supported");
                        }

                        if (propertyMap.Item(0).Name == "FieldSize")
                        {
                            string sColumnName = columnNameMap.Item(0).Value;
                            int iFieldSize = Convert.ToInt32(propertyMap.Item(0).Value);
                            bSuccess &= UpdateColumnFieldSize(sTableName, sColumnName, iFieldSize, connection, trans);
                        }

                        break;

                    case "2": // delete

                        if (m_oDatabase.ColumnExists(sTableName, columnNameMap.Item(0).Value) == false)
                        {
                            // Inside the switch, continue moves on to the next column node, so
                            // dropping a column that is already gone does nothing.
                            continue;
                        }

                        // Drop the index on this particular column, if one exists
                        List<Index> tableIndexes = m_oDatabase.GetIndexesFromTable(sTableName);
                        // The index list comes from GetIndexesFromTable, so it excludes primary
                        // key indexes and those backing UNIQUE constraints. The loop stops after
                        // the first index found on this column.
                        foreach (Index tableIndex in tableIndexes)
                        {
                            if (tableIndex.TableName == sTableName && tableIndex.ColumnName == columnNameMap.Item(0).Value)
                            {
                                using (SqlCeCommand dropCmd = new SqlCeCommand("DROP INDEX " + sTableName + "." + tableIndex.IndexName, connection, trans))
                                {
                                    dropCmd.ExecuteNonQuery();
                                    break;
                                }
                            }
                        }


                        // Remove the column
                        ScriptGenerator oGenerator = new ScriptGenerator(sTableName);

                        SqlCeCommand command = new SqlCeCommand(oGenerator.GenerateColumnDelete(columnNameMap.Item(0).Value), connection, trans);
                        command.ExecuteNonQuery();

                        break;
                }
            }
            #endregion

            return bSuccess;
        }

        /// <summary>
        /// Renames only when the old name exists and the new one does not. A second run finds the
        /// old name gone and does nothing. It always returns true.
        /// </summary>
        private bool UpdateTable(string sTableName, string sNewTableName, SqlCeConnection connection, SqlCeTransaction trans)
        {
            if (m_oDatabase.TableExists(sTableName) && !m_oDatabase.TableExists(sNewTableName))
            {

                ScriptGenerator oGenerator = new ScriptGenerator(sTableName);

                SqlCeCommand command = new SqlCeCommand(oGenerator.GenerateTableRename(sNewTableName), connection, trans);
                command.ExecuteNonQuery();
            }

            return true;
        }

        /// <summary>
        /// Drops the table only if it exists, so deleting a missing table is a silent no-op. It
        /// always returns true.
        /// </summary>
        private bool DeleteTable(string sTableName, SqlCeConnection connection, SqlCeTransaction trans)
        {
            if (m_oDatabase.TableExists(sTableName))
            {
                ScriptGenerator oGenerator = new ScriptGenerator(sTableName);

                SqlCeCommand command = new SqlCeCommand(oGenerator.GenerateTableDelete(), connection, trans);
                command.ExecuteNonQuery();
            }

            return true;
        }

        /// <summary>
        /// Maps the type names used in the XML to SqlDbType. Both "Integer" and "Byte" become
        /// SmallInt, and "Text" becomes NVarChar while "Memo" becomes NText. An unknown name
        /// throws, with the message and the method name on separate lines. The initial Int value is
        /// overwritten on every path that returns.
        /// </summary>
        private SqlDbType ConvertToSQLCEDataType(string sAccessDataType)
        {
            SqlDbType oSqlDataType = SqlDbType.Int;

            switch (sAccessDataType)
            {
                case "Yes/No":
                    oSqlDataType = SqlDbType.Bit;
                    break;

                case "Integer":
                    oSqlDataType = SqlDbType.SmallInt;
                    break;

                case "LongInteger":
                    oSqlDataType = SqlDbType.Int;
                    break;

                case "Byte":
                    oSqlDataType = SqlDbType.SmallInt;
                    break;

                case "Decimal":
                    oSqlDataType = SqlDbType.Decimal;
                    break;

                case "Double":
                    oSqlDataType = SqlDbType.Float;
                    break;

                case "Single":
                    oSqlDataType = SqlDbType.Real;
                    break;

                case "Currency":
                    oSqlDataType = SqlDbType.Money;
                    break;

                case "Binary":
                    oSqlDataType = SqlDbType.VarBinary;
                    break;

                case "OLE Object":
                    oSqlDataType = SqlDbType.Image;
                    break;

                case "Text":
                    oSqlDataType = SqlDbType.NVarChar;
                    break;

                case "Memo":
                    oSqlDataType = SqlDbType.NText;
                    break;

                case "ReplicationID":
                    oSqlDataType = SqlDbType.UniqueIdentifier;
                    break;

                case "DateTime":
                    oSqlDataType = SqlDbType.DateTime;
                    break;

                default:
                    {
                        string sException = "Invalid data type : " + sAccessDataType;
                        string sFunctionName = "DBSchemaUpdater.ConvertToSQLCEDataType";
                        throw new Exception(sException + System.Environment.NewLine + sFunctionName);
                    }
            }

            return oSqlDataType;
        }

        /// <summary>
        /// Returns false when the table has no columns or the named column is not found. Otherwise
        /// it returns true, whether or not anything was altered.
        /// </summary>
        private bool UpdateColumnFieldSize(string TableName, string ColumnName, int FieldSize, SqlCeConnection Connection, SqlCeTransaction Trans)
        {
            bool bIsSuccess = false;

            List<Column> columnInfo = m_oDatabase.GetColumnsFromTable(TableName);
            if (columnInfo != null && columnInfo.Count > 0)
            {
                Column columnMatched = null;

                foreach (Column c in columnInfo)
                {
                    // The column name is matched case-insensitively here, unlike
                    // DBRepository.ColumnExists, which compares the returned name exactly.
                    if (c.ColumnName.Equals(ColumnName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        columnMatched = c;
                        break;
                    }
                }
                if (columnMatched != null)
                {
                    // Only types containing "varchar" (varchar, nvarchar) are altered, and only to
                    // grow. An nvarchar(50) with FieldSize 100 is altered to 100, while FieldSize
                    // 30 or an ntext column leaves the column untouched.
                    if (columnMatched.DataType.ToLower().Contains("varchar") && columnMatched.CharacterMaxLength < FieldSize)
                    {
                        ScriptGenerator oGenerator = new ScriptGenerator(TableName);
                        SqlCeCommand command = new SqlCeCommand(oGenerator.GenerateTableAlterColumn(ColumnName, columnMatched.DataType, FieldSize), Connection, Trans);
                        command.ExecuteNonQuery();
                    }
                    bIsSuccess = true;
                }
            }

            return bIsSuccess;
        }

        #endregion
    }

    #endregion

    #region "Helper classes"

    /// <summary>
    /// Handles all methods used to get write and modify MS SQL CE Schema information
    /// </summary>
    internal class DBRepository
    {
        #region Variables Declaration

        private SqlCeConnection m_oConnection = null;
        private SqlCeTransaction m_oTrans = null;

        #endregion

        #region Class Implementation and Overriden Methods
        /// <summary>
        /// The connection must already be open and the transaction begun. Every query below runs on
        /// both, so it sees the uncommitted schema changes made through the same transaction.
        /// </summary>
        public DBRepository(SqlCeConnection connection, SqlCeTransaction trans)
        {
            m_oConnection = connection;
            m_oTrans = trans;
        }

        /// <summary>
        /// True only when the first row's name equals columnName under ordinal, case-sensitive
        /// string comparison. A match the database makes with different letter case therefore still
        /// yields false.
        /// </summary>
        public bool ColumnExists(string tableName, string columnName)
        {
            bool bExists = false;

            string sSQLSelect = "SELECT     Column_name FROM         information_schema.columns WHERE     (table_name = @tableName AND Column_name = @columnName) ORDER BY ordinal_position ASC ";

            using (SqlCeCommand command = new SqlCeCommand(sSQLSelect, m_oConnection, m_oTrans))
            {
                command.Parameters.Add(CreateParameter("@tableName", tableName));
                command.Parameters.Add(CreateParameter("@columnName", columnName));
                using (SqlCeDataReader dr = command.ExecuteReader())
                {
                    if (dr.Read() && !dr.IsDBNull(0) && dr.GetString(0) == columnName)
                    {
                        bExists = true;
                    }
                    dr.Close();
                }
            }
            return bExists;
        }

        /// <summary>
        /// Any row in INFORMATION_SCHEMA.TABLES with that name counts as existing. No column of the
        /// row is inspected.
        /// </summary>
        public bool TableExists(string tableName)
        {
            bool bExists = false;

            string sSQLSelect = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME=@tableName";

            using (SqlCeCommand command = new SqlCeCommand(sSQLSelect, m_oConnection, m_oTrans))
            {
                command.Parameters.Add(CreateParameter("@tableName", tableName));
                using (SqlCeDataReader dr = command.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        bExists = true;
                    }
                    dr.Close();
                }
            }

            return bExists;
        }

        public List<string> GetAllTableNames()
        {
            return ExecuteReader<string>("SELECT table_name FROM information_schema.tables", AddToListString);
        }

        /// <summary>
        /// The column order in this SELECT is what AddToListColumns reads by ordinal, so the two
        /// must change together.
        /// </summary>
        public List<Column> GetColumnsFromTable(string tableName)
        {
            return ExecuteReader<Column>("SELECT     Column_name, is_nullable, data_type, character_maximum_length, numeric_precision, autoinc_increment, column_hasdefault, column_default, autoinc_seed, numeric_scale FROM         information_schema.columns WHERE     (table_name = @tableName) ORDER BY ordinal_position ASC ", AddToListColumns, CreateParameter("@tableName", tableName));
        }

        public DataTable GetDataFromTable(string tableName)
        {
            // The name is wrapped in brackets with any "]" doubled. For example, "a]b" becomes
            // [a]]b], and a null name becomes "[]".
            return ExecuteDataTable(string.Format("Select * From [{0}]", (tableName ?? string.Empty).Replace("]", "]]")));
        }

        /// <summary>
        /// Rows come back in key-column order through ORDER BY ORDINAL_POSITION, with only the
        /// constraint and column names filled in.
        /// </summary>
        public List<Constraint> GetPrimaryKeysFromTable(string tableName)
        {
            return ExecuteReader<Constraint>("SELECT c.CONSTRAINT_NAME,u.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS AS c INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE AS u ON c.CONSTRAINT_NAME = u.CONSTRAINT_NAME WHERE u.TABLE_NAME = @tableName and c.CONSTRAINT_TYPE = 'PRIMARY KEY' ORDER BY ORDINAL_POSITION", AddToListPKUKConstraints, CreateParameter("@tableName", tableName));

        }

        public List<Constraint> GetUniqueKeysFromTable(string tableName)
        {
            return ExecuteReader<Constraint>("SELECT c.CONSTRAINT_NAME,u.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS AS c INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE AS u ON c.CONSTRAINT_NAME = u.CONSTRAINT_NAME WHERE u.TABLE_NAME = @tableName and c.CONSTRAINT_TYPE = 'UNIQUE' ORDER BY ORDINAL_POSITION", AddToListPKUKConstraints, CreateParameter("@tableName", tableName));
        }

        public List<Constraint> GetAllForeignKeys()
        {
            // The UNION yields two kinds of rows per foreign key. Referencing-side rows fill the
            // table and base column and leave the reference fields as ''. Referenced-side rows do
            // the reverse. The literal '' values keep every string column non-null for
            // AddToListConstraints.
            return ExecuteReader<Constraint>("SELECT P.Table_Name AS constraint_table_name,R.Constraint_Name, P.Column_Name AS [Base_Column],'' AS reference_table_name, R.Unique_Constraint_Name AS unique_constraint_name, '' AS [Reference Column], P.Ordinal_Position FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS R INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE P ON R.Constraint_Name = P.Constraint_Name UNION SELECT '' AS constraint_table_name, R.Constraint_Name, '' AS [Base_Column], C.Table_Name AS reference_table_name, R.Unique_Constraint_Name AS unique_constraint_name, C.Column_Name AS unique_column_name,C.Ordinal_Position FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS R INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE C ON R.Unique_Constraint_Name = C.Constraint_Name ", AddToListConstraints);
        }

        public List<Index> GetIndexesFromTable(string tableName)
        {
            // Excludes primary key indexes and any index whose name matches a UNIQUE constraint on
            // the table. The same table name is bound twice because the subquery uses its own
            // parameter.
            return ExecuteReader<Index>("SELECT     TABLE_NAME, INDEX_NAME, PRIMARY_KEY, [UNIQUE], [CLUSTERED], ORDINAL_POSITION, COLUMN_NAME, COLLATION AS SORT_ORDER FROM         Information_Schema.Indexes WHERE     (PRIMARY_KEY = 0)    AND (TABLE_NAME = @tableName) AND INDEX_NAME NOT IN (SELECT c.CONSTRAINT_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS AS c INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE AS u ON c.CONSTRAINT_NAME = u.CONSTRAINT_NAME WHERE u.TABLE_NAME = @uniqueTableName and c.CONSTRAINT_TYPE = 'UNIQUE') ORDER BY TABLE_NAME, INDEX_NAME, ORDINAL_POSITION", AddToListIndexes, CreateParameter("@tableName", tableName), CreateParameter("@uniqueTableName", tableName));
        }

        #endregion

        #region Private

        /// <summary>
        /// A null value is sent as an empty string, so a parameter never carries DBNull. A null
        /// table name therefore matches no rows rather than failing.
        /// </summary>
        private static SqlCeParameter CreateParameter(string name, string value)
        {
            return new SqlCeParameter(name, (object)(value ?? string.Empty));
        }

        private void AddToListString(ref List<string> list, SqlCeDataReader dr)
        {
            list.Add(dr.GetString(0));
        }

        private void AddToListColumns(ref List<Column> list, SqlCeDataReader dr)
        {
            Column column = new Column();
            column.ColumnName = dr.GetString(0);
            // Enum.Parse is case-sensitive, so is_nullable must come back exactly as the YES or NO
            // member names.
            column.IsNullable = (YesNoOptionEnum)Enum.Parse(typeof(YesNoOptionEnum), dr.GetString(1));
            column.DataType = dr.GetString(2);
            // Null lengths, precisions, scales, seeds and increments become 0. A missing default
            // becomes an empty string, and column_hasdefault counts as true only when it is
            // present and true.
            column.CharacterMaxLength = dr.IsDBNull(3) ? 0 : Convert.ToInt32(dr[3]);
            column.NumericPrecision = dr.IsDBNull(4) ? 0 : Convert.ToInt32(dr[4]);
            column.ColumnHasDefault = (!dr.IsDBNull(6)) && dr.GetBoolean(6);
            column.ColumnDefault = dr.IsDBNull(7) ? String.Empty : dr.GetString(7).Trim();
            // Ordinal 5 is autoinc_increment and 8 is autoinc_seed, following the SELECT order
            // rather than the order of assignment here.
            column.IncrementValue = dr.IsDBNull(5) ? 0 : Convert.ToInt64(dr[5]);
            column.SeedValue = dr.IsDBNull(8) ? 0 : Convert.ToInt64(dr[8]);
            column.NumericScale = dr.IsDBNull(9) ? 0 : Convert.ToInt32(dr[9]);
            list.Add(column);
        }

        private void AddToListConstraints(ref List<Constraint> list, SqlCeDataReader dr)
        {
            Constraint constraint = new Constraint();
            constraint.ConstraintTableName = dr.GetString(0);
            constraint.ConstraintName = dr.GetString(1);
            constraint.ColumnName = dr.GetString(2);
            constraint.UniqueConstraintTableName = dr.GetString(3);
            constraint.UniqueConstraintName = dr.GetString(4);
            constraint.UniqueColumnName = dr.GetString(5);
            constraint.OrdinalPosition = dr.GetInt32(6);

            list.Add(constraint);
        }

        private void AddToListIndexes(ref List<Index> list, SqlCeDataReader dr)
        {
            Index index = new Index();
            index.TableName = dr.GetString(0);
            index.IndexName = dr.GetString(1);
            index.PrimaryKey = dr.GetBoolean(2);
            index.Unique = dr.GetBoolean(3);
            index.Clustered = dr.GetBoolean(4);
            index.OrdinalPosition = dr.GetInt32(5);
            index.ColumnName = dr.GetString(6);
            // A COLLATION value of 1 maps to Asc. Any other value, including 0, maps to Desc.
            index.SortOrder = (SortOrderEnum)(dr.GetInt16(7) == 1 ? SortOrderEnum.Asc : SortOrderEnum.Desc);

            list.Add(index);
        }

        private void AddToListPKUKConstraints(ref List<Constraint> list, SqlCeDataReader dr)
        {
            Constraint constraint = new Constraint();
            constraint.ConstraintName = dr.GetString(0);
            constraint.ColumnName = dr.GetString(1);

            list.Add(constraint);
        }

        /// <summary>
        /// The signature every row-mapping method must match. It is called once per row with the
        /// reader already positioned on that row.
        /// </summary>
        private delegate void AddToListDelegate<T>(ref List<T> list, SqlCeDataReader dr);

        /// <summary>
        /// Runs the query on the shared connection and transaction, adds each parameter, and calls
        /// the mapper for every row. With no rows it returns an empty list, never null.
        /// </summary>
        private List<T> ExecuteReader<T>(string commandText, AddToListDelegate<T> AddToListMethod, params SqlCeParameter[] parameters)
        {
            List<T> oList = new List<T>();

            using (SqlCeCommand command = new SqlCeCommand(commandText, m_oConnection, m_oTrans))
            {
                if (parameters != null)
                {
                    foreach (SqlCeParameter parameter in parameters)
                    {
                        command.Parameters.Add(parameter);
                    }
                }

                using (SqlCeDataReader dr = command.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        AddToListMethod(ref oList, dr);
                    }
                }
            }

            return oList;
        }

        private DataTable ExecuteDataTable(string commandText)
        {
            // Fills the table through a data adapter on the shared connection and transaction, so
            // rows written by the open transaction are included.
            DataTable oTable = new DataTable();

            using (SqlCeCommand command = new SqlCeCommand(commandText, m_oConnection, m_oTrans))
            {
                using (SqlCeDataAdapter dA = new SqlCeDataAdapter(command))
                {
                    dA.Fill(oTable);
                }
            }

            return oTable;
        }
      
        #endregion
    }
    #endregion
}
