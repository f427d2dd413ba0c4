/*
 * Removes a client's rows from several SQL Server tables, and loads dealer-integration quotes,
 * verifies user credentials and updates quote flags, all as members of the partial
 * RemoteDataAccessSQL class. The delete helpers all work on a connection and transaction supplied
 * by the caller. The specialised helpers first clear dependent tables that are reached through the
 * client's parent rows, then fall back to the generic delete by client ID, which can optionally
 * capture the deleted IDs beforehand. The public overrides run their stored procedures inside
 * m_oRetry.ExecuteWithRetry. Loading a quote reads its header row, picks V1 or V2 procedures from
 * the quote's schema version, then loads payments and line item masters, and each master loads its
 * own line items.
 */
using ZALDETIA.DealerIntegration.Framework;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.Caching;
using System.Threading.Tasks;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon.Encryption;
using Newtonsoft.Json.Linq;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Delete Client Support functionality

        /// <summary>
        /// Triggers the delete for the table(s) associated with a client's data.
        /// </summary>
        /// <param name="conn">The connection.</param>
        /// <param name="trans">The transaction.</param>
        /// <param name="clientID">The client's identifier.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="clientIdColumn">The ClientIDColumn.</param>
        /// <returns></returns>
        private async Task<DeleteClientTableResult> DeleteClientDataFromTableAsync(SqlConnection conn, SqlTransaction trans, Guid clientID, string tableName, string clientIdColumn = "ClientID")
        {
            // Holds the table name and, after the delete, the affected row count; a client with no
            // rows in the table gives a count of 0, not an error.
            DeleteClientTableResult tableResult = new DeleteClientTableResult(tableName);

            //Setup the Command and its parameter.
            string commandText = $@"DELETE FROM {tableName}
                                WHERE {clientIdColumn} = @ClientID";
            // Table and column names cannot be SQL parameters, so they are placed into the text
            // directly and only the client ID is bound; every caller shown passes fixed names. The
            // command joins the caller's transaction, so this delete commits or rolls back
            // together with the rest of the client removal.
            using (SqlCommand command = new SqlCommand(commandText, conn, trans))
            {
                command.Parameters.AddWithValue("@ClientID", clientID);
                // RecordCount is the number of rows the DELETE removed, e.g. 3 if the client owned
                // three rows in the table.
                tableResult.RecordCount = await command.ExecuteNonQueryAsync();
            }

            return tableResult;
        }

		/// <summary>
        /// Triggers the delete for the table(s) associated with a client's data and the output version of removing the data
        /// </summary>
        /// <param name="conn">The connection.</param>
        /// <param name="trans">The transaction.</param>
        /// <param name="clientID">The client's identifier.</param>
        /// <param name="tableName">Name of the table.</param>
        /// <param name="identifierColumn">The unique identifier column used for records that will be removed.</param>
        /// <param name="clientIdColumn">The ClientIDColumn.</param>
        /// <returns></returns>
        private async Task<DeleteClientTableResult> DeleteClientDataFromTableWithOutputAsync(SqlConnection conn, SqlTransaction trans, Guid clientID, string tableName, string identifierColumn, string clientIdColumn = "ClientID")
        {
            // Collects the identifiers of the rows about to go, so the result can report which
            // records were removed and not only how many.
            List<Guid> idList = new List<Guid>();

            //Store off the output for deleted record IDs
            string selectCommand = $@"SELECT {identifierColumn} FROM {tableName}
                                WHERE {clientIdColumn} = @ClientID";

            // The SELECT runs first, in the same transaction and with the same filter as the later
            // DELETE, so the captured IDs match the rows that are then deleted.
            using (SqlCommand command = new SqlCommand(selectCommand, conn, trans))
            {
                command.Parameters.AddWithValue("@ClientID", clientID);
                // The reader is disposed before the delete runs; a SqlConnection allows only one
                // open reader at a time unless multiple active result sets are enabled, so leaving
                // it open would make the next command fail.
                using (var reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        // GetGuid(0) requires the identifier column to be a uniqueidentifier; a
                        // column of any other type throws here.
                        idList.Add(reader.GetGuid(0));
                    }
                }
            }

            //Remove the data via the Generic Method
            DeleteClientTableResult tableResult = await DeleteClientDataFromTableAsync(conn, trans, clientID, tableName, clientIdColumn);
            // The IDs are appended after the generic delete returns, so RecordCount and
            // DeletedRecordIDs come from two separate statements.
            tableResult.DeletedRecordIDs.AddRange(idList);

            return tableResult;
        }

        /// <summary>
        /// Resolves the relationship between the TwoStepCompany table and the TwoStepCompanyDiscounts table.
        /// </summary>
        /// <param name="conn">The connection.</param>
        /// <param name="trans">The transaction.</param>
        /// <param name="clientID">The client's identifier.</param>
        /// <returns></returns>
        private async Task<DeleteClientTableResult> DeleteTwoStepCompaniesForClientAsync(SqlConnection conn, SqlTransaction trans, Guid clientID)
        {
            //First Remove data from TwoStepCompanyDiscounts for this Client using TwoStep Company
            string removeDiscountsCommandText = @" DELETE FROM TwoStepCompanyDiscounts
                                WHERE TwoStepCompanyID IN (
                                            SELECT TwoStepCompanyID 
                                            FROM TwoStepCompany 
                                            WHERE ClientID = @ClientID);";
            // Discount rows are removed before their TwoStepCompany parents because the subquery
            // finds them through TwoStepCompany.ClientID; deleting the parents first would leave
            // these rows unmatched and still in place.
            using (SqlCommand command = new SqlCommand(removeDiscountsCommandText, conn, trans))
            {
                command.Parameters.AddWithValue("@ClientID", clientID);
                // The affected count here is discarded; the returned result covers only the
                // TwoStepCompany table.
                await command.ExecuteNonQueryAsync();
            }

            //Now process the client data via the standard mechanism
            return await DeleteClientDataFromTableAsync(conn, trans, clientID, "TwoStepCompany", "ClientID");
        }

        /// <summary>
        /// Resolves the relationship between the ClientShippingAddresses table and other tables tied into it through the Relationship relation.
        /// </summary>
        /// <param name="conn">The connection.</param>
        /// <param name="trans">The transaction.</param>
        /// <param name="clientID">The client's identifier.</param>
        /// <param name="outputRequested">Flag to indicate if Output is required</param>
        /// <returns></returns>
        private async Task<DeleteClientTableResult> DeleteShippingAddressesForClientsAsync(SqlConnection conn, SqlTransaction trans, Guid clientID, bool outputRequested)
        {
            //First Remove data from the dependent tables
            string removeDependentsCommandText = @" DELETE DCSA
                                FROM Discounts2ClientsShipAddresses DCSA
                                INNER JOIN ClientsShipAddresses CSA on DCSA.ClientShipAddressID = CSA.ID
                                WHERE CSA.ClientID = @CLIENTID;

		                        DELETE CSADE
                                FROM ClientShipAddrDiscountEffectiveDates CSADE
                                INNER JOIN ClientsShipAddresses CSA on CSADE.ClientShipAddrID = CSA.ID
                                WHERE CSA.ClientID = @CLIENTID;

		                        DELETE CSASM
                                FROM ClientShippingAddrToShipMethod CSASM
                                INNER JOIN ClientsShipAddresses CSA on CSASM.ClientShipAddrID = CSA.ID
                                WHERE CSA.ClientID = @CLIENTID;";
            // All three dependent tables are reached by joining ClientsShipAddresses on the client
            // ID, so they must be cleared in this batch before the address rows go; afterwards the
            // joins would match nothing.
            using (SqlCommand command = new SqlCommand(removeDependentsCommandText, conn, trans))
            {
                command.Parameters.AddWithValue("@ClientID", clientID);
                // One parameter serves all three statements in the batch, and their counts are
                // discarded, so the result reports only ClientsShipAddresses.
                await command.ExecuteNonQueryAsync();
            }

            //Now process the client data via the standard mechanism
            if (outputRequested)
            {
                // With output requested, the ID of each removed address is captured as well,
                // through the select-then-delete helper.
                return await DeleteClientDataFromTableWithOutputAsync(conn, trans, clientID, "ClientsShipAddresses", "ID", "ClientID");
            }
            else
            {
                return await DeleteClientDataFromTableAsync(conn, trans, clientID, "ClientsShipAddresses", "ClientID");
            }
        }

        #endregion Delete Client Support functionality

        /// <summary>
        /// Loads a quote with pending quotes left out, by passing false to the three-argument
        /// overload.
        /// </summary>
        public override bool LoadIntegrationQuoteInfo(ref ZALDETIA.DealerIntegration.Framework.StandardQuote quote, object additionalSettings)
        {
            return LoadIntegrationQuoteInfo(ref quote, additionalSettings, false);
        }

        /// <summary>
        /// Fills quoteinput from the database and returns true when the header row is found; with
        /// no row, the quote stays as it was passed in and false is returned.
        /// </summary>
        public override bool LoadIntegrationQuoteInfo(ref ZALDETIA.DealerIntegration.Framework.StandardQuote quoteinput, object additionalSettings, bool includePendingQuotes)
        {
            // A ref parameter cannot be used inside a lambda, so the quote is copied to a local,
            // filled inside the retry delegate and written back afterwards.
            ZALDETIA.DealerIntegration.Framework.StandardQuote quote = quoteinput;
            bool quoteLoaded = m_oRetry.ExecuteWithRetry((ppconn) =>
            {
                QuoteRowSchemaVersions version;
                SqlDataReader ppreader = null;
                string quoteStoredProcedure;
                bool useNewVersion;
                bool dataReturned = false;
                Dictionary<string, string> settings = null;

                // Only VersionTwo selects the V2 procedures; any other version value, here and
                // again when line item masters are loaded, falls back to V1.
                version = GetQuoteSchemaVersion(quote.QuoteID);
                useNewVersion = version == QuoteRowSchemaVersions.VersionTwo;

                // Settings are parsed from the text form of additionalSettings; when it is null,
                // settings stays null and is passed on unchanged to the line item master load.
                if (additionalSettings != null)
                    settings = GetSettingsDictionary(additionalSettings.ToString());

                if (useNewVersion)
                    quoteStoredProcedure = "LoadIntegrationQuoteV2";
                else
                    quoteStoredProcedure = "LoadIntegrationQuoteV1";

                // The procedure name comes from the schema version chosen above, and the
                // include-pending flag is passed straight through.
                SqlCommand ppcomm = new SqlCommand(quoteStoredProcedure, ppconn);
                ppcomm.CommandTimeout = CommandTimeOut;
                ppcomm.CommandType = CommandType.StoredProcedure;
                ppcomm.Parameters.AddWithValue("@QuoteID", quote.QuoteID);
                ppcomm.Parameters.AddWithValue("@IncludePendingQuotes", includePendingQuotes);
                ppreader = ppcomm.ExecuteReader();

                // Only the first row is read; each header column is copied only when it is not
                // NULL, so a NULL column leaves the quote's existing value in place.
                if (ppreader.Read())
                {
                    //ppreader["QuoteID"] is not needed for anything
                    //ppreader["PriceDate"] is not needed for anything

                    if (ppreader["ClientID"] != DBNull.Value)
                        quote.ClientID = (Guid)ppreader["ClientID"];
                    if (ppreader["UserID"] != DBNull.Value)
                        quote.UserID = (Guid)ppreader["UserID"];
                    if (ppreader["QuoteNumber"] != DBNull.Value)
                        quote.QuoteNumber = ppreader["QuoteNumber"].ToString();
                    if (ppreader["TaxCode"] != DBNull.Value)
                        quote.TaxCode = ppreader["TaxCode"].ToString();
                    if (ppreader["CreationDate"] != DBNull.Value)
                        quote.CreationDate = (DateTime)ppreader["CreationDate"];
                    if (ppreader["OrderDate"] != DBNull.Value)
                        quote.OrderDate = (DateTime)ppreader["OrderDate"];
                    if (ppreader["LastServerUpdate"] != DBNull.Value)
                        quote.LastServerUpdate = (DateTime)ppreader["LastServerUpdate"];
                    if (ppreader["DateRequested"] != DBNull.Value)
                        quote.RequestDate = (DateTime)ppreader["DateRequested"];
                    if (ppreader["ShipDate"] != DBNull.Value)
                        quote.ShipDate = (DateTime)ppreader["ShipDate"];
                    if (ppreader["IntegrationID"] != DBNull.Value)
                        quote.IntegrationID = ppreader["IntegrationID"].ToString();
                    if (ppreader["PayTermsCode"] != DBNull.Value)
                        quote.PayTermsCode = ppreader["PayTermsCode"].ToString();
                    if (ppreader["PONumber"] != DBNull.Value)
                        quote.PONumber = ppreader["PONumber"].ToString();
                    if (ppreader["DealerPONumber"] != DBNull.Value)
                        quote.DealerPONumber = ppreader["DealerPONumber"].ToString();
                    if (ppreader["ProjectName"] != DBNull.Value)
                        quote.ProjectName = ppreader["ProjectName"].ToString();
                    if (ppreader["QuoteName"] != DBNull.Value)
                        quote.QuoteName = ppreader["QuoteName"].ToString();
                    if (ppreader["SalesRepCode"] != DBNull.Value)
                        quote.SalesRepCode = ppreader["SalesRepCode"].ToString();
                    if (ppreader["ShippingBranch"] != DBNull.Value)
                        quote.ShippingBranch = ppreader["ShippingBranch"].ToString();
                    if (ppreader["ShippingMethod"] != DBNull.Value)
                        quote.ShippingMethod = ppreader["ShippingMethod"].ToString();
                    if (ppreader["ShippingZone"] != DBNull.Value)
                        quote.ShippingZone = ppreader["ShippingZone"].ToString();
                    if (ppreader["ClientIntegrationID"] != DBNull.Value)
                        quote.ClientIntegrationID = ppreader["ClientIntegrationID"].ToString();
                    if (ppreader["ClientName"] != DBNull.Value)
                        quote.ClientName = ppreader["ClientName"].ToString();
                    if (ppreader["UserName"] != DBNull.Value)
                        quote.UserName = ppreader["UserName"].ToString();
                    if (ppreader["CurrencyName"] != DBNull.Value)
                        quote.CurrencyName = ppreader["CurrencyName"].ToString();
                    if (ppreader["Status"] != DBNull.Value)
                    {
                        int i = 0;
                        // A status that does not parse as an integer becomes 0, because TryParse
                        // sets its out value to 0 on failure; e.g. "3" gives 3 and "abc" gives 0.
                        int.TryParse(ppreader["Status"].ToString(), out i);
                        quote.Status = i;
                    }

                    // get XML fields depending on quote version
                    if (useNewVersion)
                    {
                        // V2 stores these XML fields as compressed bytes, which are unzipped back
                        // to text; V2 also carries the project owner XML, which the V1 branch
                        // never sets.
                        if (ppreader["QuoteHeaderComp"] != DBNull.Value)
                            quote.QuoteHeaderXML = Zip.UnZipData((byte[])ppreader["QuoteHeaderComp"]);

                        if (ppreader["ContactComp"] != DBNull.Value)
                            quote.ContactXML = Zip.UnZipData((byte[])ppreader["ContactComp"]);

                        if (ppreader["ProjectOwnerComp"] != DBNull.Value)
                            quote.ProjectOwnerXML = Zip.UnZipData((byte[])ppreader["ProjectOwnerComp"]);
                    }
                    else
                    {
                        // uncompressed version
                        if (ppreader["QuoteHeader"] != DBNull.Value)
                            quote.QuoteHeaderXML = ppreader["QuoteHeader"].ToString();

                        if (ppreader["Contact"] != DBNull.Value)
                            quote.ContactXML = ppreader["Contact"].ToString();
                    }


                    // Columns past the first STD_QUOTE_FIELDS are treated as extras: each non-NULL
                    // one becomes an AdditionalField named after its column, with its value as
                    // text. When no extra columns come back, AdditionalFields is left untouched.
                    int fieldCount = ppreader.FieldCount;
                    if (fieldCount > STD_QUOTE_FIELDS)
                    {
                        AdditionalFieldList afl = new AdditionalFieldList();
                        for (int fld = STD_QUOTE_FIELDS; fld < fieldCount; fld++)
                        {
                            if (ppreader[fld] != DBNull.Value)
                            {
                                ZALDETIA.DealerIntegration.Framework.AdditionalField field = new ZALDETIA.DealerIntegration.Framework.AdditionalField();
                                field.FieldName = ppreader.GetName(fld);
                                field.Value = ppreader[fld].ToString();
                                afl.Add(field);
                            }
                        }

                        quote.AdditionalFields = afl;
                    }

                    // The reader must be closed before payments and line item masters are queried
                    // on the same connection, since a connection serves only one open reader at a
                    // time without multiple active result sets.
                    ppreader.Close();

                    quote.QuotePayments = GetAllIntegrationQuotePayments(quote.QuoteID, ppconn);
                    // The schema version and parsed settings from above decide which procedure the
                    // line item masters use and which optional drawing and configuration columns
                    // they request.
                    quote.LineItemMasters = GetAllIntegrationLineItemMasters(quote.QuoteID, ppconn, version, settings);

                    dataReturned = true;
                }

                return dataReturned;
            } );
            // Copies the filled local back to the caller's reference, which the lambda could not
            // do itself.
            quoteinput = quote;
            return quoteLoaded;
        }

        /// <summary>
        /// Returns true and sets userID to the matched user when the procedure returns a row for
        /// the name and hashed password; otherwise sets userID to Guid.Empty and returns false.
        /// </summary>
        public override bool VerifyUserCredentials(string userName, string password, ref Guid userID)
        {
            // Copied to a local because the lambda cannot use the ref parameter; it is written
            // back at the end.
            Guid userIDtemp = userID;
            bool credentialsVerified = m_oRetry.ExecuteWithRetry((ppconn) =>
            {
                SqlDataReader ppreader = null;
                bool userNameFound = false;

                byte[] userSalt = null;
                byte[] hashedUserPassword = null;

                //Get a user's Salt from SQL If there is a salt to get.
                userSalt = GetSavedSaltForUser(userName, ppconn);

                //If userSalt is null, then the user really doesn't exist, figure that out in the sql layer.
                if (userSalt != null)
                    hashedUserPassword = Hash.HashCenterPointUserPasswordToBytes(userSalt, password);

                // The plain password is never sent; only the salted hash goes to the procedure, or
                // null when no salt was found.
                SqlCommand ppcomm = new SqlCommand("VerifyUserCredentials", ppconn);
                    ppcomm.CommandTimeout = CommandTimeOut;
                    ppcomm.CommandType = CommandType.StoredProcedure;
                    ppcomm.Parameters.AddWithValue("@UserName", userName);
                    ppcomm.Parameters.AddWithValue("@HashedPassword", hashedUserPassword);
                    using (ppreader = ppcomm.ExecuteReader())
                    {
                        if (ppreader.Read())
                        {
                            // The first column of the first row is taken as the user ID; any
                            // further rows are ignored.
                            userIDtemp = ppreader.GetGuid(0); // read the userID
                            userNameFound = true;
                        }
                        else
                            userIDtemp = Guid.Empty;
                    }

                return userNameFound;
            } );
            userID = userIDtemp;
            return credentialsVerified;
        }

        /// <summary>
        /// Returns true once the procedure has run; the rows changed are not checked, so a quote ID
        /// that matches nothing still gives true.
        /// </summary>
        public override bool UpdateQuoteDealerIntegrationFlag(Guid quoteID, int dealerIntegrationFlag)
        {
            return m_oRetry.ExecuteWithRetry((ppconn) =>
            {
                SqlCommand ppcomm = new SqlCommand("UpdateQuoteDealerIntegrationFlag", ppconn);
                ppcomm.CommandTimeout = CommandTimeOut;
                ppcomm.CommandType = CommandType.StoredProcedure;
                ppcomm.Parameters.AddWithValue("@QuoteID", quoteID);
                ppcomm.Parameters.AddWithValue("@DealerIntegrationFlag", dealerIntegrationFlag);
                ppcomm.ExecuteNonQuery();

                return true;
            } );
        }

        public override void UpdateQuoteErrorStatusAndMessage(Guid quoteID, QuoteErrors errorStatus, string errorStatusMessage)
        {
            // Uses the overload that also supplies a transaction, and hands both the connection
            // and the transaction to the static helper that performs the update.
            m_oRetry.ExecuteWithRetry((ppconn, pptrans) =>
            {
                RemoteDataAccessSQLStatic.UpdateQuoteErrorStatusAndMessage(quoteID, errorStatus, errorStatusMessage, CommandTimeOut, ppconn, pptrans);
            } );
        }

        public override List<Guid> GetQuotesForUserByDealerFlag(Guid userID, int quoteStatus, int dealerIntegrationFlag, DateTime minimumOrderDate)
        {
            // Defaults the pending integration time limit to 24, which the other overload sends
            // because it is greater than zero.
            return GetQuotesForUserByDealerFlag(userID, quoteStatus, dealerIntegrationFlag, minimumOrderDate, 24);
        }
        public override List<Guid> GetQuotesForUserByDealerFlag(Guid userID, int quoteStatus, int dealerIntegrationFlag, DateTime minimumOrderDate, int pendingIntegrationTimeLimit)
        {
            return m_oRetry.ExecuteWithRetry((ppconn) =>
            {
                SqlDataReader ppreader = null;
                SqlCommand ppcomm = new SqlCommand("GetQuotesForUserByDealerFlag", ppconn);
                ppcomm.CommandTimeout = CommandTimeOut;
                ppcomm.CommandType = CommandType.StoredProcedure;
                ppcomm.Parameters.AddWithValue("@UserID", userID);
                ppcomm.Parameters.AddWithValue("@QuoteStatus", quoteStatus);
                ppcomm.Parameters.AddWithValue("@DealerIntegrationFlag", dealerIntegrationFlag);
                // SQL Server's datetime type cannot hold dates before 1753, so only dates after
                // noon on 1 January 1753 are sent; DateTime.MinValue, for instance, is not after
                // this bound, so the parameter is left out.
                DateTime dtMinSQL = new DateTime(1753, 1, 1, 12, 0, 0, 0);
                if (minimumOrderDate > dtMinSQL)
                    ppcomm.Parameters.AddWithValue("@MinimumOrderDate", minimumOrderDate);
                // A limit of 0 or less leaves the parameter out altogether.
                if (pendingIntegrationTimeLimit > 0)
                    ppcomm.Parameters.AddWithValue("@PendingIntegrationTimeLimit", pendingIntegrationTimeLimit);
                List<Guid> talist = new List<Guid>();
                // The first column of each row is read as a quote ID; a result with no rows gives
                // an empty list.
                using (ppreader = ppcomm.ExecuteReader())
                {
                    while (ppreader.Read())
                        talist.Add(ppreader.GetGuid(0)); // read the quoteID
                }

                return talist;
            } );
        }

        public override bool PostUpdateQuoteFieldsMessage(
            Guid quoteID,
            Guid userIDtoSkip,
            string quoteNumber,
            clsNameValueList updateFields,
            bool backgroundProcessing,
            bool displayMessageToUser,
            DateTime lastServerUpdate
            )
        {
            return m_oRetry.ExecuteWithRetry((ppconn, pptrans) =>
            {
                // The message body is built from the changed fields and the flags, then posted
                // with a subject built from the quote number, e.g. "Q100" gives "Quote Q100
                // updated fields". The post runs on the connection and transaction that the retry
                // helper supplies, and passes along the user to skip.
                string smsg = CreateUpdateQuoteFieldsMessage(quoteID, quoteNumber, updateFields, backgroundProcessing, displayMessageToUser, lastServerUpdate);
                return PostMessageForQuote(
                     quoteID,
                     smsg,
                     "Quote " + quoteNumber + " updated fields",
                     backgroundProcessing,
                     displayMessageToUser,
                     userIDtoSkip,
                     ppconn, pptrans);
            } );
        }

        /// <summary>
        /// Loads every line item master for a quote on the given connection, using the V2 or V1
        /// procedure, and fills each master with its line items; returns an empty list when the
        /// quote has none.
        /// </summary>
        private StandardLineItemMasterList GetAllIntegrationLineItemMasters(Guid quoteID, SqlConnection pplusConn, QuoteRowSchemaVersions version, Dictionary<string, string> additionalSettings)
        {
            StandardLineItemMasterList ppslimlist;
            StandardLineItemMaster ppslim;
            string lineItemMasterSproc;
            SqlDataReader ppreader = null;
            double dValue = 0;
            int iItemID = 0;
            int iLineNum = 0;

            // The finally block closes the reader even when reading or a nested load throws.
            try
            {
                bool bIncludeDrawings = false;
                bool bIncludeUnitConfigXML = false;
                // Both flags default to false when the setting is absent, and they are sent to the
                // procedure so that drawing and configuration columns are requested only when a
                // flag is true.
                GetAdditionalIntegrationSettingBool(additionalSettings, "IncludeDrawings", ref bIncludeDrawings);
                GetAdditionalIntegrationSettingBool(additionalSettings, "IncludeUnitConfigXML", ref bIncludeUnitConfigXML);
                ppslimlist = new StandardLineItemMasterList();

                // determine schema version and use the proper sproc
                if (version == QuoteRowSchemaVersions.VersionTwo)
                    lineItemMasterSproc = "LoadAllIntegrationLineItemMasterV2";
                else
                    lineItemMasterSproc = "LoadAllIntegrationLineItemMasterV1";


                // The line item master procedure is chosen from the schema version in the same way
                // as the header procedure.
                SqlCommand ppcomm = new SqlCommand(lineItemMasterSproc, pplusConn);
                ppcomm.CommandType = CommandType.StoredProcedure;
                ppcomm.CommandTimeout = CommandTimeOut;
                ppcomm.Parameters.AddWithValue("@QuoteID", quoteID);
                ppcomm.Parameters.AddWithValue("@IncludeDrawingInfo", bIncludeDrawings);
                ppcomm.Parameters.AddWithValue("@IncludeUnitConfigXML", bIncludeUnitConfigXML);
                ppreader = ppcomm.ExecuteReader();
                while (ppreader.Read())
                {
                    ppslim = new StandardLineItemMaster();
                    // iMinFields counts the standard columns; it is reduced below when the
                    // optional drawing or configuration columns were not requested, so the
                    // extra-field scan starts at the right index.
                    int iMinFields = STD_LIM_FIELDS;

                    // handle the unit drawings data
                    // Following Steps:
                    // 1. INITIAL CHECK LOAD THE DIRECTLY SERIALIZED DRAWING (IF NOT PRESENT GO TO STEP 2)
                    // 2. SECONDARY CHECK FOR A UNIT DRAWING HASH AND LOAD IT
                    ppslim.LineItemMasterID = ((Guid)ppreader["LineItemMasterID"]);

                    // Values are parsed through ToString, so a NULL or unparsable value gives 0
                    // for numbers and false for the flags instead of an exception.
                    double.TryParse(ppreader["Quantity"].ToString(), out dValue);
                    ppslim.Quantity = dValue;

                    int.TryParse(ppreader["LineNumber"].ToString(), out iLineNum);
                    ppslim.LineNumber = iLineNum;

                    int.TryParse(ppreader["ItemID"].ToString(), out iItemID);
                    ppslim.ItemID = iItemID;

                    Boolean btemp;
                    Boolean.TryParse(ppreader["Deleted"].ToString(), out btemp);
                    ppslim.Deleted = btemp;
                    Boolean.TryParse(ppreader["Canceled"].ToString(), out btemp);
                    ppslim.Canceled = btemp;
                    if (bIncludeDrawings == true)
                    {
                        // A stored compressed drawing is used directly. Only without one are the
                        // hash and check digit read, and the drawing is then loaded from the hash
                        // only when the hash is non-empty and the check digit is above 0.
                        if (ppreader["UnitDrawingComp"] == DBNull.Value)
                        {
                            // no compressed data, try the unit drawing binary hash
                            string drawingHash = ppreader["UnitDrawingHashCode"].ToString();
                            int drawingHashCheck = 0;
                            int.TryParse(ppreader["UnitDrawingHashCodeCheckDigit"].ToString(), out drawingHashCheck);
                            if (!string.IsNullOrEmpty(drawingHash) && drawingHashCheck > 0)
                                ppslim.SerializedDrawingPrimesNative = LoadUnitDrawingHash(drawingHash, drawingHashCheck);
                        }
                        else
                        {
                            // drawing is stored in compressed form right in the SQL - awesome :)
                            ppslim.SerializedDrawingPrimesNative = (byte[])ppreader["UnitDrawingComp"];
                        }
                    }
                    else
                        iMinFields -= 3;

                    if (bIncludeUnitConfigXML == true)
                    {
                        // Three sources are tried. When both the compressed and plain columns are
                        // NULL, the hash is used; otherwise the compressed bytes are preferred,
                        // and plain text is zipped before it is stored, so UnitConfigurationNative
                        // receives bytes in every branch.
                        if (ppreader["UnitConfigurationComp"] == DBNull.Value && ppreader["UnitConfiguration"] == DBNull.Value)
                        {
                            // no compressed data, try the unit config binary hash
                            string configHash = "";
                            // The check digit starts at -1, and an unparsable value resets it to
                            // -1, so a hash is loaded only with a check digit of 0 or more; unlike
                            // the drawing check, 0 is accepted here.
                            int configHashCheck = -1;
                            if (ppreader["UnitConfigHashCode"] != DBNull.Value)
                                configHash = ppreader["UnitConfigHashCode"].ToString();

                            if (ppreader["UnitConfigHashCodeCheckDigit"] != DBNull.Value)
                            {
                                if (!int.TryParse(ppreader["UnitConfigHashCodeCheckDigit"].ToString(), out configHashCheck))
                                    configHashCheck = -1;
                            }

                            if (!string.IsNullOrEmpty(configHash) && configHashCheck > -1)
                                ppslim.UnitConfigurationNative = LoadUnitConfigHash(configHash, configHashCheck);
                        }
                        else if (ppreader["UnitConfigurationComp"] != DBNull.Value)
                        {
                            // config is stored in compressed form in SQL server! awesome
                            ppslim.UnitConfigurationNative = (byte[])ppreader["UnitConfigurationComp"];
                        }
                        else if (ppreader["UnitConfiguration"] != DBNull.Value)     // could be the pre 4.0 upgraded database
                        {
                            // config is stored in flat text form in SQL server! awesome
                            string unitConfig = ppreader["UnitConfiguration"].ToString();
                            if (!string.IsNullOrEmpty(unitConfig))
                                ppslim.UnitConfigurationNative = Zip.ZipData(unitConfig);
                        }
                    }
                    else
                        iMinFields -= 4;

                    // The 3 and 4 subtracted above match the number of drawing and configuration
                    // columns read in each block; e.g. with neither option, extra fields start 7
                    // positions before STD_LIM_FIELDS. Each non-NULL extra becomes an
                    // AdditionalField named after its column.
                    int fieldCount = ppreader.FieldCount;
                    if (fieldCount > iMinFields)
                    {
                        AdditionalFieldList afl = new AdditionalFieldList();
                        for (int fld = iMinFields; fld < fieldCount; fld++)
                        {
                            if (ppreader[fld] != DBNull.Value)
                            {
                                ZALDETIA.DealerIntegration.Framework.AdditionalField field = new ZALDETIA.DealerIntegration.Framework.AdditionalField();
                                field.FieldName = ppreader.GetName(fld);
                                field.Value = ppreader[fld].ToString();
                                afl.Add(field);
                            }
                        }

                        ppslim.AdditionalFields = afl;
                    }

                    // Line items are loaded while this reader is still open, with no connection
                    // passed in, using the same version, drawing flag and settings.
                    ppslim.LineItems = GetAllIntegrationLineItems(ppslim.LineItemMasterID, version, bIncludeDrawings, additionalSettings);
                    ppslimlist.Add(ppslim);
                }
            }
            finally
            {
                // Closes the reader only if it was opened and is still open; if ExecuteReader
                // failed, ppreader is still null.
                if (ppreader != null && !ppreader.IsClosed)
                    ppreader.Close();
            }

            return ppslimlist;
        }
    }
}
