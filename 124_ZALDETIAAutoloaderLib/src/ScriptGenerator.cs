/*
 * Builds SQL Server DDL text for the one table named at construction. The list-based generators
 * append to a single shared StringBuilder and return everything in it so far, so calls accumulate.
 * For example, GenerateTable followed by GeneratePrimaryKeys returns the CREATE TABLE and then the
 * constraint, and GeneratedScript reads that same buffer. The rename, drop and alter-column
 * methods instead return one standalone statement and leave the buffer untouched.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;

namespace ZALDETIA.AutoloaderLib
{
    class ScriptGenerator
    {
        /// <summary>
        /// Shared output buffer; nothing in the class clears it, so one instance builds one
        /// cumulative script.
        /// </summary>
        private StringBuilder m_sbScript;
        private string m_sTableName;

        public ScriptGenerator(string table)
        {
            m_sbScript = new StringBuilder(10000);
            m_sTableName = table;
        }
        /// <summary>
        /// sp_rename takes the old and new names as quoted strings rather than bracketed
        /// identifiers; the statement is returned without being added to the buffer.
        /// </summary>
        public string GenerateTableRename(string newTableName)
        {
            return string.Format("sp_rename '{0}', '{1}'", m_sTableName, newTableName);
        }
        public string GenerateColumnDelete(string columnName)
        {
            return string.Format("ALTER TABLE [{0}] DROP COLUMN [{1}]", m_sTableName, columnName);
        }
        public string GenerateTableDelete()
        {
            return string.Format("DROP TABLE [{0}]", m_sTableName);
        }
        /// <summary>
        /// With an empty list nothing is appended and the buffer's current contents come back
        /// unchanged; otherwise a single ALTER TABLE ADD lists every column clause.
        /// </summary>
        public string AlterTableAddColumns(List<Column> columns)
        {
            if (columns.Count > 0)
            {
                m_sbScript.AppendFormat("ALTER TABLE [{0}] ADD ", m_sTableName);
                columns.ForEach(col =>
                {
                    // The clause shape is picked in order. A positive CharacterMaxLength gives
                    // type(length), except ntext and image, which take no length. Otherwise
                    // precision and scale are tried, and last the bare type with optional
                    // IDENTITY. For example, nvarchar length 50, not nullable, no default gives
                    // "[Name] nvarchar(50) NOT NULL" then a newline and ", ".
                    if (col.CharacterMaxLength > 0)
                    {
                        switch (col.DataType)
                        {
                            case "ntext":                                
                            case "image":
                                m_sbScript.AppendFormat("[{0}] {1} {2} {3} {4}, ", col.ColumnName, col.DataType,
                                (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                                (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                                Environment.NewLine);
                                break;
                            default:
                                m_sbScript.AppendFormat("[{0}] {1}({2}) {3} {4} {5}, ", col.ColumnName, col.DataType, col.CharacterMaxLength,
                                (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                                (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                                Environment.NewLine);
                                break;
                        }
                    }
                    else if (col.NumericPrecision > 0 && col.NumericScale > 0 && (col.DataType.ToLower().IndexOf("date") < 0) )
                    {
                        m_sbScript.AppendFormat("[{0}] {1}({2},{3}) {4} {5} {6}, ", col.ColumnName, col.DataType, 
                            col.NumericPrecision, col.NumericScale,
                            (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                            (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                            Environment.NewLine);
                    }
                    else
                    {
                        // IDENTITY is written only when seed and increment are both non-zero, e.g.
                        // seed 1, increment 1 on an int column gives "[Id] int IDENTITY(1,1) NOT
                        // NULL".
                        m_sbScript.AppendFormat("[{0}] {1} {2} {3} {4} {5}, ", col.ColumnName, col.DataType, 
                            (0 != col.SeedValue && 0 != col.IncrementValue ? "IDENTITY(" + col.SeedValue.ToString() + "," + col.IncrementValue.ToString() + ")" : string.Empty),
                            (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                            (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                            Environment.NewLine);
                    }
                });
                // Each clause ends with a newline followed by ", ", so cutting the last two
                // characters removes only the final separator and keeps that newline.
                m_sbScript.Remove(m_sbScript.Length - 2, 2);
                m_sbScript.AppendFormat("{0}", Environment.NewLine);
            }

            return m_sbScript.ToString();
        }
        /// <summary>
        /// Uses the same column clauses as AlterTableAddColumns, wrapped as CREATE TABLE [name] (
        /// ... ); and appended to the shared buffer; an empty list appends nothing.
        /// </summary>
        public string GenerateTable(List<Column> columns)
        {
            if (columns.Count > 0)
            {
                m_sbScript.AppendFormat("CREATE TABLE [{0}] (", m_sTableName);
                columns.ForEach(col =>
                {
                    if (col.CharacterMaxLength > 0)
                    {
                        switch (col.DataType)
                        {
                            case "ntext":
                            case "image":
                                m_sbScript.AppendFormat("[{0}] {1} {2} {3} {4}, ", col.ColumnName, col.DataType,
                                (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                                (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                                Environment.NewLine);
                                break;
                            default:
                                m_sbScript.AppendFormat("[{0}] {1}({2}) {3} {4} {5}, ", col.ColumnName, col.DataType, col.CharacterMaxLength,
                                (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                                (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                                Environment.NewLine);
                                break;
                        }
                    }
                    else if (col.NumericPrecision > 0 && col.NumericScale > 0 && (col.DataType.ToLower().IndexOf("date") < 0))
                    {
                        m_sbScript.AppendFormat("[{0}] {1}({2},{3}) {4} {5} {6}, ", col.ColumnName, col.DataType, 
                            col.NumericPrecision, col.NumericScale,
                            (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                            (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                            Environment.NewLine);
                    }
                    else
                    {
                        m_sbScript.AppendFormat("[{0}] {1} {2} {3} {4} {5}, ", col.ColumnName, col.DataType,
                         (0 != col.SeedValue && 0 != col.IncrementValue ? "IDENTITY(" + col.SeedValue.ToString() + "," + col.IncrementValue.ToString() + ")" : string.Empty),
                         (col.IsNullable == YesNoOptionEnum.YES ? "NULL" : "NOT NULL"),
                         (col.ColumnHasDefault ? "DEFAULT " + col.ColumnDefault : string.Empty),
                         Environment.NewLine);
                    }                    
                });
                // Drops the trailing ", " so the closing parenthesis follows the last column's
                // newline directly.
                m_sbScript.Remove(m_sbScript.Length - 2, 2);
                m_sbScript.AppendFormat(");{0}", Environment.NewLine);                
            }
            return m_sbScript.ToString();
        }

        /// <summary>
        /// Treats the whole list as one primary key: the first row supplies the constraint name,
        /// and every row's column is listed in list order.
        /// </summary>
        public string GeneratePrimaryKeys(List<Constraint> primaryKeys)
        {
            if (primaryKeys.Count > 0)
            {
                m_sbScript.AppendFormat("ALTER TABLE [{0}] ADD CONSTRAINT [{1}] PRIMARY KEY (", m_sTableName,
                    primaryKeys.FirstOrDefault().ConstraintName);
                primaryKeys.ForEach(constraint =>
                {
                    m_sbScript.AppendFormat("[{0}]", constraint.ColumnName);
                    m_sbScript.Append(",");
                });
                // Removes the comma left after the last column.
                m_sbScript.Remove(m_sbScript.Length - 1, 1);
                m_sbScript.AppendFormat(");{0}", Environment.NewLine);
            }
            return m_sbScript.ToString();
        }

        /// <summary>
        /// Writes one ALTER TABLE per distinct ConstraintName, each listing that constraint's
        /// columns in list order. For example, rows (UQ_A,x), (UQ_A,y), (UQ_B,z) give UQ_A on
        /// ([x],[y]) and UQ_B on ([z]).
        /// </summary>
        public string GenerateUniqueKeys(List<Constraint> uniqueKeys)
        {
            if (uniqueKeys.Count > 0)
            {
                foreach(string uk in  uniqueKeys.Select(u => u.ConstraintName).Distinct())
                {
                    m_sbScript.AppendFormat("ALTER TABLE [{0}] ADD CONSTRAINT [{1}] UNIQUE NONCLUSTERED (",
                        m_sTableName,uk);
                    uniqueKeys.FindAll(u => u.ConstraintName == uk).ForEach(constraint =>
                    {
                        m_sbScript.AppendFormat("[{0}]", constraint.ColumnName);
                        m_sbScript.Append(",");
                    });
                    m_sbScript.Remove(m_sbScript.Length - 1, 1);
                    m_sbScript.AppendFormat(");{0}", Environment.NewLine);
                }               
            }
            return m_sbScript.ToString();
        }
        /// <summary>
        /// Emits one CREATE [UNIQUE] [CLUSTERED] INDEX per distinct IndexName. The table name comes
        /// from the index rows rather than the constructor, and each column is followed by its
        /// SortOrder member name written verbatim.
        /// </summary>
        public string GenerateIndex(List<Index> tableIndexes)
        {
            if (tableIndexes.Count > 0)
            {
                //get the indexes unique list
                foreach (string uniqueIndexName in tableIndexes.Select(i => i.IndexName).Distinct())
                {
                    IOrderedEnumerable<Index> tableIndexColumns = tableIndexes.Where(i => i.IndexName == uniqueIndexName).OrderBy(i => i.OrdinalPosition);

                    m_sbScript.Append("CREATE ");
                    // The group can't be empty because its name was taken from the list; its
                    // lowest-OrdinalPosition row decides Unique, Clustered, the index name and the
                    // table for the whole index.
                    Index uniqueIndex = tableIndexColumns.First();
                    if (uniqueIndex.Unique)
                        m_sbScript.Append("UNIQUE ");
                    if (uniqueIndex.Clustered)
                        m_sbScript.Append("CLUSTERED ");

                    m_sbScript.AppendFormat("INDEX [{0}] ON [{1}] (", uniqueIndex.IndexName, uniqueIndex.TableName);
                    foreach (Index row in tableIndexColumns)
                    {
                        // Each column is written as "[col] Order," so a two-column index reads
                        // "([a] X,[b] Y," before the trailing comma is removed.
                        m_sbScript.AppendFormat("[{0}] {1},", row.ColumnName, row.SortOrder.ToString());
                    }
                    m_sbScript.Remove(m_sbScript.Length - 1, 1);
                    m_sbScript.AppendLine(");");
                }
            }
            return m_sbScript.ToString();
        }
        /// <summary>
        /// A positive FieldSize adds a length, e.g. nvarchar and 100 give "ALTER COLUMN [c]
        /// nvarchar(100);", while zero or less gives the bare type. The statement is returned
        /// standalone, not added to the buffer.
        /// </summary>
        public string GenerateTableAlterColumn(string ColumnName, string DataType, int FieldSize)
        {
            if (FieldSize > 0)
                return string.Format("ALTER TABLE [{0}] ALTER COLUMN [{1}] {2}({3});", m_sTableName, ColumnName, DataType, FieldSize.ToString());
            return string.Format("ALTER TABLE [{0}] ALTER COLUMN [{1}] {2};", m_sTableName, ColumnName, DataType);
        }
        /// <summary>
        /// Reads the same shared buffer the list-based generators return, so it reflects every call
        /// made so far.
        /// </summary>
        public string GeneratedScript
        {
            get
            {
                return m_sbScript.ToString();
            }
        }

        /// <summary>
        /// Builds the start of an INSERT naming every DataTable column in order, e.g. columns Id
        /// and Name give "Insert Into [T] ([Id],[Name]) Values (". It uses its own builder, not the
        /// shared buffer.
        /// </summary>
        private string GetInsertScriptPrefix(string tableName, DataTable dt)
        {
            StringBuilder sb = new StringBuilder(1000);
            sb.AppendFormat("Insert Into [{0}] (", tableName);
            for (int i = 0; i < dt.Columns.Count; i++)
            {
                // A comma follows every column except the last, so no trailing comma needs
                // removing here.
                sb.AppendFormat("[{0}]{1}", dt.Columns[i].ColumnName, (i != dt.Columns.Count - 1 ? "," : ""));
            }
            sb.AppendFormat(") Values (", tableName);
            return sb.ToString();
        }
    }
}
