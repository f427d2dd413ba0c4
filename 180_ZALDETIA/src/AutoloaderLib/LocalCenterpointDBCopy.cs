/*
 * Copies every table that exists in both a source and a target local database, appending source
 * rows into the target and logging progress while a status dialog is updated. CopyData runs a
 * fixed sequence: a pre-copy update on the source, schema reads for both sides, one open
 * connection per side for the whole copy, a copy of each table, then a post-copy update on the
 * target. For each table found in both schemas, the target's current rows are loaded through an
 * adapter inside a transaction. Source rows are then added as new rows, with columns matched
 * case-insensitively, and the adapter's Update writes them before the commit. Columns present on
 * only one side are collected and written to the log after each table is committed.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlServerCe;
using System.Data.SqlClient;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Linq;

namespace ZALDETIA.AutoloaderLib
{
	public class LocalCenterpointDBCopy
	{
		#region Member Variables
		string m_sFileNameSource;
		string m_sFileNameTarget;

		/// <summary>
		/// Derived once from the file names in the constructor; every connection, command and
		/// adapter built later uses these provider types.
		/// </summary>
		DataProviderType m_eSourceType;
		DataProviderType m_eTargetType;

		LogUtility m_oLog;
		AutoloaderStatusThreadHelper m_oALThreadHelper;
		/// <summary>
		/// Password for the target database only; the source password is looked up through
		/// DBFactory.GetPassword each time a source connection string is built.
		/// </summary>
		string m_sDBPassword;
		#endregion

		#region Constructors
		public LocalCenterpointDBCopy(string fileNameSource, string fileNameTarget, LogUtility log, AutoloaderStatusThreadHelper ALThreadHelper, string dbPassword)
		{
			m_oLog = log;
            m_sDBPassword = dbPassword;
			m_oALThreadHelper = ALThreadHelper;

			m_sFileNameSource = fileNameSource;
			m_sFileNameTarget = fileNameTarget;

			m_eSourceType = DBFactory.GetDataProviderType(fileNameSource);
			m_eTargetType = DBFactory.GetDataProviderType(fileNameTarget);
		}
		#endregion

		#region Public Methods
		public void CopyData()
        {
            // Runs first, so for a SQL CE source the users table is already altered by the time
            // its schema and rows are read.
            PerformPreCopyOperations();

            PostMessage("Start get schema for source database", "LocalCenterpointDBCopy.CopyData");
            // These schema tables decide which tables get copied; CopyTableData pairs their rows
            // by table name.
            var sourceSchema = DBFactory.GetSchema(m_eSourceType, DBFactory.GetConnectionString(m_eSourceType, m_sFileNameSource, DBFactory.GetPassword(m_eSourceType, m_sFileNameSource)));
            PostMessage("End get schema for source database", "LocalCenterpointDBCopy.CopyData");

            PostMessage("Start get schema for target database", "LocalCenterpointDBCopy.CopyData");
            var targetSchema = DBFactory.GetSchema(m_eTargetType, DBFactory.GetConnectionString(m_eTargetType, m_sFileNameTarget, m_sDBPassword));
            PostMessage("End get schema for target database", "LocalCenterpointDBCopy.CopyData");

            //Connect to both sides
            var sourceConn = DBFactory.GetConnection(m_eSourceType, DBFactory.GetConnectionString(m_eSourceType, m_sFileNameSource, DBFactory.GetPassword(m_eSourceType, m_sFileNameSource)));
            var targetConn = DBFactory.GetConnection(m_eTargetType, DBFactory.GetConnectionString(m_eTargetType, m_sFileNameTarget, m_sDBPassword));

            // Both connections stay open across all tables and are reused by every table copy;
            // each table starts its own transaction on the target connection.
            sourceConn.Open();
            targetConn.Open();

            CopyTableData(sourceConn, targetConn, sourceSchema, targetSchema);            

            sourceConn.Close();
            targetConn.Close();

            // Runs after both copy connections are closed and opens its own target connection.
            PerformPostCopyOperations();
        }

        /// <summary>
        /// Only a SQL CE source is touched. PasswordExpirationDate is cleared for every users row
        /// in the source database itself before anything is read. Other source providers skip this
        /// step.
        /// </summary>
        private void PerformPreCopyOperations()
        {
            if (m_eSourceType == DataProviderType.SQLCE)
            {
                var conn = DBFactory.GetConnection(m_eSourceType, DBFactory.GetConnectionString(m_eSourceType, m_sFileNameSource, DBFactory.GetPassword(m_eSourceType, m_sFileNameSource)));
                conn.Open();

                var cmd = DBFactory.GetCommand(m_eSourceType, "update users set PasswordExpirationDate = null", conn);
                cmd.ExecuteNonQuery();

                conn.Close();
            }
        }

        /// <summary>
        /// Clears UserLastUpdated on every users row of a SQL CE target after all tables are
        /// copied, so the copied values of that column do not remain; other target providers skip
        /// this step.
        /// </summary>
        private void PerformPostCopyOperations()
        {
            if (m_eTargetType == DataProviderType.SQLCE)
            {
                var conn = DBFactory.GetConnection(m_eTargetType, DBFactory.GetConnectionString(m_eTargetType, m_sFileNameTarget, m_sDBPassword));
                conn.Open();

                var cmd = DBFactory.GetCommand(m_eTargetType, "update users set UserLastUpdated = null", conn);
                cmd.ExecuteNonQuery();

                conn.Close();
            }
        }

		#endregion

		#region Private Methods
		/// <summary>
		/// Walks the source schema rows in order and searches the target schema rows for one whose
		/// third column (index 2) holds the same table name, compared exactly, case included. Only
		/// tables found on both sides are copied, and the first target match ends the search. The
		/// counter advances for every source table, matched or not: with 5 source tables where only
		/// the 1st and 4th exist in the target, the dialog shows 1 of 5 and then 4 of 5.
		/// </summary>
		private void CopyTableData(IDbConnection sourceConn, IDbConnection targetConn, DataTable sourceTables, DataTable targetTables)
		{
            string TableName;
            int iTotalTables = sourceTables.Rows.Count;
            int iCurrentTable = 1;

			foreach (DataRow dr in sourceTables.Rows)
			{
                TableName = dr.ItemArray[2].ToString();
                foreach (DataRow dr2 in targetTables.Rows)
                {
                    if (dr2.ItemArray[2].ToString() == TableName)
                    {
						// Status is sent before the table copy starts. When the dialog is missing,
						// not yet created or canceled, the call does nothing and the copy still
						// continues.
						RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateStatus,
                            string.Format(ZALDETIA.AutoloaderLib.Resources.Strings.ConvertingTable, iCurrentTable.ToString(), iTotalTables.ToString()));

                        PostMessage("Start - Copy Table: " + TableName, "LocalCenterpointDBCopy.CopyTableData");
                        CopyTableData(TableName, sourceConn, targetConn);                        
                        PostMessage("End - Copy Table: " + TableName, "LocalCenterpointDBCopy.CopyTableData");
                        break;
                    }
                }
                iCurrentTable++;
			}
		}

		/// <summary>
		/// Appends every source row of one table to the target and writes them in a single target
		/// transaction. The adapter is filled with the target's existing rows, and new rows are
		/// added beside them. Because filled rows are unchanged, Update sends only the added rows,
		/// so existing target rows are kept and never merged with source rows. If the database
		/// rejects a row, for example on a duplicate key, Update throws and Commit is not reached.
		/// </summary>
		private void CopyTableData(string TableName, IDbConnection sourceConn, IDbConnection targetConn)
		{
            int NumRows = 0;

            DataTable sourceTable;
            DataSet targetTable;
            DataRow NewRow;
            IDbDataAdapter pplusDA = null;
            // The transaction is begun before the target load because the target select command is
            // enlisted in it. That command's adapter, handed back through pplusDA, later runs
            // Update inside the same transaction.
            IDbTransaction transaction = targetConn.BeginTransaction();

            //Load the data in the pplus database.            
            targetTable = LoadLocalTable(m_eTargetType, TableName, targetConn, ref pplusDA, transaction);
            //Load the data in the this database where we are copying from
            sourceTable = LoadLocalTable(m_eSourceType, TableName, sourceConn, GetTableSchemaInfoformation(m_eSourceType, TableName, sourceConn));

            // Names of columns found on only one side, each kept once and logged after the commit.
            List<string> ExtraColumnsInSource = new List<string>();
            List<string> ExtraColumnsInTarget = new List<string>();

            // For each row in the reporting data
            foreach (DataRow ReportingRow in sourceTable.Rows)
            {
                // Create a new row for the ppluses data
                NewRow = targetTable.Tables[0].NewRow();
                NumRows++;

                // Loop thru all of the columns and compare the column names
                foreach (DataColumn RptColumn in sourceTable.Columns)
                {
                    bool bFound = false;
                    // Names are compared upper-cased, so Id and ID match, and the value is stored
                    // under the source column's name. A source column with no target match is left
                    // out of the row and recorded instead.
                    foreach (DataColumn PPColumm in targetTable.Tables[0].Columns)
                    {
                        if (PPColumm.ColumnName.ToUpper() == RptColumn.ColumnName.ToUpper())
                        {
                            NewRow[RptColumn.ColumnName] = ReportingRow[RptColumn.ColumnName];
                            bFound = true;
                            break;
                        }
                    }

                    if (bFound == false)
                    {
                        if (!ExtraColumnsInSource.Contains(RptColumn.ColumnName))
                        {
                            ExtraColumnsInSource.Add(RptColumn.ColumnName);
                        }
                    }
                }

                // This reverse pass finds target columns that have no source column; those fields
                // keep the new row's defaults. Both passes repeat for every row but add each name
                // only once. With zero source rows neither pass runs, so no column differences are
                // reported.
                foreach (DataColumn PPColumm in targetTable.Tables[0].Columns)
                {
                    bool bFound = false;
                    foreach (DataColumn RptColumn in sourceTable.Columns)
                    {
                        if (PPColumm.ColumnName.ToUpper() == RptColumn.ColumnName.ToUpper())
                        {
                            bFound = true;
                            break;
                        }
                    }

                    if (bFound == false)
                    {
                        if (!ExtraColumnsInTarget.Contains(PPColumm.ColumnName))
                        {
                            ExtraColumnsInTarget.Add(PPColumm.ColumnName);
                        }
                    }
                }
                
                targetTable.Tables[0].Rows.Add(NewRow);
            }

            // Update inserts the rows added above through the builder attached in the target
            // LoadLocalTable, and Commit follows only if Update returns normally. With zero source
            // rows there is nothing to send, and the transaction still commits.
            pplusDA.Update(targetTable);
            transaction.Commit();

            PostMessage("Copied " + NumRows + " rows", "LocalCenterpointDBCopy.CopyTableData");

            // ExtraColumnsInTarget holds target-only columns, so it is reported as missing from
            // the source; the source-only list below is reported as missing from the target. Names
            // are joined with spaces: columns A and B give "(A B )".
            if (ExtraColumnsInTarget.Count > 0)
            {
                StringBuilder sb = new StringBuilder();

                foreach (string Column in ExtraColumnsInTarget)
                {
                    sb.Append(Column);
                    sb.Append(" ");
                }
                
                PostMessage("The following columns in the source table are missing (" + sb.ToString() + ")", "LocalCenterpointDBCopy.CopyTableData");
            }

            if (ExtraColumnsInSource.Count > 0)
            {
                StringBuilder sb = new StringBuilder();

                foreach (string Column in ExtraColumnsInSource)
                {
                    sb.Append(Column);
                    sb.Append(" ");
                }

                PostMessage("The following columns in the target table are missing (" + sb.ToString() + ")", "LocalCenterpointDBCopy.CopyTableData");
            }
		}

		/// <summary>
		/// Reads the full source table, but only the columns listed in the schema-only DataSet,
		/// each wrapped in brackets. For columns Id and Name of table users the text is "SELECT
		/// [Id], [Name] FROM users ". bFirst stays false until the first column is written, so only
		/// later columns get a leading comma. The reader is loaded straight into a new DataTable.
		/// </summary>
		private DataTable LoadLocalTable(DataProviderType providerType, string TableName, IDbConnection oSC, DataSet AccessData)
		{
            StringBuilder sb = new StringBuilder();

            sb.Append("SELECT ");

            bool bFirst = false;

            foreach (DataColumn Column in AccessData.Tables[0].Columns)
            {
                if (!bFirst)
                {
                    sb.Append(string.Format("[{0}]", Column.ColumnName));
                    bFirst = true;
                }
                else
                {
                    sb.Append(string.Format(", [{0}]", Column.ColumnName));
                }
            }

            sb.Append(string.Format(" FROM {0} ", TableName));

            DbCommand cmd = DBFactory.GetCommand(providerType, sb.ToString(), oSC);
            cmd.CommandType = CommandType.Text;

            DbDataReader dr = cmd.ExecuteReader();            

            DataTable oTable = new DataTable();
            oTable.BeginLoadData();
            oTable.Load(dr);

            return oTable;
		}

		/// <summary>
		/// The where 1=0 filter makes Fill return no rows while still giving a first table that
		/// carries the source's column names and types.
		/// </summary>
		private DataSet GetTableSchemaInfoformation(DataProviderType providerType, string TableName, IDbConnection oSC)
		{
            string sSql = "select * from " + TableName + " where 1=0";

			IDbCommand cmd = DBFactory.GetCommand(providerType, sSql, oSC);
            DataSet ds;
			IDbDataAdapter da = DBFactory.GetDataAdapter(providerType, cmd);
            ds = new DataSet();            
            da.Fill(ds);
            
			return ds;
		}

        /// <summary>
        /// Loads all current rows of a target table through an adapter whose select command is
        /// enlisted in the caller's transaction, and returns that adapter through the ref parameter
        /// for the later Update. The builder from DBFactory.BuildCommand gets bracket quoting, so
        /// the names in its generated commands are quoted. MissingSchemaAction.Add lets Fill create
        /// the columns without loading primary key information.
        /// </summary>
        private DataSet LoadLocalTable(DataProviderType providerType, string TableName, IDbConnection pplusConn, ref IDbDataAdapter mySqlDataAdapter, IDbTransaction transaction)
        {
            DataSet pplusData;

            string sSql = "select * from " + TableName;

			IDbCommand cmd = DBFactory.GetCommand(providerType, sSql, pplusConn);
			cmd.Transaction = transaction;

            mySqlDataAdapter = DBFactory.GetDataAdapter(providerType, cmd);

			var cb = DBFactory.BuildCommand(providerType, mySqlDataAdapter);
			cb.QuotePrefix = "[";
			cb.QuoteSuffix = "]";

			mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.Add;
            pplusData = new DataSet();
            mySqlDataAdapter.Fill(pplusData);

            return pplusData;
        }

		/// <summary>
		/// Calls the dialog's Invoke with option as the delegate's only argument and returns its
		/// result. This happens only when the dialog exists, its UI has been created and it is not
		/// canceled; otherwise null is returned and the delegate is not called.
		/// </summary>
		private object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, object option)
		{
			if ((threadedDialog != null) && (threadedDialog.UICreated) && (threadedDialog.Canceled == false))
			{
				object[] pList = { option };
				return (threadedDialog.Invoke(inputDelegate, pList));
			}
			else
			{
				return null;
			}
		}

		/// <summary>
		/// Logging is optional: with no LogUtility every message is dropped.
		/// </summary>
		private void PostMessage(string Message, string Source)
		{
			if (m_oLog != null)
				m_oLog.PostMessage(Message, Source);
		}
		#endregion
	}
}
