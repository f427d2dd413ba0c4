using System;
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Xml.Serialization;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using WeltaRia.Log;
using ZALDETIA.ApplicationConfiguration;
using System.Threading;
using Ionic.Zlib;
using System.Globalization;
using System.Data;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess {
	public partial class clsDataAccess : IDataAccess.IDataAccess {

		#region Public Methods

        /// <summary>
        /// Writes 1 to haschildquotes when childQuotesCount is positive and 0 otherwise, so zero or
        /// a negative count both give 0; for example a count of 3 gives Convert.ToInt32(true) = 1.
        /// It opens its own connection and does not take m_oLockObject.
        /// </summary>
        public void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount) {
            DbConnection poCon = GetDBConnection(); 
            string sSQL = "update quotes set haschildquotes = " + System.Convert.ToInt32(childQuotesCount > 0) + " where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, quotationID);
            DbCommand oCMD = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, poCon);
            oCMD.CommandType = CommandType.Text;
	        oCMD.ExecuteNonQuery();
            CloseDBConnection(poCon);
	    }


		/// <summary>
		/// Save the Contact Disclaimer to the Disclaimer field
		/// of the Contacts table
		/// </summary>
		private void SaveContactDisclaimer(Guid ClientID, string Disclaimer, DbConnection pplusConn) {

            // A null or empty Disclaimer is stored as DBNull, so the column is cleared rather than
            // set to an empty string. The update runs on the caller's connection with no
            // transaction of its own.
            string strSQL = "update contacts set Disclaimer = @Disclaimer where ClientID = @ClientID";
            DbCommand oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
			oCMD.CommandText = strSQL;
			oCMD.CommandType = CommandType.Text;
			
			// Clearing first means the command carries exactly the two parameters added below.
			oCMD.Parameters.Clear();

			if (Disclaimer != null && Disclaimer.Length > 0)
                oCMD.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Disclaimer", Disclaimer));
			else
                oCMD.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Disclaimer", DBNull.Value));

            oCMD.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", ClientID));
			
			oCMD.ExecuteNonQuery();
			oCMD.Parameters.Clear();

		}

		/// <summary>
		/// Writes SecurityXML for one user on the caller's connection; an empty string is stored as
		/// DBNull. Security must not be null, because its Length is read directly and a null throws
		/// NullReferenceException.
		/// </summary>
		private void UpdateUserSecurity(Guid UserID, string Security, DbConnection pplusConn) {

            string strSQL = "update users set SecurityXML = @Security where UserID = @UserID";
            using (DbCommand oCMD = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn)) {
				oCMD.CommandText = strSQL;
			
				if (Security.Length > 0)
                    oCMD.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Security", Security));
				else
                    oCMD.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Security", DBNull.Value));

                oCMD.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", UserID));
				oCMD.ExecuteNonQuery();
				oCMD.Parameters.Clear();
            }

		}

		/// <summary>
		/// Holds m_oLockObject while writing the Projects column for the current gUserID. When
		/// gUserID is Guid.Empty nothing is written, but a connection is still opened and closed.
		/// </summary>
		public void SaveUserProjects(string ProjectsXML) {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();

                if (gUserID != Guid.Empty)
                    UpdateUserProjects(gUserID, ProjectsXML, pplusConn);
                CloseDBConnection(pplusConn);
            }
		}
		
		/// <summary>
		/// An empty ProjectsXML is stored as DBNull. A null value throws at the Length check, so
		/// callers must pass a string.
		/// </summary>
		private void UpdateUserProjects(Guid UserID, string ProjectsXML, DbConnection pplusConn) {
	        using (DbCommand cmdToExec = DBFactory.GetCommand(m_eCenterpointDBType,
				"update users set Projects = @Projects where UserID = @UserID", pplusConn)) {
				cmdToExec.CommandText = "update users set Projects = @Projects where UserID = @UserID";

				if (ProjectsXML.Length > 0)
                    cmdToExec.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Projects", ProjectsXML));
				else
                    cmdToExec.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Projects", DBNull.Value));

                cmdToExec.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", UserID));
	        	cmdToExec.ExecuteNonQuery();
	        	cmdToExec.Parameters.Clear();
	        }

		}

		/// <summary>
		/// Writes QuoteHeaderConfig for one user on the caller's connection. An empty string is
		/// stored as DBNull, and a null throws at the Length check.
		/// </summary>
		private void UpdateUserQuoteHeader(Guid UserID, string QuoteHeader, DbConnection pplusConn) {

	        using (DbCommand cmdToExec = DBFactory.GetCommand(m_eCenterpointDBType,
                "update users set QuoteHeaderConfig = @QuoteHeaderConfig where UserID = @UserID", pplusConn)) {

				if (QuoteHeader.Length > 0)
                    cmdToExec.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteHeaderConfig", QuoteHeader));
				else
                    cmdToExec.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteHeaderConfig", DBNull.Value));

                cmdToExec.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", UserID));
	        	cmdToExec.ExecuteNonQuery();
	        	cmdToExec.Parameters.Clear();
	        }

		}

		/// <summary>
		/// Replaces the user's sales-rep links rather than merging them. Every existing
		/// UsersToSalesRep row for the user is deleted first, then one row is inserted per Guid in
		/// alSalesReps. An empty list therefore leaves the user with no links.
		/// </summary>
		private void AddUsersToSalesRep(Guid UserID, List<Guid> alSalesReps, DbConnection Connection) {

			DeleteUsersToSalesRep (UserID, Connection);

	        // WHERE 1=0 returns no rows, only the table's columns. With AddWithKey this gives the
	        // DataSet the schema and key information it needs to create new rows.
	        string strSQL = "SELECT * FROM UsersToSalesRep WHERE 1=0";

	        using (DbCommand dbcmdCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Connection)) {

				dbcmdCommand.CommandType = CommandType.Text;
                using (DbDataAdapter dbadaAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbcmdCommand)) {
                    DataSet dsData = new DataSet();

                    // BuildCommand is applied to the adapter before Fill and Update, which need
                    // commands to write the added rows.
                    DBFactory.BuildCommand(m_eCenterpointDBType, dbadaAdapter);

                    dbadaAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    dbadaAdapter.Fill(dsData, "UsersToSalesRep");

                    for (int x = 0; x < alSalesReps.Count; x++) {

                        DataRow drTemp = dsData.Tables[0].NewRow();
                        drTemp["UserID"] = UserID;
                        drTemp["SalesRepID"] = alSalesReps[x];
                        dsData.Tables[0].Rows.Add(drTemp);
                    }

                    // The table was filled empty, so the only rows Update sends are the ones added
                    // in the loop, each written as an insert.
                    dbadaAdapter.Update(dsData, "UsersToSalesRep");
                }
            }
        }

        /// <summary>
        /// Removes every link row for userID. The Guid is formatted into the SQL text by
        /// SQLHelper.GetGuidSyntax for the current provider type.
        /// </summary>
        private void DeleteUsersToSalesRep(Guid userID, DbConnection pplusConn) {

            string strSQLDelete = "DELETE FROM UsersToSalesRep WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID);
            using (DbCommand cmdToExec = DBFactory.GetCommand(m_eCenterpointDBType, strSQLDelete, pplusConn))
            {

                cmdToExec.ExecuteNonQuery();
            }
        }

        

		/// <summary>
		/// AddSmartQuote - gets the client integration id, then
		/// calls either the method to add a new quote or the method to edit the quote
		/// determined by whether the quote exists in the database already or not.
		/// Returns a bool indicating success or failure.
		/// </summary>
		public bool AddSmartQuote(clsQuotation oQD, Guid gUserID) {

            // Defaults deleteMissingLines to true and passes no dirty flag.
            return AddSmartQuote(oQD, gUserID, true, null);
		}
	
		public bool AddSmartQuote(clsQuotation oQD, Guid gUserID, out Guid quoteHistoryID) {

            // The out value is set to Guid.Empty before the save, and nothing in this overload
            // changes it afterward.
            quoteHistoryID = Guid.Empty;
            return AddSmartQuote(oQD, gUserID, true, null);
		}

        public bool AddSmartQuote(clsQuotation oQD, Guid gUserID, bool DeleteMissingLines) {

            return AddSmartQuote(oQD, gUserID, DeleteMissingLines, null);
        }

        /// <summary>
        /// Holds m_oLockObject for the whole save. The connection it opens is disposed when the
        /// private overload returns or throws.
        /// </summary>
        public bool AddSmartQuote(clsQuotation quote, Guid userID, bool deleteMissingLines,
          LocalQuoteDirtyBit? dirtyFlag) {

            lock (m_oLockObject)
            {
                using (DbConnection connection = GetDBConnection())
                {
                    return AddSmartQuote(quote, userID, deleteMissingLines, dirtyFlag, connection);
                }
            }
        }

        /// <summary>
        /// Returns true only when the add or edit succeeded and, for a non-empty userID, the
        /// recent-quotes update also succeeded.
        /// </summary>
        private bool AddSmartQuote(clsQuotation quote, Guid userID, bool deleteMissingLines,
          LocalQuoteDirtyBit? dirtyFlag, DbConnection connection) {

            bool bOK = false;
            bool bExist = false;

            // The quote's ClientIntegrationID and ClientIntegrationID2 are overwritten only by
            // non-null column values. With no Clients row, or with null columns, the quote keeps
            // the values it already had.
            string strSQL = "Select integrationID, integrationID2 from Clients where ClientID = " +
                SQLHelper.GetGuidSyntax(m_eCenterpointDBType, quote.ClientID);
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection)) {
                cmd.CommandType = CommandType.Text;
                using (DbDataReader drReader = cmd.ExecuteReader()) {
                    if (drReader.Read()) {
                        if (drReader["integrationID"] != DBNull.Value) {
                            quote.ClientIntegrationID = drReader["integrationID"].ToString();
                        }
                        if (drReader["integrationID2"] != DBNull.Value) {
                            quote.ClientIntegrationID2 = drReader["integrationID2"].ToString();
                        }
                    }
                }
            }

            // Finding a Quotes row with this QuotationID is what routes the save to EditQuote;
            // otherwise it goes to AddQuote.
            strSQL = "Select quoteid from Quotes where Quoteid = " +
                SQLHelper.GetGuidSyntax(m_eCenterpointDBType, quote.QuotationID);
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection)) {
                cmd.CommandType = CommandType.Text;
                using (DbDataReader drReader = cmd.ExecuteReader()) {
                    if (drReader.Read()) {
                        bExist = true;
                    }
                }
            }

            if (bExist) {
                //EditQuote handles updating quote and line item tables
                //EditQuote returns bool indicates a success or failure

                try {
                    // Exceptions are not rethrown. Each one becomes an OutputError carrying the
                    // message, source and stack trace, and the result is set to false.
                    bOK = EditQuote(quote, deleteMissingLines, dirtyFlag);
                } catch (Exception ex) {
                    OutputError OE = new OutputError();
                    OE.lim = null;
                    OE.Description = "An error occurred while saving this quote or order to your computer." +
                        ex.Message + ex.Source + ex.StackTrace;
                    m_aOutputErrorList.Add(OE);
                    bOK = false;
                }
            } else {
                //AddQuote method handles all the logic behind manipulating and adding a 
                // quote to the local database.
                //AddQuote method returns a bool

                try {
                    // AddQuote takes m_oLockObject again. Monitor locks are re-entrant for the
                    // same thread, so this does not block. AddQuote also opens its own connection
                    // and transaction instead of using connection.
                    bOK = AddQuote(quote, dirtyFlag);
                } catch (Exception ex) {
                    OutputError OE = new OutputError();
                    OE.lim = null;
                    OE.Description = "An error occurred while saving this quote or order to your computer." +
                        ex.Message + ex.Source + ex.StackTrace;
                    m_aOutputErrorList.Add(OE);
                    bOK = false;
                }
            }

            // update the user's recent quotes table
            if (userID != Guid.Empty) {
                // The && short-circuits, so the recent-quotes update is skipped when the save
                // already failed. A failing update turns a successful save into false.
                bOK = bOK && UpdateUserRecentQuotesTable(quote.QuotationID, userID);
            }

            // This method does not clear m_aOutputErrorList. Every entry present at this point is
            // written to Error.log, including any that were added before this call.
            if (m_aOutputErrorList.Count > 0) {
                LogUtility oLog = new LogUtility(m_sRootDirectory, "Error.log", false);
                string sLog = "The following occurred while saving:\n";
                foreach (OutputError oError in m_aOutputErrorList) {
                    if (oError.lim != null) {
                        // Errors tied to a line item are prefixed with that line's
                        // NumberForDisplay.
                        sLog += "On line " + oError.lim.NumberForDisplay.ToString() + ": ";
                    }
                    sLog += oError.Description + "\n";
                }

                oLog.PostMessage(sLog);
            }
            return bOK;
        }

        /// <summary>
        /// When the quote is not PartialDataOnly, local line item masters missing from the server's
        /// ID set are deleted before saving. The set comes from serverHashCodes when it is given.
        /// Otherwise it is built from the quote's LineItemMasters plus LineItemMasterListToDelete.
        /// For example, local IDs {A,B,C} against server IDs {A,C} delete B. The first delete that
        /// fails returns false before anything else is saved.
        /// </summary>
        public bool SaveDownloadedQuote(clsQuotation quote, Guid userID, LineItemMasterHashCodeList serverHashCodes) {

            if (!quote.PartialDataOnly) {
                HashSet<Guid> serverLineItemMasterIDs = new HashSet<Guid>();
                if (serverHashCodes == null) {
                    foreach (clsLineItemMaster lim in quote.LineItemMasters) {
                        serverLineItemMasterIDs.Add(lim.LineItemMasterID);
                    }
                    foreach (clsLineItemMaster lim in quote.LineItemMasterListToDelete) {
                        serverLineItemMasterIDs.Add(lim.LineItemMasterID);
                    }
                }
                else {
                    foreach (LineItemMasterHashCode hashCode in serverHashCodes) {
                        serverLineItemMasterIDs.Add(hashCode.LineItemMasterID);
                    }
                }

                List<Guid> localLineItemMasterIDs = GetLineItemMasterIDS(quote.QuotationID);
                foreach (Guid limID in localLineItemMasterIDs) {
                    bool exists = false;
                    // This scan gives the same answer as serverLineItemMasterIDs.Contains(limID).
                    foreach (Guid id in serverLineItemMasterIDs) {
                        if (id == limID) {
                            exists = true;
                            break;
                        }
                    }

                    if (!exists && !DeleteLineItemMaster(limID, quote.QuotationID)) {
                        return false;
                    }
                }
            }

            // Saves with deleteMissingLines false and no dirty flag, because the missing lines
            // were already removed above.
            if (!AddSmartQuote(quote, userID, false)) {
                return false;
            }

            // In cache mode, a quote whose local dirty bit is UploadToServer keeps that value. Otherwise it
            // becomes FromCloudButDontKill for full data with the cache enabled, and None in all
            // other cases.
            if (m_oAppConfig == null || !m_oAppConfig.SaveAndOpenQuoteFromTheCache || GetQuoteDirtyBit(quote.QuotationID) != (int)LocalQuoteDirtyBit.UploadToServer) {
                if (!quote.PartialDataOnly && this.QuoteCacheOptions.Enabled) {
                    UpdateQuoteDirtyBit(quote.QuotationID, LocalQuoteDirtyBit.FromCloudButDontKill);
                }
                else {
                    UpdateQuoteDirtyBit(quote.QuotationID, LocalQuoteDirtyBit.None);
                }
            }
            // After every successful save, the background process is reset to None with an empty
            // Guid.
            SetQuoteBackgroundProcess(quote.QuotationID, QueueBackgroundProcess.None, Guid.Empty);

            return true;
        }



		//-----------------------------------------------------------------------------
		// This method takes Quote data, and parses it out to the various
		// databases in Cetnerpoint where it needs to live.
		//-----------------------------------------------------------------------------
        public bool AddQuote(clsQuotation oQD) {
            // Passes a null dirty flag to the private overload.
            return AddQuote(oQD, null);
        }

        /// <summary>
        /// Returns true only when the transaction committed. When oQD is null, nothing is written,
        /// the transaction is neither committed nor rolled back here, and false is returned.
        /// </summary>
        private bool AddQuote(clsQuotation oQD, LocalQuoteDirtyBit? dirtyFlag) {
            lock (m_oLockObject)
            {

                bool bReturn = false;
                bool bNewQuote = false;

                DbConnection pplusConn = GetDBConnection();
                // The transaction is started before any read so that the Quotes upsert, the
                // relationship rewrites, the project save and the recent-quotes update commit or
                // roll back together.
                DbTransaction myTrans = pplusConn.BeginTransaction();
                try {

                if (oQD != null) {
                    // Select * with AddWithKey loads any existing row together with its primary
                    // key, so the adapter's Update can issue either an update or an insert.
                    string strSQL = "Select * FROM Quotes WHERE QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oQD.QuotationID);
                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
                    cmd.Transaction = myTrans;
                    cmd.CommandType = CommandType.Text;

                    DataSet dsData;
                    DataRow drTemp;

                    using (DbDataAdapter dbadaAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                    {
                        dsData = new DataSet();

                        DBFactory.BuildCommand(m_eCenterpointDBType, dbadaAdapter);

                        dbadaAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                        dbadaAdapter.Fill(dsData, "Quotes");

                        // An existing row is edited in place. If there is none, a new row is
                        // created here and added to the table only after it has been filled.
                        if (dsData.Tables[0].Rows.Count > 0)
                        {
                            drTemp = dsData.Tables[0].Rows[0];
                            bNewQuote = false;
                        }
                        else
                        {
                            drTemp = dsData.Tables[0].NewRow();
                            bNewQuote = true;
                        }

                        FillQuoteRow(drTemp, oQD, dirtyFlag);
                        // QuoteID is assigned after FillQuoteRow, so the row always carries
                        // oQD.QuotationID whatever FillQuoteRow wrote.
                        drTemp["QuoteID"] = oQD.QuotationID;

                        if (bNewQuote)
                        {
                            dsData.Tables[0].Rows.Add(drTemp);
                        }

                        dbadaAdapter.Update(dsData, "Quotes");
                    }

                    // remove existing children and update QuotesToQuotes
                    UpdateQuoteChildrenOrParentRelationships(oQD, pplusConn, myTrans, true);
                    UpdateQuoteChildrenOrParentRelationships(oQD, pplusConn, myTrans, false);

                    // Update the Project if need be.
                    if (oQD.ProjectInfo.ProjectID > 0)
                    {
                        // The project is saved only when ProjectID is positive, and it uses the
                        // same connection and transaction.
                        AddProject(oQD.ProjectInfo, false, pplusConn, myTrans);
                    }

                    string errorMessage = "";
                    try
                    {
                        // The recent-quotes update runs only when SaveQuoteToFileSystem returns
                        // true. An exception from either call is captured as text and treated as a
                        // failure.
                        bReturn = SaveQuoteToFileSystem(oQD, true, false) && UpdateUserRecentQuotesTable(oQD.QuotationID, gUserID, pplusConn, myTrans);
                    }
                    catch (Exception ex)
                    {
                        bReturn = false;
                        errorMessage = ex.ToString();
                    }
                    // Commit happens only when both calls succeeded. A plain false result with no
                    // exception rolls back without adding an OutputError.
                    if (bReturn)
                    {
                        myTrans.Commit();
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(errorMessage))
                        {
                            OutputError OE = new OutputError();
                            OE.lim = null;
                            OE.Description = "An error occurred while saving this quote or order to your computer." + errorMessage;
                            m_aOutputErrorList.Add(OE);
                        }
                        myTrans.Rollback();
                    }
                }
                }
                catch
                {
                    // Any other exception rolls back and closes the connection, even if the
                    // rollback itself throws, and is then rethrown to the caller.
                    try { myTrans.Rollback(); }
                    finally { pplusConn.Close(); }
                    throw;
                }

                pplusConn.Close();

                // The single & evaluates both operands. The cache copy is written only when the
                // cache option is on and the save succeeded, and only when dirtyFlag is not
                // FromCloud. A null dirtyFlag also passes, because null != FromCloud is true.
                if (m_oCacheOptions.SaveAndOpenQuoteFromCache & bReturn) {
                    if (dirtyFlag == null || dirtyFlag != LocalQuoteDirtyBit.FromCloud) {
                        SaveQuoteToCache(oQD, true);
                    }
                }

                //Handle the weird timing issue between the CP and Supplied database.
                if (bReturn && oQD != null && m_eCenterpointDBType == DataProviderType.SQLCE)
                {
                    for (int x = 0; x < 40; x++) //Max 20 seconds, but we usually should complete before then.
                    {
                        if (bNewQuote)
                        {
                            if (QuoteExists(oQD.QuotationID))
                            {
                                break;
                            }
                        }
                        else if (QuoteDataExists(oQD))
                        {
                            break;
                        }
                        Thread.Sleep(500);
                    }
                }

                return bReturn;
            }
		}

        /// <summary>
        /// Uses positional ? placeholders, so parameters must be added in exactly this column
        /// order.
        /// </summary>
        private const string cQuotesToQuotesSaveSQL = "INSERT INTO QuotesToQuotes (ParentQuoteID, ChildQuoteID, Comment, ParentQuoteNumber, ChildQuoteNumber, ChildType) " +
            "VALUES (?, ?, ?, ?, ?, ?)";
        /// <summary>
        /// Returns the ChildQuoteID of every QuotesToQuotes row whose parent is parentQuoteID, in
        /// reader order. The list is empty when there are none. The query runs inside ppTrans, so
        /// it sees the transaction's uncommitted changes.
        /// </summary>
        private List<Guid> GetChildQuoteIDsFromParentQuoteID(Guid parentQuoteID, DbConnection ppCon, DbTransaction ppTrans) {

            List<Guid> childQuoteIDs = new List<Guid>();

            string sqlSelect = "Select QTQ.ChildQuoteID From QuotesToQuotes QTQ Where ParentQuoteID = ?";
            using (DbCommand cmDB = DBFactory.GetCommand(m_eCenterpointDBType, sqlSelect, ppCon, ppTrans)) {
                cmDB.CommandType = CommandType.Text;
                cmDB.CommandText = sqlSelect;
                DbParameter paramRoot = DBFactory.GetParameter(m_eCenterpointDBType);
                paramRoot.DbType = DbType.Guid;
                paramRoot.Value = parentQuoteID;
                cmDB.Parameters.Add(paramRoot);

                using (DbDataReader drQuotes = cmDB.ExecuteReader()) {
                    while (drQuotes.Read()) {
                        childQuoteIDs.Add(drQuotes.GetGuid(0));
                    }
                }
            }
            
            return childQuoteIDs;
        }

        /// <summary>
        /// The existing child IDs are read before anything is deleted. When updateChildren is true,
        /// the rows where the quote is parent are deleted and quote.ChildQuotes is the target list.
        /// Otherwise, the rows where the quote is child are deleted and quote.ParentQuotes is the
        /// target. Pre-delete IDs that are not among quote.ChildQuotes are appended to the target
        /// list with ChildType None, and every entry is then inserted. For example, a table holding
        /// children {X,Y} and ChildQuotes {Y,Z} produces rows for Y, Z and X in the children pass.
        /// </summary>
        private void UpdateQuoteChildrenOrParentRelationships(clsQuotation quote, DbConnection pplusConn, DbTransaction myTrans, bool updateChildren) {

            // get the existing children so we can add only new children
            List<Guid> existingQuoteRelationships = GetChildQuoteIDsFromParentQuoteID(quote.QuotationID, pplusConn, myTrans);
            QuoteRelationShipList quoteRelationships = new QuoteRelationShipList();
            if (updateChildren) {
                DeleteExistingQuoteChildren(quote.QuotationID, pplusConn, myTrans);
                quoteRelationships = quote.ChildQuotes;
            }
            else {
                DeleteExistingQuoteParents(quote.QuotationID, pplusConn, myTrans);
                quoteRelationships = quote.ParentQuotes;
            }

            // remove all children already in table
            foreach (QuoteRelationShip quoteRelationShip in quote.ChildQuotes) {
                if (existingQuoteRelationships.Contains(quoteRelationShip.ChildID)) {
                    existingQuoteRelationships.Remove(quoteRelationShip.ChildID);
                }
            }

            // add all existing relationships.
            foreach (Guid guid in existingQuoteRelationships) {
                QuoteRelationShip quoteRelationShip = new QuoteRelationShip();
                quoteRelationShip.ChildID = guid;
                quoteRelationShip.ParentID = quote.QuotationID;
                quoteRelationShip.ParentQuoteNumber = quote.QuoteNumber;
                quoteRelationShip.ChildType = ChildQuoteTypes.None;
                quoteRelationships.Add(quoteRelationShip);
            }

            // addthe new ones.
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cQuotesToQuotesSaveSQL, pplusConn)) {

                cmd.Transaction = myTrans;
                cmd.CommandType = CommandType.Text;
                DbParameter paramParentQuoteID = DBFactory.GetParameter(m_eCenterpointDBType);
                DbParameter paramChildQuoteID = DBFactory.GetParameter(m_eCenterpointDBType);
                DbParameter paramComment;
                // Only SqlServer gets an NText parameter for Comment. Other providers use
                // DbType.String.
                if (m_eCenterpointDBType == DataProviderType.SqlServer) { 
			        paramComment= DBFactory.GetParameter(m_eCenterpointDBType, SqlDbType.NText);
                }
                else {
                    paramComment = DBFactory.GetParameter(m_eCenterpointDBType);
                    paramComment.DbType = DbType.String;
                }
                DbParameter paramParentQuoteNumber = DBFactory.GetParameter(m_eCenterpointDBType);
                DbParameter paramChildQuoteNumber = DBFactory.GetParameter(m_eCenterpointDBType);
                DbParameter paramRelationshipType = DBFactory.GetParameter(m_eCenterpointDBType);

                paramParentQuoteID.DbType = DbType.Guid;
                paramChildQuoteID.DbType = DbType.Guid;
                paramParentQuoteNumber.DbType = DbType.String;
                paramChildQuoteNumber.DbType = DbType.String;
                paramRelationshipType.DbType = DbType.Int16;
                cmd.Parameters.Add(paramParentQuoteID);
                cmd.Parameters.Add(paramChildQuoteID);
                cmd.Parameters.Add(paramComment);
                cmd.Parameters.Add(paramParentQuoteNumber);
                cmd.Parameters.Add(paramChildQuoteNumber);
                cmd.Parameters.Add(paramRelationshipType);


                foreach (QuoteRelationShip quoteRelationShip in quoteRelationships) {
                    paramParentQuoteID.Value = quoteRelationShip.ParentID;
                    paramChildQuoteID.Value = quoteRelationShip.ChildID;
                    // A null or empty comment or quote number, and a ChildType of None, are all
                    // stored as NULL.
                    if (!String.IsNullOrEmpty(quoteRelationShip.Comment)) {
                        paramComment.Value = quoteRelationShip.Comment;
                    }
                    else {
                        paramComment.Value = DBNull.Value;
                    }
                    if (!String.IsNullOrEmpty(quoteRelationShip.ParentQuoteNumber)) {
                        paramParentQuoteNumber.Value = quoteRelationShip.ParentQuoteNumber;
                    }
                    else {
                        paramParentQuoteNumber.Value = DBNull.Value;
                    }
                    if (!String.IsNullOrEmpty(quoteRelationShip.ChildQuoteNumber)) {
                        paramChildQuoteNumber.Value = quoteRelationShip.ChildQuoteNumber;
                    }
                    else {
                        paramChildQuoteNumber.Value = DBNull.Value;
                    }
                    if (quoteRelationShip.ChildType != ChildQuoteTypes.None) {
                        // A non-None ChildType is assigned as its enum value to the Int16
                        // parameter.
                        paramRelationshipType.Value = quoteRelationShip.ChildType;
                    }
                    else {
                        paramRelationshipType.Value = DBNull.Value;
                    }
                    cmd.CommandText = cQuotesToQuotesSaveSQL;
                    cmd.ExecuteNonQuery();
                }
            }
        }

        // remove existing children and update QuotesToQuotes
        private void DeleteExistingQuoteChildren(Guid ParentID, DbConnection pplusConn, DbTransaction myTrans) {
            // Deletes every QuotesToQuotes row whose parent is ParentID, inside the caller's
            // transaction.
            string sqlDelete = "delete from quotestoquotes where parentquoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ParentID);
            DbCommand oCMDDelete = DBFactory.GetCommand(m_eCenterpointDBType, sqlDelete, pplusConn);
            oCMDDelete.Transaction = myTrans;
            oCMDDelete.ExecuteNonQuery();
        }

        private void DeleteExistingQuoteParents(Guid ChildID, DbConnection pplusConn, DbTransaction myTrans) {
            // Deletes every QuotesToQuotes row whose child is ChildID, inside the caller's
            // transaction.
            string sqlDelete = "delete from quotestoquotes where childquoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ChildID);
            DbCommand oCMDDelete = DBFactory.GetCommand(m_eCenterpointDBType, sqlDelete, pplusConn);
            oCMDDelete.Transaction = myTrans;
            oCMDDelete.ExecuteNonQuery();
        }

        /// <summary>
        /// Returns true when at least one QuotesToQuotes row matches both IDs. The reader is closed
        /// before returning.
        /// </summary>
        private bool QuoteRealationShipRecordExists(Guid ParentID, Guid ChildID, DbConnection pplusConn, DbTransaction myTrans) {
            bool returnVal = false;

            string sqlExistingRow = "select ParentQuoteID from QuotesToQuotes where ParentQuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ParentID) + " and ChildQuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ChildID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlExistingRow, pplusConn, myTrans);
            cmd.CommandType = System.Data.CommandType.Text;

            DbDataReader drcntr = cmd.ExecuteReader();
            if (drcntr.Read()) {
                returnVal = true;
            }

            drcntr.Close();

            return returnVal;
        }

        private clsQuotation LoadQuoteFile(string FileNameAndPath) {

            // The path is passed to Encryption.Decrypt, and the result is Base64-decoded, inflated
            // by DeflateStream, and turned into a string for LoadSerialization. A missing file
            // returns null.
            if (File.Exists(FileNameAndPath)) {
                string fileContent = Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(DeflateStream.UncompressBuffer(Convert.FromBase64String(new CommonLibrary.Security.Encryption().Decrypt(FileNameAndPath))));

                clsQuotation retQuote = new clsQuotation();
                retQuote.LoadSerialization(fileContent);
                return retQuote;
            }

            return null;
        }

        private clsQuotation LoadQuoteFile(Guid QuoteID, bool LoadLines, bool LoadUnitConfigurationForAllLines) {

            bool fileNotFound = false;
            // The not-found flag is discarded; callers only see a null result.
            return LoadQuoteFile(QuoteID, LoadLines, LoadUnitConfigurationForAllLines, ref fileNotFound);
        }

        /// <summary>
        /// First looks for a single file named by the Guid directly under msSavePath, which is
        /// loaded without line files or fileNotFound handling. Otherwise it loads from the
        /// directory named Guid plus "-D\". For an id {id}, the paths tried are msSavePath+"{id}"
        /// and then msSavePath+"{id}-D\"+"{id}", with LoadingFromCache false.
        /// </summary>
        private clsQuotation LoadQuoteFile(Guid QuoteID, bool LoadLines, bool LoadUnitConfigurationForAllLines, ref bool fileNotFound) {

            LoadError = null;

            string sFileName = QuoteID.ToString();
            if (File.Exists(msSavePath + sFileName)) {
                return LoadQuoteFile(msSavePath + sFileName);
            }
            else {
                string dirMissingEncryption = sFileName + "-D\\";
                return LoadQuoteFile(msSavePath + dirMissingEncryption, sFileName, LoadLines, false, LoadUnitConfigurationForAllLines, ref fileNotFound);
            }
        }

        private clsQuotation LoadQuoteFile(string sPathToFile, string sFileName, bool LoadLines, bool LoadingFromCache, bool LoadUnitConfigurationForAllLines) {

            bool fileNotFound = false;
            // The not-found flag is discarded here as well.
            return LoadQuoteFile(sPathToFile, sFileName, LoadLines, LoadingFromCache, LoadUnitConfigurationForAllLines, ref fileNotFound);
        }

        /// <summary>
        /// Uses shared instance state (m_oQuote, LoadingLines, m_iProcessCount, m_oQuoteLineThread,
        /// LoadError) that worker threads also touch, so two loads must not overlap on the same
        /// instance. Sets fileNotFound and returns null when the quote file is missing.
        /// </summary>
        private clsQuotation LoadQuoteFile(string sPathToFile, string sFileName, bool LoadLines, bool LoadingFromCache, bool LoadUnitConfigurationForAllLines, ref bool fileNotFound) {

            List<Thread> currentThreads = new List<Thread>();

            LoadError = null;

            string data = null;
            clsQuotation retQuote = null;
            if (File.Exists(sPathToFile + sFileName)) {
                
                data = Zip.UnZipData(File.ReadAllBytes(sPathToFile + sFileName), cPassword);
                retQuote = new clsQuotation();
                retQuote.LoadSerialization(data);

                if (LoadLines && Directory.Exists(sPathToFile + sLines)) {
                    // (see QuoteLineThread.GetNextQuoteLineData for ending logic)
                    string[] fileList = Directory.GetFiles(sPathToFile + sLines);
                    //never create threads for nothing.
                    if (fileList.Length > 0) {
                        string drawingBaseDirectory;
                        // Drawing file names are computed once and handed to the shared thread
                        // object for all workers.
                        List<string> possibleDrawingFileNames = GetPossibleDrawingFileNames(retQuote.QuotationID, LoadingFromCache, out drawingBaseDirectory);

                        // m_oQuote is set before any worker starts, because the final quote is
                        // taken from this field after the workers finish.
                        m_oQuote = retQuote;
                        LoadingLines = true;
                        m_iProcessCount = 0;
                        m_oQuoteLineThread = new QuoteLineThread();
                        m_oQuoteLineThread.LoadingFromCache = LoadingFromCache;
                        m_oQuoteLineThread.DrawingBaseDirectory = drawingBaseDirectory;
                        m_oQuoteLineThread.DrawingFileNames = possibleDrawingFileNames;
                        m_oQuoteLineThread.LoadUnitConfigurationForAllLines = LoadUnitConfigurationForAllLines;

                        // Worker count is the file count divided by 5, kept between 1 and 5. For
                        // example, 3 files give 0 and become 1, 12 files give 2, and 40 files give
                        // 8 and are capped at 5.
                        int num = System.Math.Abs(fileList.Length / 5);
                        if (num == 0) {
                            num++;
                        }
                        else if (num > 5) {
                            num = 5; // max number of processing threads
                        }

                        // add some threads to process the line item load with
                        for (int i = 0; i < num; i++) {
                            Thread T = new Thread(new ThreadStart(LoadLineDataThread));
                            T.Name = "LoadLineDataThread";
                            // Each worker uses the caller's CurrentCulture, so culture-dependent
                            // parsing and formatting match the calling thread.
                            T.CurrentCulture = CultureInfo.CurrentCulture;
                            currentThreads.Add(T);
                            T.Start();
                        }

                        // start loading line items
                        foreach (string file in fileList) {
                            // The file name must parse as a Guid. Files with other names fail in
                            // the constructor and are skipped without error.
                            string id = Path.GetFileName(file);
                            Guid lID = Guid.Empty;
                            try { lID = new Guid(id); }
                            catch { }

                            if (lID != Guid.Empty) {
                                QuoteLineData Q = new QuoteLineData();
                                Q.LineItemMasterID = lID;
                                Q.LineItemMasterFileName = file;
                                m_oQuoteLineThread.AddData(Q);
                            }
                        }
                    }

                    // LoadingLines is cleared only after every line file has been queued.
                    LoadingLines = false;
                }
            }
            else {
                fileNotFound = true;
            }

            // wait for LoadLineDataThread threads to finish
            if ((m_oQuoteLineThread != null) && (LoadError == null)) {
                while ((m_oQuoteLineThread.Running || ProcessCount > 0) && LoadError == null) {
                    Thread.Sleep(50);
                }
            }

            // Each still-running worker gets 50 ms to join before it is aborted. Exceptions from
            // Join or Abort are ignored.
            foreach (Thread thread in currentThreads) {
                try {
                    if ((thread != null) && thread.IsAlive) {
                        if (!thread.Join(50)) {
                            thread.Abort();
                        }
                    }
                }
                catch {
                }
            }

            // refill quote from the working quote filled by the threads
            if (m_oQuote != null) {
                retQuote = m_oQuote;
                retQuote.Sort();
            }

            // Resetting the shared fields lets the next load start without the previous quote or
            // line thread.
            m_oQuote = null;

            //------------------------------------------------------------
            // Clean up thread and error return
            // Return the quote
            //------------------------------------------------------------

            m_oQuoteLineThread = null;

            // A worker's error is rethrown as a plain Exception whose message joins the original
            // message, source and stack trace, so the original exception type is lost.
            if (LoadError != null) {
                // handle thread death if thats the deal
                throw new Exception(LoadError.Message + LoadError.Source + LoadError.StackTrace);
            }
            return retQuote;
        }
        #endregion

    }
}
