/*
 * Copies table data from one local database file into another whose provider may differ, and
 * rewrites the PKVendors table from a vendor list. CopyData runs in a fixed order: an optional
 * pre-copy update on the source, schema reads for both files, opening both connections, a copy of
 * every table found in both schemas, closing them, and an optional post-copy update on the target.
 * Each table is copied inside its own target transaction. Rows are appended to the target table,
 * and columns are matched by name without regard to case. Progress goes to the log when one is
 * set.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Text;
using ZALDETIA.CommonLibrary;
using WeltaRia.Log;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
    public delegate void OnCheckNetworkIsAvailable(out bool NetworkIsAvailable);

    public class LocalCPDatabaseShared
    {
        /// <summary>
        /// Deletes every row in PKVendors, then inserts one row per list entry through a data
        /// adapter whose commands come from DBFactory.BuildCommand. It returns true on every path
        /// that completes; failures surface as exceptions.
        /// </summary>
        public static bool AddPKVendors(PKVendorList list, DbConnection pplusConn)
        {
            DataProviderType dbType = DBFactory.GetDataProviderTypeFromConnection(pplusConn);
            IDbCommand deleteCmd = DBFactory.GetCommand(dbType, "delete from PKVendors", pplusConn);
            deleteCmd.ExecuteNonQuery();
            // The always-false filter fetches only the table's schema, giving an empty table to
            // add rows to.
            string sql = "SELECT * FROM PKVendors WHERE 1=0";

            IDbCommand cmd = DBFactory.GetCommand(dbType, sql, pplusConn);
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(dbType, cmd))
            {
                DataSet oSet = new DataSet();

                DBFactory.BuildCommand(dbType, oAdapter);

                // AddWithKey also loads primary key information into the empty table while it is
                // filled.
                oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oAdapter.Fill(oSet, "PKVendors");
                for (int i = 0; i < list.Count; i++)
                {
                    DataRow row = oSet.Tables[0].NewRow();
                    PKVendor pkVendor = list[i];
                    row["ID"] = pkVendor.ID;
                    row["BackendName"] = pkVendor.BackendName;
                    // The status is stored as a 16-bit integer.
                    row["VendorStatus"] = Convert.ToInt16(pkVendor.VendorStatus);
                    // The boolean is stored as 1 or 0.
                    row["UsesClientDatabase"] = pkVendor.UsesClientDatabase ? 1 : 0;
                    oSet.Tables[0].Rows.Add(row);
                }
                // Each row added above becomes one INSERT sent through the adapter.
                oAdapter.Update(oSet, "PKVendors");
            }
            return true;
        }
    }

    public class LocalCenterpointDBCopy
    {
        #region MemberVariables

        private string m_sFileNameSource;

        private string m_sFileNameTarget;

        private DataProviderType m_eSourceType;

        private DataProviderType m_eTargetType;

        private LogUtility m_oLog;

        private string m_sDBPassword;

        #endregion

        /// <summary>
        /// The provider type of each file is derived from its file name. Only the target's password
        /// is given here; the source password is looked up through DBFactory.GetPassword wherever
        /// the source is opened.
        /// </summary>
        public LocalCenterpointDBCopy(string fileNameSource, string fileNameTarget, string logFilePath, string logFileName, string dbPassword)
        {
            m_oLog = new LogUtility(logFilePath, logFileName);
            m_sDBPassword = dbPassword;
            m_sFileNameSource = fileNameSource;
            m_sFileNameTarget = fileNameTarget;
            m_eSourceType = DBFactory.GetDataProviderType(fileNameSource);
            m_eTargetType = DBFactory.GetDataProviderType(fileNameTarget);
        }

        public void CopyData()
        {
            PerformPreCopyOperations();
            PostMessage("Start get schema for source database");
            DataTable oTableSchemaSource = DBFactory.GetSchema(m_eSourceType, DBFactory.GetConnectionString(m_eSourceType, m_sFileNameSource, DBFactory.GetPassword(m_eSourceType, m_sFileNameSource)));
            PostMessage("End get schema for source database");
            PostMessage("Start get schema for target database");
            DataTable oTableSchemaTarget = DBFactory.GetSchema(m_eTargetType, DBFactory.GetConnectionString(m_eTargetType, m_sFileNameTarget, m_sDBPassword));
            PostMessage("End get schema for target database");
            IDbConnection oSourceConnection = DBFactory.GetConnection(m_eSourceType, DBFactory.GetConnectionString(m_eSourceType, m_sFileNameSource, DBFactory.GetPassword(m_eSourceType, m_sFileNameSource)));
            IDbConnection oTargetConnection = DBFactory.GetConnection(m_eTargetType, DBFactory.GetConnectionString(m_eTargetType, m_sFileNameTarget, m_sDBPassword));
            oSourceConnection.Open();
            oTargetConnection.Open();
            CopyTableData(oSourceConnection, oTargetConnection, oTableSchemaSource, oTableSchemaTarget);
            oSourceConnection.Close();
            oTargetConnection.Close();
            PerformPostCopyOperations();
        }

        #region PreOp PostOp

        /// <summary>
        /// Only OleDb sources are touched: PasswordExpirationDate is set to null for every user in
        /// the source file itself, before the copy, so the copied user rows carry null in that
        /// column.
        /// </summary>
        private void PerformPreCopyOperations()
        {
            if (m_eSourceType == DataProviderType.OleDb)
            {
                IDbConnection oSourceConnection = DBFactory.GetConnection(m_eSourceType, DBFactory.GetConnectionString(m_eSourceType, m_sFileNameSource, DBFactory.GetPassword(m_eSourceType, m_sFileNameSource)));
                oSourceConnection.Open();
                IDbCommand oCommandPrepopulate = DBFactory.GetCommand(m_eSourceType, "update users set PasswordExpirationDate = null", oSourceConnection);
                oCommandPrepopulate.ExecuteNonQuery();
                oSourceConnection.Close();
            }
        }

        /// <summary>
        /// Only SQLCE targets are touched: after the copy, UserLastUpdated is set to null for every
        /// user in the target.
        /// </summary>
        private void PerformPostCopyOperations()
        {
            if (m_eTargetType == DataProviderType.SQLCE)
            {
                IDbConnection oTargetConnection = DBFactory.GetConnection(m_eTargetType, DBFactory.GetConnectionString(m_eTargetType, m_sFileNameTarget, m_sDBPassword));
                oTargetConnection.Open();
                IDbCommand oCommandPrepopulate = DBFactory.GetCommand(m_eTargetType, "update users set UserLastUpdated = null", oTargetConnection);
                oCommandPrepopulate.ExecuteNonQuery();
                oTargetConnection.Close();
            }
        }
        #endregion
        #region private methods
        /// <summary>
        /// Column 2 of each schema row holds the table name. A source table is copied only when the
        /// target has a table with exactly the same name, compared with case. For example, with
        /// source tables Users and Log and a target holding only Users, just Users is copied. The
        /// break stops the inner loop, so each source table is copied once.
        /// </summary>
        private void CopyTableData(IDbConnection sourceConn, IDbConnection targetConn, DataTable sourceTables, DataTable targetTables)
        {
            string tableName;
            foreach (DataRow oSourceRow in sourceTables.Rows)
            {
                tableName = oSourceRow.ItemArray[2].ToString();
                foreach (DataRow targetRow in targetTables.Rows)
                {
                    if (targetRow.ItemArray[2].ToString() == tableName)
                    {
                        PostMessage("Start - Copy Table: " + tableName);
                        CopyTableData(tableName, sourceConn, targetConn);
                        PostMessage("End - Copy Table: " + tableName);			
                        break;
                    } //end if
                }
            }
        }

        /// <summary>
        /// Existing target rows are kept, and source rows are added to them.
        /// </summary>
        private void CopyTableData(string TableName, IDbConnection sourceConn, IDbConnection targetConn)
        {
            int rowCount = 0;
            DataTable dataFromAccess;
            DataSet dataInTableIndex;
            DataRow row;
            IDbDataAdapter mySqlDataAdapter = null;
            // The target's select command is enlisted in this transaction. The adapter's update
            // runs before the commit.
            IDbTransaction myTransaction = targetConn.BeginTransaction();

            // Fills the target table's current contents and hands back the adapter through the ref
            // parameter.
            dataInTableIndex = LoadLocalTable(m_eTargetType, TableName, targetConn, ref mySqlDataAdapter, myTransaction);
            // The source query asks only for the columns the target table has.
            dataFromAccess = LoadLocalTable(m_eSourceType, TableName, sourceConn, dataInTableIndex);
            foreach (DataRow sourceRow in dataFromAccess.Rows)
            {
                row = dataInTableIndex.Tables[0].NewRow();
                rowCount++;
                foreach (DataColumn sourceColumn in dataFromAccess.Columns)
                {
                    // Names are compared in upper case, so a source "userid" fills a target
                    // "UserID"; source columns with no match are skipped.
                    foreach (DataColumn targetColumn in dataInTableIndex.Tables[0].Columns)
                    {
                        if (targetColumn.ColumnName.ToUpper() == sourceColumn.ColumnName.ToUpper())
                        {
                            row[sourceColumn.ColumnName] = sourceRow[sourceColumn.ColumnName];
                            break;
                        }
                    }
                }
                dataInTableIndex.Tables[0].Rows.Add(row);
            }
            mySqlDataAdapter.Update(dataInTableIndex);
            myTransaction.Commit();
            // The count is the number of source rows added for this table.
            PostMessage("Copied " + rowCount.ToString() + " rows");
        }

        /// <summary>
        /// Builds a query on the source that names each column of the target table in brackets.
        /// With target columns ID and Name and table Users, it runs "SELECT [ID], [Name] FROM Users
        /// " and loads the reader into a new DataTable.
        /// </summary>
        private DataTable LoadLocalTable(DataProviderType providerType, string TableName, IDbConnection oSC, DataSet AccessData)
        {
            DbDataReader oReader;
            StringBuilder sb = new StringBuilder();

            sb.Append("SELECT ");
            // The flag is false until the first column is written, and only later columns get a
            // leading comma.
            bool bFirst = false;
            foreach (DataColumn col in AccessData.Tables[0].Columns)
            {
                if (!bFirst)
                {
                    sb.Append(string.Format("[{0}]", col.ColumnName));
                    bFirst = true;
                }
                else
                {
                    sb.Append(string.Format(", [{0}]", col.ColumnName));
                }
            }

            sb.Append(string.Format(" FROM {0} ", TableName));

            DbCommand oCommand = DBFactory.GetCommand(providerType, sb.ToString(), oSC);
            oCommand.CommandType = CommandType.Text;
            oReader = oCommand.ExecuteReader();
            DataTable dt = new DataTable();
            // BeginLoadData turns off notifications, index upkeep and constraints while the reader
            // is loaded.
            dt.BeginLoadData();
            dt.Load(oReader);

            return dt;
        }

        /// <summary>
        /// Returns all current rows of the table in a new DataSet and puts the adapter that filled
        /// it into mySqlDataAdapter, for later use by Update.
        /// </summary>
        private DataSet LoadLocalTable(DataProviderType providerType, string TableName, IDbConnection pplusConn, ref IDbDataAdapter mySqlDataAdapter, IDbTransaction transaction)
        {
            string sql = "select * from " + TableName;

            IDbCommand cmd = DBFactory.GetCommand(providerType, sql, pplusConn);
            // In ADO.NET, a command on a connection with a pending transaction must be enlisted in
            // that transaction before it runs.
            cmd.Transaction = transaction;
            mySqlDataAdapter = DBFactory.GetDataAdapter(providerType, cmd);

            var builder = DBFactory.BuildCommand(providerType, mySqlDataAdapter);
            // Bracket quoting makes the generated commands quote table and column names.
            builder.QuotePrefix = "[";
            builder.QuoteSuffix = "]";
            // Add creates the columns without key information.
            mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.Add;
            var set = new DataSet();
            mySqlDataAdapter.Fill(set);
            return set;
        }

        /// <summary>
        /// Does nothing when no log utility is set.
        /// </summary>
        private void PostMessage(string Message)
        {
            if (m_oLog != null)
            {
                m_oLog.PostMessage(Message);
            }
        }

        #endregion
    }
}
