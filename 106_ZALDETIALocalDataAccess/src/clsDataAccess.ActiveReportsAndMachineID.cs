/*
 * Lists reports, reads configurator version keys, tracks each user's last server login, and holds
 * per-quote background-queue and dirty flags. It also stores an encrypted server timestamp, keeps
 * the MID in the MachineID table next to a marker file, and saves dealer-vendor credentials per
 * user. Most public members take m_oLockObject, so calls on one instance run one at a time; each
 * opens its own connection and closes it before returning. Report rows come from a connection
 * built from ReportConnectionString with m_eDataProvider, while the other tables go through
 * GetDBConnection and m_eCenterpointDBType. GetMID and SetMID share the rule that the stored MID
 * has a matching ".donotcopy" file in m_sDataBasePath.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Text;
using System.IO;
using System.Globalization;

using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.DealerVendor;
using NameValue = ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.LocalDataAccess {
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess {

		/// <summary>
		/// Removes the ClientsToReports links for one client, or the whole table when ClientID is
		/// Guid.Empty. It runs on the connection the caller passes and takes no lock of its own.
		/// </summary>
		private void DeleteAllClientsToReports(System.Data.Common.DbConnection pplusConn, System.Guid ClientID) {
			string sSQL;
			if (ClientID != System.Guid.Empty) {
				// GetGuidSyntax is given the database type so the GUID literal is written in the
				// form that provider accepts.
				sSQL = "delete from ClientsToReports where clientid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
			} else {
				sSQL = "delete from ClientsToReports";
			}
			DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn).ExecuteNonQuery();
		}
        /// <summary>
        /// Reports come from the Reports table ordered by name, and rows that fail ValidateSecurity
        /// are dropped. When FilterByClient is set and the user is not counted as a manufacturer, a
        /// report the ActiveReport constructor flags as special is kept only if ClientsToReports
        /// links it to a client in ClientIDs. Non-special reports are always kept. Example: report
        /// R is linked to clients A and B, and ClientIDs is [B], so R is kept; with ClientIDs null
        /// or [C], R is left out.
        /// </summary>
        public ActiveReportList GetAllActiveReports(List<Guid> ClientIDs, bool FilterByClient, bool ManufacturerSeesAllReports, List<ReportQuoteNum> reportTypes) {
            // Held for the whole read, so no other locked member of this instance runs between the
            // two queries.
            lock (m_oLockObject) {
                bool UserIsAManufacturer = false;

                ActiveReportList objList = new ActiveReportList();
                ActiveReport objActiveReport;
                // ClientsToReports is read through GetDBConnection, and Reports through a second
                // connection built from ReportConnectionString; the two tables may live in
                // different databases.
                using (DbConnection ReportConn = GetDBConnection())
                using (System.Data.Common.DbConnection PPlusConn = DBFactory.GetConnection(m_eDataProvider, ReportConnectionString))
                using (System.Data.Common.DbCommand pplusSelectCommand = ReportConn.CreateCommand())
                using (System.Data.Common.DbCommand pplusSelectCommand2 = PPlusConn.CreateCommand()) {

                    // Only PPlusConn is opened here. ReportConn is used without Open, so it
                    // depends on GetDBConnection returning a connection that is already open.
                    PPlusConn.Open();
                    // Because of the && short-circuit, UserIsManufacturer is only queried when
                    // ManufacturerSeesAllReports is true; otherwise the client filter applies to
                    // everyone.
                    UserIsAManufacturer = ManufacturerSeesAllReports && UserIsManufacturer(gUserID);

                    NameValue.GuidGuidList ClientIDsOnReports = new NameValue.GuidGuidList();
                    System.Collections.ArrayList ReportIDs = new System.Collections.ArrayList();
                    pplusSelectCommand.CommandText = "SELECT ReportID, ClientID FROM ClientsToReports";
                    pplusSelectCommand.CommandType = System.Data.CommandType.Text;

                    using (System.Data.Common.DbDataReader clientsToReportsReader = pplusSelectCommand.ExecuteReader()) {
                        while (clientsToReportsReader.Read()) {
                            NameValue.GuidGuid entry = new NameValue.GuidGuid();
                            // Guid1 holds the report ID and Guid2 the client ID. All pairs are
                            // loaded up front, so the per-report check later needs no extra query.
                            entry.Guid1 = DBFactory.GetGUID(m_eDataProvider, clientsToReportsReader["ReportID"]);
                            entry.Guid2 = DBFactory.GetGUID(m_eDataProvider, clientsToReportsReader["ClientID"]);
                            ClientIDsOnReports.Add(entry);
                            ReportIDs.Add(entry.Guid1.ToString().Trim());
                        }
                    }


                    // The trailing space matters because each condition and the final "order by
                    // Name" are appended straight after. For [SingleQuote] the text becomes
                    // "select * from Reports  WHERE  ((MultipleQuoteReport = 0) OR
                    // (MultipleQuoteReport is NULL)) order by Name".
                    String buildSQLSelect = "select * from Reports ";
                    // Each requested type appends a condition joined with AND, so asking for both
                    // SingleQuote and the multiple-quote type produces contradictory conditions and no
                    // rows. A null or empty list means no filter.
                    if (reportTypes != null && reportTypes.Count > 0) {
                        bool foundFirst = false;
                        foreach (ReportQuoteNum reportType in reportTypes) {
                            if (!foundFirst) {
                                buildSQLSelect += " WHERE ";
                                foundFirst = true;
                            }
                            else {
                                buildSQLSelect += " AND ";
                            }

                            // Any value other than SingleQuote selects multiple-quote reports. A
                            // NULL MultipleQuoteReport counts as single-quote.
                            if (reportType == ReportQuoteNum.SingleQuote) {
                                buildSQLSelect += " ((MultipleQuoteReport = 0) OR (MultipleQuoteReport is NULL)) ";
                            }
                            else {
                                buildSQLSelect += " MultipleQuoteReport = 1 ";
                            }
                        }
                    }
                    buildSQLSelect += "order by Name";

                    pplusSelectCommand2.CommandText = buildSQLSelect;

                    pplusSelectCommand2.CommandType = System.Data.CommandType.Text;
                    using (System.Data.Common.DbDataReader myReader = pplusSelectCommand2.ExecuteReader()) {
                        while (myReader.Read()) {
                            //  Check reports security
                            if (ValidateSecurity(myReader)) {
                                bool IsASpecialReport;
                                // The constructor reads the current row and reports through
                                // IsASpecialReport whether the report is subject to the client
                                // link check.
                                objActiveReport = new ActiveReport(myReader, out IsASpecialReport);

                                // This branch is skipped when client filtering is off or the
                                // manufacturer override is active; the else branch then adds every
                                // report that passed security.
                                if (FilterByClient && !UserIsAManufacturer) {
                                    if (IsASpecialReport) {
                                        foreach (NameValue.GuidGuid entry in ClientIDsOnReports) {
                                            // The report ID is matched as an exact string against
                                            // Guid.ToString(), which gives the lowercase
                                            // hyphenated form. The break stops after the first
                                            // match, so a report linked to several listed clients
                                            // is added once.
                                            if (entry.Guid1.ToString() == objActiveReport.ID && ClientIDs != null && ClientIDs.Contains(entry.Guid2)) {
                                                objList.Add(objActiveReport);
                                                break;
                                            }
                                        }
                                    } else {
                                        objList.Add(objActiveReport);
                                    }
                                } else {
                                    objList.Add(objActiveReport);
                                }
                            }
                        }
                        // Returning inside the using blocks disposes the reader, both commands and
                        // both connections before the lock is released.
                        return objList;
                    }
                }
            }
        }

        /// <summary>
        /// Looks up one report by exact name and returns null when none matches; with duplicate
        /// names only the first row returned is used. Unlike GetAllActiveReports, it applies
        /// neither the security check nor the client filter.
        /// </summary>
        public ActiveReport GetActiveReport(string ReportName) {
            lock (m_oLockObject) {
                ActiveReport objActiveReport = null;

                using (System.Data.Common.DbConnection dbConnection = DBFactory.GetConnection(m_eDataProvider, ReportConnectionString)) {
                    using (System.Data.Common.DbCommand pplusSelectCommand = dbConnection.CreateCommand()) {
                        dbConnection.Open();
                        // The name goes through MakeSQLStatementSafeQuotesAllowed before being
                        // placed between single quotes in the SQL text.
                        pplusSelectCommand.CommandText = "SELECT * FROM Reports R WHERE R.Name = '" + ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(ReportName) + "'";
                        pplusSelectCommand.CommandType = System.Data.CommandType.Text;
                        using (System.Data.Common.DbDataReader myReader = pplusSelectCommand.ExecuteReader()) {
                            if (myReader.Read()) {
                                bool IsASpecialReport;
                                objActiveReport = new ActiveReport(myReader, out IsASpecialReport);
                            }
                        }
                    }
                }

                return objActiveReport;
            }
        }

        /// <summary>
        /// An empty, blank or unreadable Security column means no restriction and returns true. A
        /// non-empty value is checked against the user's security XML, and any exception from that
        /// check returns false. Example: Security of "   " trims to empty, so the result is true.
        /// </summary>
        private bool ValidateSecurity(System.Data.Common.DbDataReader myReader) {
            bool retVal = true;
            string userSecurity = "";

            // The reader's indexer throws when the row has no Security column; the empty catch
            // turns that into "no restriction".
            try {
                if (myReader["Security"] != null && myReader["Security"].ToString().Trim().Length > 0) {
                    userSecurity = myReader["Security"].ToString().Trim();
                }
            } catch {
            }

            if (userSecurity.Length > 0) {
                try {
                    retVal = ZALDETIA.User.UserSecurityParser.ValidateSecurity(GetUserSecurityXmlDocument(), userSecurity, true);
                } catch {
                    retVal = false;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Returns the VersionID whose PKVersion matches and whose configurator has the given type,
        /// or Guid.Empty when nothing matches.
        /// </summary>
        public System.Guid GetVersionID(int PKVersion, ZALDETIA.CommonLibrary.ConfiguratorTypes type) {
            lock (m_oLockObject) {
                System.Guid retVal = System.Guid.Empty;
                string strSQL;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                // The enum is written as its integer value, which is how configuratortype is
                // compared in the database.
                strSQL = "Select VersionID from versions inner join configurators on configurators.configuratorid = versions.configuratorid where PKVersion = " + PKVersion.ToString() +
                    " and configurators.configuratortype = " + Convert.ToInt32(type).ToString();
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Conn);
                objCommand.CommandType = System.Data.CommandType.Text;
                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                if (objReader.Read()) {
                    // Only the first row is used, and GetGuid requires the column to come back as
                    // a GUID.
                    retVal = objReader.GetGuid(0);
                }

                objReader.Close();

                CloseDBConnection(Conn);
                return retVal;
            }
        }

        /// <summary>
        /// Same lookup as GetVersionID but without the configurator-type filter, so any
        /// configurator's version with this PKVersion can match.
        /// </summary>
        public System.Guid GetConfiguratorVersionID(int PKVersion) {
            lock (m_oLockObject) {
                System.Guid retVal = System.Guid.Empty;
                string strSQL;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                strSQL = "Select VersionID from versions where PKVersion = " + PKVersion.ToString();
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Conn);
                objCommand.CommandType = System.Data.CommandType.Text;
                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                if (objReader.Read()) {
                    retVal = objReader.GetGuid(0);
                }

                objReader.Close();

                CloseDBConnection(Conn);
                return retVal;
            }
        }


        /// <summary>
        /// Reverse lookup from a VersionID to its PKVersion and configurator type. When no row
        /// matches, both the return value and ConfiguratorType are -1. The VersionID is passed as a
        /// parameter rather than built into the SQL text.
        /// </summary>
        public int GetConfiguratorPKVersion(System.Guid VersionID, out int ConfiguratorType) {
            lock (m_oLockObject) {
                int retVal = -1;
                string sqlText;

                // Set before any query so that a missing row leaves the out value at -1, matching
                // the return value.
                ConfiguratorType = -1;

                using (System.Data.Common.DbConnection Conn = GetDBConnection()) {
                    sqlText = "SELECT A.PKVersion, B.ConfiguratorType";
                    sqlText += " FROM Versions AS A";
                    sqlText += " INNER JOIN Configurators AS B ON B.ConfiguratorID = A.ConfiguratorID";
                    sqlText += " WHERE VersionID = @VersionID";

                    using (System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn)) {
                        objCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@VersionID", VersionID));
                        System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                        if (objReader.Read()) {
                            retVal = objReader.GetInt32(0);
                            ConfiguratorType = objReader.GetInt32(1);
                        }
                        objReader.Close();
                    }

                    CloseDBConnection(Conn);
                }

                return retVal;
            }
        }


        /// <summary>
        /// Unlike the other lookups, this one defaults to 1, not -1, when no version row exists.
        /// Because of the while loop, the last row read wins if several share the PKVersion.
        /// </summary>
        public int GetConfiguratorVersion(int PKVersion) {
            lock (m_oLockObject) {
                int retVal = 1;
                string strSQL;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                strSQL = "Select Version from versions where PKVersion = " + PKVersion.ToString();
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Conn);
                objCommand.CommandType = System.Data.CommandType.Text;
                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                while (objReader.Read()) {
                    retVal = objReader.GetInt32(0);
                }

                objReader.Close();

                CloseDBConnection(Conn);
                return retVal;
            }
        }
        /// <summary>
        /// Writes the login time to the user's row through parameters. When UserID matches no row,
        /// nothing changes and no error is raised.
        /// </summary>
        public void UpdateUserLastServerLoginTime(System.Guid UserID, System.DateTime LoginTime) {
            lock (m_oLockObject) {
                string strSQL;
                Encryption encrypt = new Encryption();
                System.Data.Common.DbConnection dbConn = GetDBConnection();
                try {
                    strSQL = "UPDATE Users SET LastServerLogin = @LastServerLogin WHERE UserID = @UserID";
                    using (System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, dbConn)) {
                        objCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@LastServerLogin", LoginTime));
                        objCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", UserID));
                        objCommand.ExecuteNonQuery();
                    }
                    CloseDBConnection(dbConn);
                } finally {
                    // Dispose runs even when the update throws; CloseDBConnection above is reached
                    // only on success.
                    dbConn.Dispose();
                }
            }
        }

        /// <summary>
        /// WhereClause is appended verbatim, so each caller builds and escapes its own condition.
        /// When no user row matches or LastServerLogin is NULL, the result is DateTime.Today at
        /// midnight rather than MinValue.
        /// </summary>
        private System.DateTime GetUserLastServerLoginTimeByWhereClause(string WhereClause) {
            // The lock is taken here, which also covers both public overloads, since neither takes
            // it itself.
            lock (m_oLockObject) {
                System.DateTime retVal = System.DateTime.Today;
                string strSQL;

                using (System.Data.Common.DbConnection dbConn = GetDBConnection()) {
                    strSQL = "select LastServerLogin from users where " + WhereClause;
                    using (System.Data.Common.DbDataReader myReader = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, dbConn).ExecuteReader()) {
                        if (myReader.Read()) {
                            object lastServerLoginObj;
                            lastServerLoginObj = myReader["LastServerLogin"];
                            if (lastServerLoginObj != System.DBNull.Value) {
                                retVal = (System.DateTime)(lastServerLoginObj);
                            }
                        }
                    }
                }

                return retVal;
            }
        }

        public System.DateTime GetUserLastServerLoginTime(string UserName) {
            string whereClause;

            // With the encrypted user-name column, the name is encrypted and compared as text, so
            // a match depends on Encrypt giving the same output for the same name.
            if (m_bHaveNewUserNameFormat) {
                whereClause = "usernameenc = '" + (new Encryption().Encrypt(UserName)) + "'";
            } else {
                // Single quotes are doubled and null becomes an empty string, so "O'Neil" becomes
                // username = 'O''Neil'.
                whereClause = "username = '" + (UserName ?? string.Empty).Replace("'", "''") + "'";
            }

            return GetUserLastServerLoginTimeByWhereClause(whereClause);
        }

        public System.DateTime GetUserLastServerLoginTime(System.Guid UserID) {
            string whereClause = "userid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);

            return GetUserLastServerLoginTimeByWhereClause(whereClause);
        }

        public void QuoteHasNoManufacturerLines(System.Guid gQuoteID) {
            //	Nothing to do with the default data access.
        }

        /// <summary>
        /// Returns true only when the quote exists and PartialDataOnly is greater than zero. An
        /// unknown quote or a NULL or zero value gives false.
        /// </summary>
        public bool QuoteHasMissingData(System.Guid QuoteID) {
            lock (m_oLockObject) {
                bool retVal = false;
                string sqlText;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection objConn = GetDBConnection();

                sqlText = "SELECT PartialDataOnly FROM Quotes WHERE PartialDataOnly > 0 AND QuoteID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, objConn);
                System.Data.Common.DbDataReader dbReader = objCommand.ExecuteReader();
                if (dbReader.Read())
                    retVal = true;

                dbReader.Close();

                //  Closes connections
                CloseDBConnection(objConn);

                return retVal;
            }
        }

        /// <summary>
        /// Counts viewable quotes with no error status that either are dirty and not queued, or are
        /// queued for background processing by BackgroundProcessUser.
        /// </summary>
        public int DirtyQuoteCount(System.Guid BackgroundProcessUser) {
            lock (m_oLockObject) {
                string unused, SortStatement;

                // The returned text is the viewable condition. The out value named unused carries
                // the text that is placed inside the FROM clause below.
                string PossibleViewableCriteria = WhereQuoteIsViewable(true, out unused, false);

                SortStatement = " order by ProjectName, QuoteName";

                string WHEREStatement = "";



                // Gives "From (Quotes " followed by that out text and ")", which
                // GetQuoteLimitedInfoList receives together with the WHERE and ORDER BY parts.
                string QuoteSQL = "From (Quotes  " + unused + ")";
                string SQLSortOrder = WHEREStatement;

                // Example: a quote with Dirty = 1 and QueuedForBackgroundProcess NULL counts. A
                // quote with QueuedForBackgroundProcess = 2 counts only if
                // QueuedForBackgroundProcessUser equals BackgroundProcessUser.
                string SQLWhere = " WHERE ((Dirty = 1 AND (QueuedForBackgroundProcess = 0 OR QueuedForBackgroundProcess IS NULL)) OR (QueuedForBackgroundProcess > 0 AND QueuedForBackgroundProcessUser = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, BackgroundProcessUser) + "))";
                SQLWhere += " AND " + PossibleViewableCriteria + " and (ErrorStatus = 0 or ErrorStatus is null) ";

                // Only the size of the returned list is used; the sort order does not affect the
                // count.
                return GetQuoteLimitedInfoList(QuoteSQL + SQLSortOrder + SQLWhere + SortStatement, -1).Count;
            }
        }

        /// <summary>
        /// An unknown quote, or null columns, yields None, Guid.Empty and 0.
        /// </summary>
        public ZALDETIA.CommonLibrary.QueueBackgroundProcess GetQuoteBackgroundProcess(System.Guid QuoteID, out Guid UserID, out int Dirty) {
            lock (m_oLockObject) {
                ZALDETIA.CommonLibrary.QueueBackgroundProcess retVal = QueueBackgroundProcess.None;
                UserID = Guid.Empty;
                Dirty = 0;

                string sqlText;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                sqlText = "select QueuedForBackGroundProcess, QueuedForBackGroundProcessUser, Dirty from quotes where quoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);

                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                if (objReader.Read()) {
                    if (objReader["QueuedForBackGroundProcess"] != System.DBNull.Value) {
                        // The stored integer is cast straight to the enum, so a number with no
                        // named member is returned as that raw value.
                        retVal = (ZALDETIA.CommonLibrary.QueueBackgroundProcess)Convert.ToInt32(objReader["QueuedForBackGroundProcess"]);
                    }

                    if (objReader["QueuedForBackGroundProcessUser"] != System.DBNull.Value) {
                        // A direct cast, so the provider must return this column as a Guid.
                        UserID = (System.Guid)objReader["QueuedForBackGroundProcessUser"];
                    }

                    if (objReader["Dirty"] != System.DBNull.Value) {
                        Dirty = Convert.ToInt32(objReader["Dirty"]);
                    }
                }

                objReader.Close();

                // Closes connections
                CloseDBConnection(Conn);
                return retVal;
            }
        }

        /// <summary>
        /// Writes the queue state and user onto the quote's row through a filled DataSet and the
        /// adapter's Update. Guid.Empty is stored as NULL, which GetQuoteBackgroundProcess reads
        /// back as Guid.Empty.
        /// </summary>
        public void SetQuoteBackgroundProcess(Guid QuoteID, QueueBackgroundProcess QueueBackgroundProcess, Guid UserID) {
            lock (m_oLockObject) {
                string sqlText;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                // QuoteID is selected along with the changed columns so the filled row carries the
                // key that the write-back uses to find the row.
                sqlText = "select QuoteID, QueuedForBackGroundProcess, QueuedForBackGroundProcessUser from quotes where quoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);
                objCommand.CommandType = CommandType.Text;
                System.Data.Common.DbDataAdapter objAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, objCommand);
                try {
                    DBFactory.BuildCommand(m_eCenterpointDBType, objAdapter);
                    System.Data.DataSet objDataSet = new System.Data.DataSet();
                    objAdapter.Fill(objDataSet, "quotes");

                    // An unknown quote leaves the table empty, so nothing is written and no error
                    // is raised.
                    if (objDataSet.Tables[0].Rows.Count > 0) {
                        DataRow objNewRow = objDataSet.Tables[0].Rows[0];

                        objNewRow["QueuedForBackGroundProcess"] = Convert.ToInt32(QueueBackgroundProcess);

                        if
                            (UserID == System.Guid.Empty) {
                            objNewRow["QueuedForBackGroundProcessUser"] = DBNull.Value;
                        } else {
                            objNewRow["QueuedForBackGroundProcessUser"] = UserID;
                        }

                        objAdapter.Update(objDataSet, "quotes");
                    }
                    // space clean up
                    objDataSet.Dispose();
                    objDataSet = null;
                } finally {
                    objAdapter.Dispose();
                }
                // Closes connections
                CloseDBConnection(Conn);
            }
        }
        /// <summary>
        /// Returns the quote's Dirty value, or 0 when the quote is unknown or the column is NULL.
        /// GetInt32 requires the column to come back as a 32-bit integer.
        /// </summary>
        public int GetQuoteDirtyBit(Guid QuoteID) {
            lock (m_oLockObject) {
                int Dirty = 0;
                string sqlText;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                sqlText = "select Dirty from quotes where quoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);


                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                if (objReader.Read()) {
                    if (!objReader.IsDBNull(0)) {
                        Dirty = objReader.GetInt32(0);
                    }
                }

                objReader.Close();

                // Closes connections
                CloseDBConnection(Conn);
                return Dirty;
            }
        }

        /// <summary>
        /// Sets Dirty to the enum's integer value and always resets uploadtrycount to 0 in the same
        /// row update. An unknown quote is left untouched.
        /// </summary>
        public void UpdateQuoteDirtyBit(Guid QuoteID, LocalQuoteDirtyBit DirtyBit) {
            lock (m_oLockObject) {
                string sqlText;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                sqlText = "select QuoteID, Dirty, uploadtrycount from quotes where quoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);
                objCommand.CommandType = CommandType.Text;
                System.Data.Common.DbDataAdapter objAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, objCommand);
                try {
                    DBFactory.BuildCommand(m_eCenterpointDBType, objAdapter);
                    System.Data.DataSet objDataSet = new System.Data.DataSet();
                    objAdapter.Fill(objDataSet, "quotes");

                    if (objDataSet.Tables[0].Rows.Count > 0) {
                        DataRow objNewRow = objDataSet.Tables[0].Rows[0];

                        // Example: clearing or setting the dirty state both zero uploadtrycount,
                        // so a quote that had failed uploads starts counting again from 0.
                        objNewRow["Dirty"] = (int)DirtyBit;
                        objNewRow["uploadtrycount"] = 0;
                        objAdapter.Update(objDataSet, "quotes");
                    }
                    // space clean up
                    objDataSet.Dispose();
                    objDataSet = null;
                } finally {
                    objAdapter.Dispose();
                }
                // Closes connections
                CloseDBConnection(Conn);
            }
        }

        /// <summary>
        /// Unlike the other members, this method does not take m_oLockObject.
        /// </summary>
        public System.DateTime GetLastServerTimeStamp() {

            // The invariant culture keeps the fixed pattern culture-independent, so the text
            // parses the same way on every locale.
            System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            string sqlText;

            System.Data.Common.DbConnection Conn;
            Encryption clsEncrypt = new Encryption();

            // Stays DateTime.MinValue when MachineID has no row or LastTimeStamp is NULL.
            System.DateTime retVal = System.DateTime.MinValue;

            //  Creates DB Connection objects
            Conn = GetDBConnection();

            //	The server time stamp is kept encrypted in the MachineID table.
            sqlText = "Select LastTimeStamp from MachineID";

            System.Data.Common.DbCommand objCommand;

            objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);
            objCommand.CommandType = System.Data.CommandType.Text;


            System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
            if (objReader.Read()) {
                if (!objReader.IsDBNull(0)) {
                    // Decrypted text may contain NUL characters; they become spaces, and Trim
                    // removes those at the ends. ParseExact then needs exactly the 24-hour
                    // "yyyy-MM-dd HH:mm:ss" form and throws FormatException otherwise.
                    retVal = System.DateTime.ParseExact(clsEncrypt.DecryptFromString(objReader.GetString(0)).Replace('\0', ' ').Trim(), "yyyy-MM-dd HH:mm:ss", format);
                }
            }
            objReader.Close();

            CloseDBConnection(Conn);

            return retVal;
        }

        public void SaveServerTimeStamp(System.DateTime time) {
            lock (m_oLockObject) {
                // setup a format provider
                System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

                // Becomes true when the column is NULL or the new time is later; only then is the
                // row written.
                bool AddTimeStamp = false;
                string sqlText;

                System.Data.Common.DbConnection Conn;

                Encryption clsEncrypt = new Encryption();

                //  Creates DB Connection objects
                Conn = GetDBConnection();

                //	The server time stamp is kept encrypted in the MachineID table
                //	and only moves forward.
                sqlText = "Select LastTimeStamp from MachineID";
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);
                objCommand.CommandType = System.Data.CommandType.Text;
                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                // When MachineID has no row, nothing is written: the UPDATE below has no row to
                // change, and no INSERT is attempted.
                if (objReader.Read()) {
                    string sTimeStamp = string.Empty;

                    if (objReader["LastTimeStamp"] == System.DBNull.Value) {
                        sTimeStamp = clsEncrypt.Encrypt(time.ToString("yyyy-MM-dd HH:mm:ss", format));
                        AddTimeStamp = true;
                    } else {
                        sTimeStamp = clsEncrypt.DecryptFromString((string)objReader["LastTimeStamp"]).Replace('\0', ' ').Trim();

                        // The stored text has whole seconds only. Example: the stored value parses
                        // to T, and time is T plus 500 ms. Then time > dtime holds, and the same
                        // second is written back.
                        System.DateTime dtime = System.DateTime.ParseExact(sTimeStamp, "yyyy-MM-dd HH:mm:ss", format);
                        if (time > dtime) {
                            sTimeStamp = clsEncrypt.Encrypt(time.ToString("yyyy-MM-dd HH:mm:ss", format));
                            AddTimeStamp = true;
                        }
                    }

                    if (AddTimeStamp) {
                        // With no WHERE clause, every row in MachineID receives the value.
                        sqlText = "UPDATE MachineID SET LastTimeStamp = @TimeStamp";
                        System.Data.Common.DbCommand updateCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);

                        updateCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@TimeStamp", sTimeStamp));

                        updateCommand.ExecuteNonQuery();
                    }
                }
                objReader.Close();

                // Closes connections
                CloseDBConnection(Conn);
            }
        }

        /// <summary>
        /// Reads the first MachineID row. When the HasMachineCheckFile column can be read, it
        /// checks for the MID's marker file; if the file is missing, it rewrites the row with the
        /// flag set and creates the file. A new MID is made only when the flag was already
        /// non-NULL. When no row exists, a new MID is inserted. Example: MID X, flag NULL, no file
        /// keeps X and creates X.donotcopy; MID X, flag 1, no file replaces X with a new value.
        /// </summary>
        public Guid GetMID() {
            lock (m_oLockObject) {
                Guid _MachineID = Guid.Empty;

                using (System.Data.Common.DbConnection dbConnection = GetDBConnection()) {
                    using (System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType)) {
                        objCommand.Connection = dbConnection;
                        System.Data.Common.DbDataReader objReader = null;

                        // useHasMachineFile records whether the query including
                        // HasMachineCheckFile succeeded; only then are the flag and marker file
                        // used.
                        bool useHasMachineFile = false,
                           HasMachineCheckFile = false,
                           regenerateMID = false,
                           foundOneOrMore = false;

                        try {
                            switch (m_eCenterpointDBType) {
                                case ZALDETIA.CommonLibrary.DataProviderType.OleDb:
                                    objCommand.CommandText = "SELECT TOP 1 MID,HasMachineCheckFile FROM MachineID" ;
                                    break;
                                case ZALDETIA.CommonLibrary.DataProviderType.SqlServer:
                                    objCommand.CommandText = "SELECT TOP (1) MID,HasMachineCheckFile FROM MachineID";
                                    break;
                                case ZALDETIA.CommonLibrary.DataProviderType.SQLite:
                                    objCommand.CommandText = "SELECT MID,HasMachineCheckFile FROM MachineID LIMIT 1";
                                    break;
                            }
                            try {

                                // If this query throws, for example on a MachineID table without
                                // HasMachineCheckFile, the catch retries with MID alone.
                                objReader = objCommand.ExecuteReader();
                                useHasMachineFile = true;
                            } catch {
                                switch (m_eCenterpointDBType) {
                                    case ZALDETIA.CommonLibrary.DataProviderType.OleDb:
                                        objCommand.CommandText = "SELECT TOP 1 MID FROM MachineID";
                                        break;
                                    case ZALDETIA.CommonLibrary.DataProviderType.SqlServer:
                                        objCommand.CommandText = "SELECT TOP (1) MID FROM MachineID";
                                        break;
                                    case ZALDETIA.CommonLibrary.DataProviderType.SQLite:
                                        objCommand.CommandText = "SELECT MID FROM MachineID LIMIT 1";
                                        break;
                                }
                                objReader = objCommand.ExecuteReader();
                            }

                            foundOneOrMore = objReader.Read();
                            if (foundOneOrMore) {
                                // Only the first row is read, and MID must come back as a Guid for
                                // this cast.
                                _MachineID = (Guid)objReader["MID"];
                                if (useHasMachineFile) {
                                    // Any non-NULL value counts as set, including 0.
                                    HasMachineCheckFile = !(objReader["HasMachineCheckFile"] == System.DBNull.Value);
                                }
                            }
                        } finally {
                            if (objReader != null) {
                                objReader.Dispose();
                            }
                        }

                        if (foundOneOrMore) {
                            if (useHasMachineFile) {
                                // Without the column-aware query, regenerateMID stays false, so
                                // the stored MID is kept and no file is checked or created.
                                regenerateMID = (!CheckMIDMachineCheckFile(_MachineID));
                            }

                            if (regenerateMID) {
                                if (HasMachineCheckFile) {
                                    _MachineID = Guid.NewGuid();
                                }
                                // No WHERE clause, so all MachineID rows get this MID and the flag
                                // value 1.
                                objCommand.CommandText = "UPDATE MachineID SET MID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, _MachineID) + ",HasMachineCheckFile=1";
                                objCommand.ExecuteNonQuery();
                            }
                        } else {
                            //	This is a bit of a hack.  We are inserting into all our databases, regardless of 
                            //	schema value.  But it doesn't really matter because databases with the 
                            //	old schema value just won't honor the guid other than to have it there.

                            _MachineID = Guid.NewGuid();

                            string insertString;
                            if (useHasMachineFile) {
                                insertString = "INSERT INTO MachineID (MID,HasMachineCheckFile) VALUES (" + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, _MachineID) + ",1)";
                                // A freshly inserted MID gets its marker file at the end; on the
                                // fallback path no file is created.
                                regenerateMID = true;
                            } else {
                                insertString = "INSERT INTO MachineID (MID) VALUES (" + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, _MachineID) + ")";
                            }

                            objCommand.CommandText = insertString;
                            objCommand.ExecuteNonQuery();
                        }

                        // Runs after the row write, so the file name always matches the MID just
                        // stored.
                        if (regenerateMID)
                            CreateMIDMachineCheckFile(_MachineID);
                    }
                }

                return _MachineID;
            }
        }

        /// <summary>
        /// True only if a file named after the MID's string form plus ".donotcopy" exists directly
        /// under m_sDataBasePath, joined with a backslash.
        /// </summary>
        private bool CheckMIDMachineCheckFile(Guid machineID) {
            return (System.IO.File.Exists(m_sDataBasePath + @"\" + machineID.ToString() + ".donotcopy"));
        }

        private void CreateMIDMachineCheckFile(Guid machineID) {
            // The path is built the same way as in CheckMIDMachineCheckFile, so a file created
            // here is found by that check.
            FileInfo checkFile = new FileInfo(m_sDataBasePath + @"\" + machineID.ToString() + ".donotcopy");
            if (!checkFile.Exists) {
                // Only a missing file is created, and it is created empty; an existing file is
                // left as it is.
                checkFile.Create();
            }

            // On Windows the Hidden attribute is added on every call, whether or not the file already
            // existed; Mono refuses the attribute on other systems, where a leading dot hides files.
            if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                checkFile.Attributes = checkFile.Attributes | FileAttributes.Hidden;
        }

        /// <summary>
        /// Writes the given MID to every MachineID row with the flag set, creates its marker file,
        /// and only then updates the MachineID member. Any failure is rethrown wrapped, with the
        /// original as the inner exception, and the connection is closed in finally.
        /// </summary>
        public void SetMID(Guid newMID) {
            lock (m_oLockObject) {
                string sqlText = "";

                System.Data.Common.DbConnection Conn = null;

                try {
                    //  Creates DB Connection objects
                    Conn = GetDBConnection();

                    sqlText = "UPDATE MachineID SET HasMachineCheckFile = 1, MID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, newMID);
                    System.Data.Common.DbCommand commandDelete = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);
                    commandDelete.CommandType = System.Data.CommandType.Text;

                    commandDelete.ExecuteNonQuery();

                    CreateMIDMachineCheckFile(newMID);

                    // Assigned last, so a failure in the update or in file creation leaves the
                    // member unchanged.
                    MachineID = newMID;
                } catch (Exception e) {
                    throw new Exception("Error while locally storing Machine ID.", e);
                } finally {
                    CloseDBConnection(Conn);
                }
            }
        }

        /// <summary>
        /// Adds or updates the row for the current user (gUserID) and dealerVendor.ID. The user
        /// name and password are stored encrypted, and install location and caching settings are
        /// stored as given.
        /// </summary>
        public void SaveUserVendorSettings(DealerVendorDefinition dealerVendor) {
            lock (m_oLockObject) {
                string sqlText;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                Encryption Encrypt = new Encryption();

                //	Check if we already have a record
                sqlText = "Select * from DealerVendorsToUsers where UserID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + " and DealerVendorID = " + dealerVendor.ID.ToString();
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlText, Conn);
                objCommand.CommandType = CommandType.Text;
                bool updated = false;

                {
                    System.Data.Common.DbDataAdapter objAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, objCommand);

                    try {
                        System.Data.DataSet objDataSet = new System.Data.DataSet();
                        DBFactory.BuildCommand(m_eCenterpointDBType, objAdapter);

                        // AddWithKey loads the table's primary key into the DataSet along with the
                        // data, so the adapter can identify the row when it writes the change.
                        objAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        objAdapter.Fill(objDataSet, "DealerVendorsToUsers");

                        System.Data.DataRow objNewRow;

                        // When a row exists, only the first returned row is updated in place;
                        // otherwise a new row is built with the key columns filled.
                        if (objDataSet.Tables[0].Rows.Count > 0) {
                            objNewRow = objDataSet.Tables[0].Rows[0];
                            updated = true;
                        } else {
                            objNewRow = objDataSet.Tables[0].NewRow();
                            objNewRow["UserID"] = gUserID;
                            objNewRow["DealerVendorID"] = dealerVendor.ID;
                        }

                        objNewRow["UserNameEnc"] = Encrypt.Encrypt(dealerVendor.UserName);
                        objNewRow["UserPasswordEnc"] = Encrypt.Encrypt(dealerVendor.Password);
                        objNewRow["InstallLocation"] = dealerVendor.InstallLocation;
                        objNewRow["EnableCaching"] = dealerVendor.EnableCaching;
                        objNewRow["CachePriority"] = dealerVendor.CachePriority;

                        if (updated == false) {
                            // A new row must be added to the table before Update can insert it; an
                            // existing row is already tracked as modified.
                            objDataSet.Tables[0].Rows.Add(objNewRow);
                        }

                        objAdapter.Update(objDataSet, "DealerVendorsToUsers");
                    } finally {
                        objAdapter.Dispose();
                    }
                    // Closes DB connections
                    CloseDBConnection(Conn);
                }
            }
        }

        /// <summary>
        /// Returns the vendor's name, or an empty string when no row has this id. A NULL name makes
        /// GetString throw.
        /// </summary>
        public string GetDealerVendorName(int VendorID) {
            lock (m_oLockObject) {
                string strSQL;
                string retVal = String.Empty;

                //  Creates DB Connection objects
                System.Data.Common.DbConnection Conn = GetDBConnection();

                strSQL = "Select name from dealervendors where id = " + VendorID.ToString();
                System.Data.Common.DbCommand objCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Conn);
                objCommand.CommandType = System.Data.CommandType.Text;
                System.Data.Common.DbDataReader objReader = objCommand.ExecuteReader();
                if (objReader.Read()) {
                    retVal = objReader.GetString(0);
                }

                objReader.Close();

                CloseDBConnection(Conn);
                return retVal;
            }
        }

    } // class clsDataAccess
} // namespace LocalDataAccess
