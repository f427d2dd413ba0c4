/*
 * Applies numbered schema updates to a database file, then records the next version to apply in
 * its DatabaseVersion table, or runs row-update XML files on a connection and transaction supplied
 * by the caller. The schema path picks an updater from the provider type found for the location.
 * It checks and applies each version in turn, then reopens the database through the private data
 * access methods to store the new version. The fields carry the location, provider type and
 * connection between RunProcess and those helpers.
 */
using ZALDETIA.AutoloaderLib;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace ZALDETIA.Autoloader
{
    public class PostProcess : WeltaRia.IAutoloaderProcess
    {
        /// <summary>
        /// Set by the schema RunProcess; OpenConnection refuses to run while it is still empty.
        /// </summary>
        private string m_sDatabaseLocation;
        private DbConnection m_oConnection;
        /// <summary>
        /// Attached to the select command in CreateDataAdapter; the constructor sets it to null.
        /// </summary>
        private DbTransaction m_oTransaction;
        private DataProviderType m_eProviderType;

        public PostProcess()
        {
            m_sDatabaseLocation = "";
            m_oTransaction = null;
        }

        /// <summary>
        /// Same as the full overload, with a null password.
        /// </summary>
        public bool RunProcess(string databaseLocation, string sRowsUpdaterXmlFile, string sSchemaUpdaterXmlFile, int FirstVersionToApply, int LastVersionToApply, int SetNumber, ApplyingDBSchemaUpdateCallback ApplyingDBSchemaUpdateCallback)
        {
            return RunProcess(databaseLocation, sRowsUpdaterXmlFile, sSchemaUpdaterXmlFile, FirstVersionToApply, LastVersionToApply, SetNumber, ApplyingDBSchemaUpdateCallback, null);
        }

        /// <summary>
        /// Returns false without doing anything when the provider type is neither OleDb nor SQLCE.
        /// </summary>
        public bool RunProcess(string databaseLocation, string sRowsUpdaterXmlFile, string sSchemaUpdaterXmlFile, int FirstVersionToApply, int LastVersionToApply, int SetNumber, ApplyingDBSchemaUpdateCallback ApplyingDBSchemaUpdateCallback, string Password)
        {
            bool bRetVal = false;
            m_sDatabaseLocation = databaseLocation;
            m_eProviderType = DBFactory.GetDataProviderType(m_sDatabaseLocation);

            IDBSchemaUpdater oDBSchemaUpdater = null;
            // Only OleDb and SQLCE sources have a schema updater; any other provider type applies
            // nothing and returns false.
            switch (m_eProviderType)
            {
                case ZALDETIA.AutoloaderLib.DataProviderType.OleDb:
                    oDBSchemaUpdater = new DBSchemaUpdaterOleDb();
                    break;
                case ZALDETIA.AutoloaderLib.DataProviderType.SQLCE:
                    oDBSchemaUpdater = new DBSchemaUpdaterSqlCE();
                    break;
            }
            if (oDBSchemaUpdater != null)
            {
                oDBSchemaUpdater.DatabaseLocation = databaseLocation;
                oDBSchemaUpdater.XMLSource = sSchemaUpdaterXmlFile;
                try
                {
                    // Range is inclusive: First=3, Last=5 applies 3, 4 and 5. If First is greater
                    // than Last the body never runs, bRetVal stays false and the version table is
                    // not touched.
                    for (int iVer = FirstVersionToApply; iVer <= LastVersionToApply; iVer++)
                    {
                        if (ApplyingDBSchemaUpdateCallback != null)
                        {
                            // Called before each version so the caller can report which set and
                            // version is being applied.
                            ApplyingDBSchemaUpdateCallback(SetNumber, iVer);
                        }
                        string sErrPart = string.Empty;
                        // A version is only applied after the XML is confirmed to contain it for
                        // this set.
                        bRetVal = DBSchemaUpdaterStatic.FindDatabaseVersion(sSchemaUpdaterXmlFile, iVer, SetNumber);
                        if (bRetVal)
                        {
                            bRetVal = oDBSchemaUpdater.UpdateDatabaseSchema(iVer, SetNumber, Password);
                            if (bRetVal == false)
                            {
                                sErrPart = "Failed to apply schema update " + SetNumber + "-" + iVer;
                            }
                        }
                        else
                        {
                            sErrPart = "Failed to find schema update " + SetNumber + "-" + iVer;
                        }
                        // The first missing or failed version throws, so later versions are not
                        // attempted and the version table is not updated.
                        if (bRetVal == false)
                        {
                            CloseConnection();
                            throw new ZALDETIA.AutoloaderException.SolvaLin(sErrPart, "PostProcess.RunProcess");
                        }
                    }
                    if (bRetVal)
                    {
                        // The connection is opened only after every version has been applied, to
                        // write the version record.
                        OpenConnection();

                        DbDataAdapter a = CreateDataAdapter("DatabaseVersion");
                        DataSet oDS = new DataSet();
                        a.Fill(oDS, "DatabaseVersion");
                        DataTable db = oDS.Tables[0];
                        // Without a SetNumber column every row counts as set 0, so set 0 matches
                        // the first row.
                        bool hasSetNumber = db.Columns.Contains("SetNumber");
                        DataRow adr = null;
                        foreach(DataRow lcl in db.Rows)
                        {
                            int x=0;
                            // A null or DBNull SetNumber is also treated as set 0.
                            if (hasSetNumber && lcl["SetNumber"] != null && lcl["SetNumber"] != DBNull.Value)
                            {
                                x = Convert.ToInt32(lcl["SetNumber"]);
                            }
                            if (x == SetNumber)
                            {
                                adr = lcl;
                                break;
                            }
                        }
                        // With no row for this set, a new row is added, so Update inserts instead
                        // of modifying.
                        if (adr == null)
                        {
                            adr = db.NewRow();
                            db.Rows.Add(adr);
                        }
                        if (hasSetNumber)
                        {
                            adr["SetNumber"] = SetNumber;

                        }
                        // Stores the next version to apply: after applying 3 to 5 this writes 6.
                        adr["CurrentVersion"] = LastVersionToApply + 1;
                        a.Update(oDS, "DatabaseVersion");
                        CloseConnection();
                    }
                }
                finally
                {
                    // Closes the connection on both success and exception; CloseConnection acts
                    // only when the connection is open.
                    CloseConnection();
                }
            }
            return bRetVal;
        }

        /// <summary>
        /// Runs UpdateDatabaseRows2 for each XML path on the caller's connection and transaction,
        /// and neither commits nor rolls back. Without a connection or transaction it returns false
        /// at once. An empty list returns true, and the first failing file throws, so later files
        /// are skipped.
        /// </summary>
        public bool RunProcess(IDbConnection oConnection, IDbTransaction oTransaction, ArrayList alRowsUpdaterXmls, bool SQLite, string rootDirectory, string databaseLocation)
        {
            bool bRetVal = true;

            if (oConnection == null || oTransaction == null)
            {
                return false;
            }

            foreach (string sXmlFile in alRowsUpdaterXmls)
            {
                bRetVal &= DBRowsUpdater.UpdateDatabaseRows2(oConnection, oTransaction, rootDirectory, databaseLocation, sXmlFile);
                if (!bRetVal)
                {
                    throw new ZALDETIA.AutoloaderException.SolvaLin("Fatal Database error!", "PostProcess.RunProcess");
                }
            }
            return bRetVal;

        }

        /// <summary>
        /// Works like the ArrayList overload, except that it calls UpdateDatabaseRows, which takes
        /// the XML path before the root directory and location.
        /// </summary>
        public bool RunProcess(IDbConnection oConnection, IDbTransaction oTransaction, List<string> UpdateXML, bool SQLite, string rootDirectory, string databaseLocation)
        {
            bool bRetVal = true;

            if (oConnection == null || oTransaction == null)
            {
                return false;
            }

            foreach (string sXmlFile in UpdateXML)
            {
                bRetVal &= DBRowsUpdater.UpdateDatabaseRows(oConnection, oTransaction, sXmlFile, rootDirectory, databaseLocation);
                if (!bRetVal)
                {
                    throw new ZALDETIA.AutoloaderException.SolvaLin("Fatal Database error!", "PostProcess.RunProcess");
                }
            }
            return bRetVal;

        }
        #region data access methods
		/// <summary>
		/// The connection string comes from the provider type, the location and the password
		/// DBFactory gives for that location.
		/// </summary>
		private void OpenConnection()
		{
            if (m_sDatabaseLocation != "")
            {
                m_oConnection = ZALDETIA.AutoloaderLib.DBFactory.GetConnection(m_eProviderType, ZALDETIA.AutoloaderLib.DBFactory.GetConnectionString(m_eProviderType, m_sDatabaseLocation, ZALDETIA.AutoloaderLib.DBFactory.GetPassword(m_eProviderType, m_sDatabaseLocation)));
                m_oConnection.Open();
            }
			else
			{
				string sErrText   = "Empty connection string.";
				string sErrSource = "PostProcess-OpenConnection" ;
				throw new ZALDETIA.AutoloaderException.SolvaLin(sErrText, sErrSource);
			}
        }

		/// <summary>
		/// Closes only an open connection, so it can be called before any open or more than once.
		/// </summary>
		private void CloseConnection()
		{
			if (m_oConnection != null)
			{
				if (m_oConnection.State == ConnectionState.Open)
				{
					m_oConnection.Close();
				}
			}
        }

        /// <summary>
        /// Fill with AddWithKey loads the key information along with the rows, and BuildCommand is
        /// run on the adapter, which RunProcess then uses for Update.
        /// </summary>
        private DbDataAdapter CreateDataAdapter(string sTable)
        {
            string strCommandText = "";

            strCommandText = "Select * from " + sTable;

            DbCommand oCommand = ZALDETIA.AutoloaderLib.DBFactory.GetCommand(m_eProviderType, strCommandText, m_oConnection);
            oCommand.CommandType = CommandType.Text;
            oCommand.Transaction = m_oTransaction;
            DbDataAdapter dataAdapter = ZALDETIA.AutoloaderLib.DBFactory.GetDataAdapter(m_eProviderType, oCommand);
            ZALDETIA.AutoloaderLib.DBFactory.BuildCommand(m_eProviderType, dataAdapter);
            dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            return dataAdapter;
        }
        #endregion
    }
}
