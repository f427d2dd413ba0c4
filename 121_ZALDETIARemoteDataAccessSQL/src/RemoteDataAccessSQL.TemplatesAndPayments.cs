/*
 * Reads and writes quote templates, quote payments, integration-group account records, client
 * search results and held item types in a SQL Server database, as one part of a partial
 * data-access class. Each public override puts its work in a delegate passed to
 * m_oRetry.ExecuteWithRetry, which supplies the SqlConnection, and a SqlTransaction for the saving
 * methods. Private helpers take that connection so several steps share it. Template loading
 * recurses through child option quotes, and payment saving writes original payments before refunds
 * so that new refunds can point at freshly assigned IDs. Encrypted columns pass through EnCrypt
 * and DeCrypt, and compressed text through Zip.ZipData and Zip.UnZipData.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Web.Compilation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using WeltaRia;
using ZALDETIA.StockUnitDataAccess;
using Microsoft.Win32;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
        #region Template Methods

        /// <summary>
        /// Expects oInfo.Template.QuoteID to be set already, then adds the quote name, the line
        /// items and the child option quotes, each option filled by a recursive call on the same
        /// connection. Each reader is closed before the next command runs, because a SqlConnection
        /// without multiple active result sets allows only one open reader at a time.
        /// </summary>
        private void FillTemplateInfo(TemplateInfo oInfo, SqlConnection conn)
        {
            SqlDataReader reader;
            Guid gQuoteID = oInfo.Template.QuoteID;
            // The name is read only for a quote whose Status is not Deleted; if no row matches,
            // QuoteName keeps whatever value it already had.
            reader = new SqlCommand("SELECT QuoteName FROM Quotes WHERE QuoteID = '" + gQuoteID.ToString() + "'" +
                " AND Status <> '" + Convert.ToInt32(Quotation.QuoteStatus.Deleted).ToString() + "'", conn)
            {
                CommandType = CommandType.Text,
                CommandTimeout = CommandTimeOut
            }.ExecuteReader();
            if (reader.Read())
            {
                oInfo.QuoteName = (string)reader["QuoteName"];

            }
            reader.Close();


            #region Line Items

            // The stored procedure returns one row per line item of the quote, and each row
            // becomes a TemplateLineItemInfo tagged with this quote's ID.
            SqlCommand cmdLineItems = new SqlCommand("GetLineItemsForQuote", conn);
            cmdLineItems.Parameters.AddWithValue("@QuoteID", gQuoteID.ToString());
            cmdLineItems.CommandType = CommandType.StoredProcedure;
            cmdLineItems.CommandTimeout = CommandTimeOut;
            reader = cmdLineItems.ExecuteReader();
            while (reader.Read())
            {
                TemplateLineItemInfo oLineInfo = new TemplateLineItemInfo();
                oLineInfo.TemplateLineItemMasterID = new Guid(reader["LineItemMasterID"].ToString());
                oLineInfo.TemplateLineItemID = new Guid(reader["LineItemID"].ToString());
                // Joins the master and item numbers with " - ", so LIMNumber 3 and LINumber 2 give
                // "3 - 2".
                oLineInfo.LineNumber = reader["LIMNumber"].ToString() + " - " + reader["LINumber"].ToString();
                oLineInfo.Quantity = Convert.ToSingle(reader["Quantity"]);
                // The compressed description is preferred over the plain text one; when both are
                // DBNull, Description is left at its default.
                if (reader["DescriptionComp"] != System.DBNull.Value)
                {
                    oLineInfo.Description = Zip.UnZipData((byte[])reader["DescriptionComp"]);
                }
                else if (reader["Description"] != System.DBNull.Value)
                {
                    oLineInfo.Description = reader["Description"].ToString();
                }
                oLineInfo.ContractAdjustment = Convert.ToBoolean(reader["IsContractAdjustment"]);
                oLineInfo.RetentionPct = Convert.ToSingle(reader["RetentionPct"]);
                oLineInfo.TemplateQuoteID = gQuoteID;
                oInfo.LineItems.Add(oLineInfo);
            }
            reader.Close();
            #endregion



            // Finds child quotes linked through QuotesToQuotes whose status is TemplateOrOption
            // and whose ChildType is TemplateOption; at this point only their QuoteID is filled
            // in.
            reader = new SqlCommand("SELECT ChildQuoteID FROM QuotesToQuotes Q2Q "
                + " JOIN Quotes Q On Q2Q.ChildQuoteID = Q.QuoteID WHERE Q2Q.ParentQuoteID = '"
                + gQuoteID.ToString() + "'" + " AND Q.Status = '"
                + Convert.ToInt32(Quotation.QuoteStatus.TemplateOrOption).ToString() + "'" + " AND Q.ChildType = '"
                + Convert.ToInt32(Quotation.ChildQuoteTypes.TemplateOption).ToString() + "'", conn)
            {
                CommandType = CommandType.Text,
                CommandTimeout = CommandTimeOut
            }.ExecuteReader();
            while (reader.Read())
            {
                TemplateInfo oOptionInfo = new TemplateInfo();
                oOptionInfo.Template.QuoteID = new Guid(reader["ChildQuoteID"].ToString());
                oInfo.Options.Add(oOptionInfo);
            }
            reader.Close();

            // The recursion runs after the reader above is closed, and each option loads its own
            // name, line items and options in turn.
            foreach (TemplateInfo oOptionInfo in oInfo.Options)
            {
                FillTemplateInfo(oOptionInfo, conn);
            }
            // Sorting waits until every option is filled, because the quote names it compares come
            // from the recursive calls.
            oInfo.Options.Sort(TemplateInfo.CompareTemplatesByQuoteName);
        }

        /// <summary>
        /// The template record comes from GetTemplateByID, and FillTemplateInfo then adds the rest
        /// on the connection that the retry helper hands to the delegate.
        /// </summary>
        public override TemplateInfo GetTemplateInfo(int templateID)
        {
            return m_oRetry.ExecuteWithRetry<TemplateInfo>(delegate(SqlConnection conn)
            {
                TemplateInfo oTemplateInfo = new TemplateInfo();

                oTemplateInfo.Template = this.GetTemplateByID(templateID);

                FillTemplateInfo(oTemplateInfo, conn);

                return oTemplateInfo;
            });
        }
        #endregion


        #region Payment Methods

        /// <summary>
        /// Saves in two passes within the caller's transaction: first every non-refund payment,
        /// then every refund. Example: an unsaved original with SourcePaymentID 7 is saved and
        /// gets, say, ID 42; any unsaved refund whose RefundedPaymentID is 7 is then changed to 42,
        /// so the second pass links it to the new row.
        /// </summary>
        private void SaveQuotePayments(Guid gQuoteID, QuotePaymentList lPayments, SqlConnection pplusConn, SqlTransaction trans)
        {
            foreach (QuotePayment oPayment in lPayments)
            {
                if (!oPayment.IsRefund)
                {
                    // Captured before the save, because SaveQuotePayment overwrites PaymentID with
                    // the ID the database returns.
                    bool bNewOriginalPayment = (oPayment.PaymentID == 0);
                    SaveQuotePayment(gQuoteID, oPayment, pplusConn, trans);
                    // Relinking happens only for originals that were new in this call and carry a
                    // nonzero SourcePaymentID, and it touches only refunds that have not been
                    // saved yet.
                    if (bNewOriginalPayment && oPayment.SourcePaymentID != 0)
                    {
                        foreach (QuotePayment oOtherPayment in lPayments)
                        {
                            if (oOtherPayment.PaymentID == 0
                                && oOtherPayment.IsRefund
                                && oPayment.SourcePaymentID == oOtherPayment.RefundedPaymentID)
                            {
                                oOtherPayment.RefundedPaymentID = oPayment.PaymentID;
                            }
                        }
                    }
                }
            }

            // Refunds come last, so that any RefundedPaymentID rewritten in the first pass is what
            // gets stored.
            foreach (QuotePayment oPayment in lPayments)
            {
                if (oPayment.IsRefund)
                {
                    SaveQuotePayment(gQuoteID, oPayment, pplusConn, trans);
                }
            }
        }

        /// <summary>
        /// Saves a single payment inside the transaction that the retry helper supplies, and
        /// returns the payment's database ID.
        /// </summary>
        public override int SaveQuotePayment(Guid gQuoteID, QuotePayment oPayment)
        {
            return m_oRetry.ExecuteWithRetry<int>(delegate(SqlConnection conn, SqlTransaction trans)
            {
                return SaveQuotePayment(gQuoteID, oPayment, conn, trans);
            });
        }

        /// <summary>
        /// Sends the payment to the SaveQuotePayment procedure and stores the returned ID back on
        /// oPayment. Optional values are added as parameters only when present, so absent ones are
        /// not passed to the procedure at all. The (int) cast needs the procedure's first result
        /// value to be an int; a null or other type throws.
        /// </summary>
        private int SaveQuotePayment(Guid gQuoteID, QuotePayment oPayment, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("SaveQuotePayment", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.CommandTimeout = CommandTimeOut;
            cmd.Parameters.AddWithValue("@PaymentID", oPayment.PaymentID);
            cmd.Parameters.AddWithValue("@QuoteID", gQuoteID);
            cmd.Parameters.AddWithValue("@Amount", oPayment.Amount);
            cmd.Parameters.AddWithValue("@Date", oPayment.Date);

            // DateTime.MinValue stands for "no refund date", and no parameter is sent for it.
            if (oPayment.RefundDate != DateTime.MinValue) { cmd.Parameters.AddWithValue("@RefundDate", oPayment.RefundDate); }

            cmd.Parameters.AddWithValue("@PaymentType", Convert.ToInt32(oPayment.PaymentType));

            if (!string.IsNullOrEmpty(oPayment.Description)) { cmd.Parameters.AddWithValue("@Description", oPayment.Description); }

            // The card fields are sent only when CreditCardInfo reports data, and the card number
            // is stored encrypted.
            if (oPayment.CreditCardInfo.DataExists())
            {
                cmd.Parameters.AddWithValue("@CreditCardNumberEnc", EnCrypt(oPayment.CreditCardInfo.CardNumber));
                cmd.Parameters.AddWithValue("@CreditCardType", oPayment.CreditCardInfo.CardType);
                cmd.Parameters.AddWithValue("@CreditCardExpirationDate", oPayment.CreditCardInfo.ExpirationDate);
                cmd.Parameters.AddWithValue("@CreditCardNameOnCard", oPayment.CreditCardInfo.NameOnCard);
            }

            cmd.Parameters.AddWithValue("@PaymentStatus", Convert.ToInt32(oPayment.PaymentStatus));
            cmd.Parameters.AddWithValue("@VoidStatus", Convert.ToInt32(oPayment.VoidStatus));

            if (!string.IsNullOrEmpty(oPayment.PaymentTransactionID)) { cmd.Parameters.AddWithValue("@PaymentTransactionID", oPayment.PaymentTransactionID); }

            // The payment and refund XML are encrypted before storage, and
            // FillQuotePaymentFromDataReader reverses this with DeCrypt.
            if (!string.IsNullOrEmpty(oPayment.PaymentXMLData)) { cmd.Parameters.AddWithValue("@PaymentXMLDataEnc", EnCrypt(oPayment.PaymentXMLData)); }

            if (!string.IsNullOrEmpty(oPayment.RefundXMLData)) { cmd.Parameters.AddWithValue("@RefundXMLDataEnc", EnCrypt(oPayment.RefundXMLData)); }

            if (!string.IsNullOrEmpty(oPayment.CreditCardStreetAddress)) { cmd.Parameters.AddWithValue("@CreditCardStreetAddress", oPayment.CreditCardStreetAddress); }
            if (!string.IsNullOrEmpty(oPayment.CreditCardZipCode)) { cmd.Parameters.AddWithValue("@CreditCardZipCode", oPayment.CreditCardZipCode); }
            // The error text is stored compressed, and FillQuotePaymentFromDataReader reads it
            // back with Zip.UnZipData.
            if (!string.IsNullOrEmpty(oPayment.ErrorMessage)) { cmd.Parameters.AddWithValue("@ErrorMessageComp", Zip.ZipData(oPayment.ErrorMessage)); }

            // Only refunds send RefundedPaymentID; for new refunds this value may have been
            // rewritten by SaveQuotePayments.
            if (oPayment.IsRefund) { cmd.Parameters.AddWithValue("@RefundedPaymentID", oPayment.RefundedPaymentID); }

            // The completion time is the local clock at save time, and it is sent only when the
            // status is Success.
            if (oPayment.PaymentStatus == TransactionStatuses.Success) { cmd.Parameters.AddWithValue("@PaymentComplete", DateTime.Now); }

            oPayment.PaymentID = (int)cmd.ExecuteScalar();

            return oPayment.PaymentID;

        }

        /// <summary>
        /// Loads every payment of one quote on the caller's connection, using a typed
        /// UniqueIdentifier parameter for the quote ID. QuoteID is set before the fill step, so it
        /// stays as given unless the result set has a non-null QuoteID column.
        /// </summary>
        private QuotePaymentList LoadQuotePayments(Guid gQuoteID, SqlConnection pplusConn)
        {
            QuotePaymentList lPayments = new QuotePaymentList();

            SqlCommand cmd = new SqlCommand("LoadQuotePayments", pplusConn);

            SqlParameter paraQuoteID = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            paraQuoteID.Value = gQuoteID;
            cmd.Parameters.Add(paraQuoteID);

            cmd.CommandType = CommandType.StoredProcedure;
            cmd.CommandTimeout = CommandTimeOut;

            using (SqlDataReader reader = cmd.ExecuteReader())
            {
                // The column-name set lets the fill step skip optional columns that this
                // procedure's result set may not include.
                Dictionary<string, bool> columnNames = this.GetColumnNamesFromDataReader(reader);
                while (reader.Read())
                {
                    QuotePayment oPayment = new QuotePayment();
                    oPayment.QuoteID = gQuoteID;
                    this.FillQuotePaymentFromDataReader(reader, oPayment, columnNames);
                    lPayments.Add(oPayment);
                }
            }

            return lPayments;
        }

        /// <summary>
        /// Returns the client's payments that the procedure selects for refund. QuoteID is not
        /// preset here, so it comes only from the result set's QuoteID column when present and
        /// non-null.
        /// </summary>
        public override QuotePaymentList GetQuotePaymentsToRefundForClient(Guid clientID)
        {
            return m_oRetry.ExecuteWithRetry<QuotePaymentList>(delegate(SqlConnection conn)
            {
                QuotePaymentList lstPayments = new QuotePaymentList();

                using (SqlCommand cmd = new SqlCommand("GetQuotePaymentsToRefundForClient", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;

                    cmd.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        Dictionary<string, bool> columnNames = this.GetColumnNamesFromDataReader(reader);
                        while (reader.Read())
                        {
                            QuotePayment oPayment = new QuotePayment();
                            FillQuotePaymentFromDataReader(reader, oPayment, columnNames);
                            lstPayments.Add(oPayment);
                        }
                    }
                }

                return lstPayments;

            });
        }

        /// <summary>
        /// Maps one reader row onto a QuotePayment. Most columns are read by name with no presence
        /// check, so the result set must contain them; only RefundedPaymentID, RefundedQuoteID,
        /// QuoteID, QuoteNumber and IntegrationID are checked against columnNames first. DBNull in
        /// an optional column leaves that field at its prior value, while DBNull in PaymentID,
        /// Amount, Date, PaymentType, PaymentStatus or VoidStatus makes Convert throw.
        /// </summary>
        private void FillQuotePaymentFromDataReader(SqlDataReader reader, QuotePayment payment, Dictionary<string, bool> columnNames)
        {
            payment.PaymentID = Convert.ToInt32(reader["PaymentID"]);
            payment.Amount = Convert.ToDecimal(reader["Amount"]);
            payment.Date = Convert.ToDateTime(reader["Date"]);

            if (reader["RefundDate"] != System.DBNull.Value)
            {
                payment.RefundDate = Convert.ToDateTime(reader["RefundDate"]);
            }
            payment.PaymentType = (PaymentTypes)Convert.ToInt32(reader["PaymentType"]);

            if (reader["Description"] != System.DBNull.Value) { payment.Description = reader["Description"].ToString(); }

            // The encrypted card number, payment XML and refund XML are decrypted back to strings
            // with DeCrypt.
            if (reader["CreditCardNumberEnc"] != System.DBNull.Value)
            {
                payment.CreditCardNumber = DeCrypt((byte[])reader["CreditCardNumberEnc"]);
            }

            if (reader["CreditCardType"] != System.DBNull.Value)
            {
                payment.CreditCardType = (CreditCardTypes)Convert.ToInt32(reader["CreditCardType"]);
            }

            if (reader["CreditCardExpirationDate"] != System.DBNull.Value)
            {
                payment.CreditCardExpirationDate = reader["CreditCardExpirationDate"].ToString();
            }

            if (reader["CreditCardNameOnCard"] != System.DBNull.Value)
            {
                payment.NameOnCard = reader["CreditCardNameOnCard"].ToString();
            }
            payment.PaymentStatus = (TransactionStatuses)Convert.ToInt32(reader["PaymentStatus"]);
            payment.VoidStatus = (TransactionStatuses)Convert.ToInt32(reader["VoidStatus"]);

            if (reader["PaymentTransactionID"] != System.DBNull.Value)
            {
                payment.PaymentTransactionID = reader["PaymentTransactionID"].ToString();
            }
            if (reader["PaymentXMLDataEnc"] != System.DBNull.Value) { payment.PaymentXMLData = DeCrypt((byte[])reader["PaymentXMLDataEnc"]); }

            if (reader["RefundXMLDataEnc"] != System.DBNull.Value) { payment.RefundXMLData = DeCrypt((byte[])reader["RefundXMLDataEnc"]); }

            if (reader["CreditCardStreetAddress"] != System.DBNull.Value) { payment.CreditCardStreetAddress = reader["CreditCardStreetAddress"].ToString(); }

            if (reader["CreditCardZipCode"] != System.DBNull.Value) { payment.CreditCardZipCode = reader["CreditCardZipCode"].ToString(); }

            // Each of these guarded columns is read only when it is in columnNames and not DBNull;
            // otherwise the field keeps its prior value.
            if (columnNames.ContainsKey("RefundedPaymentID") && reader["RefundedPaymentID"] != System.DBNull.Value) { payment.RefundedPaymentID = (int)reader["RefundedPaymentID"]; }

            // These direct casts need the column to be exactly decimal, bool or int; another SQL
            // type throws InvalidCastException.
            if (reader["AmountRemainingForRefund"] != System.DBNull.Value) { payment.AmountRemainingForRefund = (decimal)reader["AmountRemainingForRefund"]; }

            if (columnNames.ContainsKey("RefundedQuoteID") && reader["RefundedQuoteID"] != System.DBNull.Value) { payment.RefundedPaymentQuoteID = new Guid(Convert.ToString(reader["RefundedQuoteID"])); }

            if (columnNames.ContainsKey("QuoteID") && reader["QuoteID"] != System.DBNull.Value) { payment.QuoteID = new Guid(Convert.ToString(reader["QuoteID"])); }

            if (columnNames.ContainsKey("QuoteNumber") && reader["QuoteNumber"] != System.DBNull.Value) { payment.QuoteNumber = (string)reader["QuoteNumber"]; }

            if (reader["HasRefund"] != System.DBNull.Value) { payment.HasRefund = (bool)reader["HasRefund"]; }

            // Reverses the compression applied by SaveQuotePayment.
            if (reader["ErrorMessageComp"] != System.DBNull.Value) { payment.ErrorMessage = Zip.UnZipData((byte[])reader["ErrorMessageComp"]); }

            if (columnNames.ContainsKey("IntegrationID") && reader["IntegrationID"] != System.DBNull.Value) { payment.IntegrationID = reader["IntegrationID"].ToString(); }
        }
        #endregion

        #region QBMSAccounts

        /// <summary>
        /// Builds one account per IntegrationGroups row, then fills each account's name and
        /// connection ticket from QBMSAccounts. Every detail query runs after the group reader is
        /// disposed, because both use the same connection.
        /// </summary>
        public override QBMSAccountList GetQBMSAccounts()
        {
            return m_oRetry.ExecuteWithRetry<QBMSAccountList>(delegate(SqlConnection conn)
            {
                QBMSAccountList lAccts = new QBMSAccountList();

                SqlCommand cmdAccts = new SqlCommand("SELECT GroupName From IntegrationGroups", conn);
                cmdAccts.CommandType = CommandType.Text;
                cmdAccts.CommandTimeout = CommandTimeOut;
                using (SqlDataReader reader = cmdAccts.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        QBMSAccount oAcct = new QBMSAccount();
                        // A NULL group name leaves IntegrationGroup at the value a new QBMSAccount
                        // starts with.
                        if (!reader.IsDBNull(0)) { oAcct.IntegrationGroup = reader[0].ToString(); }
                        lAccts.Add(oAcct);
                    }
                }

                // The list always holds at least one entry; with no groups, a single default
                // account is looked up, with whatever IntegrationGroup a new QBMSAccount has.
                if (lAccts.Count == 0)
                {
                    lAccts.Add(new QBMSAccount());
                }

                foreach (QBMSAccount oAcct in lAccts)
                {

                    // The group is sent as a VarChar(10) parameter and matched against
                    // QBMSAccounts.IntegrationGroup.
                    SqlCommand cmdDetail = new SqlCommand("SELECT QBMSAccountName, ConnectionTicketEnc"
                        + " FROM QBMSAccounts WHERE IntegrationGroup = @IntegrationGroup", conn);
                    cmdDetail.CommandType = CommandType.Text;
                    cmdDetail.CommandTimeout = CommandTimeOut;
                    SqlParameter paraIntegrationGroup = new SqlParameter("@IntegrationGroup", SqlDbType.VarChar, 10);
                    paraIntegrationGroup.Value = oAcct.IntegrationGroup;
                    cmdDetail.Parameters.Add(paraIntegrationGroup);

                    using (SqlDataReader reader = cmdDetail.ExecuteReader())
                    {
                        // Only the first matching row is used; with no row, the account keeps an
                        // empty name and ticket.
                        if (reader.Read())
                        {
                            if (reader["QBMSAccountName"] != System.DBNull.Value) { oAcct.AccountName = reader["QBMSAccountName"].ToString(); }
                            if (reader["ConnectionTicketEnc"] != System.DBNull.Value) { oAcct.ConnectionTicket = DeCrypt((byte[])reader["ConnectionTicketEnc"]); }
                        }
                    }
                }
                return lAccts;
            });
        }

        /// <summary>
        /// Sends the account to the SaveQBMSAccount procedure inside a transaction. The ticket is
        /// encrypted first, and an empty name or ticket is not passed.
        /// </summary>
        public override void SaveQBMSAccount(QBMSAccount oAccount)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                SqlCommand cmd = new SqlCommand("SaveQBMSAccount", conn, trans);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = CommandTimeOut;

                cmd.Parameters.AddWithValue("@IntegrationGroup", oAccount.IntegrationGroup);

                if (!string.IsNullOrEmpty(oAccount.AccountName)) { cmd.Parameters.AddWithValue("@AccountName", oAccount.AccountName); }
                if (!string.IsNullOrEmpty(oAccount.ConnectionTicket)) { cmd.Parameters.AddWithValue("@ConnectionTicketEnc", EnCrypt(oAccount.ConnectionTicket)); }

                cmd.ExecuteNonQuery();
            });
        }

        /// <summary>
        /// Looks up the client's integration group, then that group's encrypted ticket, and returns
        /// the ticket decrypted. ISNULL turns a client with no group into an empty-string group, so
        /// that client matches an account whose group is an empty string.
        /// </summary>
        public override String GetQBMSConnectionTicketForClient(Guid gClientID)
        {
            return m_oRetry.ExecuteWithRetry<string>(delegate(SqlConnection conn)
            {
                string sConnectionTicket = null;
                object oTicket = new SqlCommand("SELECT ConnectionTicketEnc"
                    + " FROM QBMSAccounts WHERE IntegrationGroup = (SELECT ISNULL(Clients.IntegrationGroup, '')"
                    + " FROM Clients WHERE Clients.ClientID = '" + gClientID.ToString() + "')", conn)
                {
                    CommandType = CommandType.Text,
                    CommandTimeout = CommandTimeOut
                }.ExecuteScalar();
                // ExecuteScalar gives null when no row matches and DBNull when the column is NULL;
                // in both cases the method returns null.
                if (oTicket != System.DBNull.Value && oTicket != null) { sConnectionTicket = DeCrypt((byte[])oTicket); }

                return sConnectionTicket;
            });
        }


        #endregion




        #region Clients

        /// <summary>
        /// Copies the four arguments into a ClientSearchOptions and runs the general search. Other
        /// options keep the defaults of a new ClientSearchOptions.
        /// </summary>
        public override ClientSearchInformationList GetAllClientIDsNamesIIDs(string IntegrationIDSearchString, string NameSearchString, bool OnlyParentClients, System.Guid RestrictByParentClient)
        {
            ClientSearchOptions oCSO = new ClientSearchOptions();
            oCSO.IntegrationIDSearchString = IntegrationIDSearchString;
            oCSO.NameSearchString = NameSearchString;
            oCSO.OnlyParentClients = OnlyParentClients;
            oCSO.RestrictByParentClient = RestrictByParentClient;
            return this.GetClientSearchResults(oCSO);
        }

        public override ClientSearchInformationList GetClientSearchResults(ClientSearchOptions oCSO)
        {
            return m_oRetry.ExecuteWithRetry<ClientSearchInformationList>(delegate(SqlConnection conn)
            {
                StringBuilder sbSql = new StringBuilder();
                List<SqlParameter> lstParameters = new List<SqlParameter>();
                ClientSearchInformationList lstResults = new ClientSearchInformationList();

                sbSql.Append("Select DISTINCT Clients.ClientName,Clients.ClientID,Clients.IntegrationID,Clients.BillTo,Clients.ExtraField4 from Clients");

                // Users who are not manufacturers see only clients linked to them through
                // UsersToClients; the matching UserID filter is added further down.
                if (!oCSO.IsManufacturer)
                {
                    sbSql.Append(" INNER JOIN UsersToClients UC ON Clients.ClientID = UC.ClientID");
                }

                // OnlyParentClients joins on the parent side (ClientID), and a parent restriction
                // alone joins on the child side (ChildClientID). When both are set, the join is on
                // ClientID, so the restriction matches the parent's own rows.
                if (oCSO.OnlyParentClients || (oCSO.RestrictByParentClient != Guid.Empty))
                {
                    sbSql.Append(" INNER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.");
                    if (oCSO.OnlyParentClients) { sbSql.Append("ClientID"); }
                    else { sbSql.Append("ChildClientID"); }
                }

                bool hasWhereClause = false;
                if (!string.IsNullOrEmpty(oCSO.IntegrationIDSearchString))
                {
                    hasWhereClause = true;
                    sbSql.Append(" WHERE Clients.IntegrationID like @IntegrationIDSearch");
                    // The search text is turned into a LIKE pattern by SQLHelper and passed as a
                    // parameter.
                    lstParameters.Add(new SqlParameter("@IntegrationIDSearch", SqlDbType.NVarChar) { Value = SQLHelper.MakeSQLStatementForWildCardSearch(oCSO.IntegrationIDSearchString) });
                }
                if (!string.IsNullOrEmpty(oCSO.NameSearchString))
                {
                    if (hasWhereClause) { sbSql.Append(" AND "); }
                    else { sbSql.Append(" WHERE "); hasWhereClause = true; }
                    // An empty string-literal prefix makes the parameter VarChar; otherwise
                    // NVarChar, so the parameter type follows the database's text setting.
                    string i18nPrefix = DetermineI18NStatus.GetStringLiteralPrefix(this.ConnectionString);
                    sbSql.Append("Clients.ClientName like @NameSearch");
                    lstParameters.Add(new SqlParameter("@NameSearch", string.IsNullOrEmpty(i18nPrefix) ? SqlDbType.VarChar : SqlDbType.NVarChar) { Value = SQLHelper.MakeSQLStatementForWildCardSearch(oCSO.NameSearchString) });
                }
                if (oCSO.RestrictByParentClient != Guid.Empty)
                {
                    if (hasWhereClause) { sbSql.Append(" AND "); }
                    else { sbSql.Append(" WHERE "); hasWhereClause = true; }
                    sbSql.Append("ClientsToClients.ClientID = '");
                    sbSql.Append(oCSO.RestrictByParentClient.ToString());
                    sbSql.Append("'");
                }
                if (!string.IsNullOrEmpty(oCSO.BillToSearchString))
                {
                    if (hasWhereClause) { sbSql.Append(" AND "); }
                    else { sbSql.Append(" WHERE "); hasWhereClause = true; }
                    string i18nPrefix = DetermineI18NStatus.GetStringLiteralPrefix(this.ConnectionString);
                    sbSql.Append("Clients.BillTo like @BillToSearch");
                    lstParameters.Add(new SqlParameter("@BillToSearch", string.IsNullOrEmpty(i18nPrefix) ? SqlDbType.VarChar : SqlDbType.NVarChar) { Value = SQLHelper.MakeSQLStatementForWildCardSearch(oCSO.BillToSearchString) });
                }
                if (!string.IsNullOrEmpty(oCSO.ExtraField4SearchString))
                {
                    if (hasWhereClause) { sbSql.Append(" AND "); }
                    else { sbSql.Append(" WHERE "); hasWhereClause = true; }

                    sbSql.Append("Clients.ExtraField4 like @ExtraField4Search");
                    // This parameter is always VarChar, whatever the text setting.
                    lstParameters.Add(new SqlParameter("@ExtraField4Search", SqlDbType.VarChar) { Value = SQLHelper.MakeSQLStatementForWildCardSearch(oCSO.ExtraField4SearchString) });
                }

                if (!oCSO.IsManufacturer)
                {
                    // The UserID filter is added for non-manufacturers whenever the UserID's
                    // string form is non-empty.
                    if (!string.IsNullOrEmpty(oCSO.UserID.ToString()))
                    {
                        if (hasWhereClause) { sbSql.Append(" AND "); }
                        else { sbSql.Append(" WHERE "); hasWhereClause = true; }

                        sbSql.Append("UC.UserID = '");
                        sbSql.Append(oCSO.UserID.ToString());
                        sbSql.Append("'");
                    }
                }

                using (SqlCommand cmd = new SqlCommand(sbSql.ToString(), conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddRange(lstParameters.ToArray());
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ClientSearchInformation sci = new ClientSearchInformation();
                            sci.ClientID = (Guid)reader["ClientID"];
                            // ClientID is cast directly, while NULL text columns become empty
                            // strings rather than null.
                            if (reader["IntegrationID"] != System.DBNull.Value) { sci.IntegrationID = (String)reader["IntegrationID"]; }
                            else { sci.IntegrationID = ""; }
                            if (reader["ClientName"] != System.DBNull.Value) { sci.ClientName = (String)reader["ClientName"]; }
                            else { sci.ClientName = ""; }
                            if (reader["BillTo"] != System.DBNull.Value) { sci.BillTo = (String)reader["BillTo"]; }
                            else { sci.BillTo = ""; }
                            if (reader["ExtraField4"] != System.DBNull.Value) { sci.ExtraField4 = (String)reader["ExtraField4"]; }
                            else { sci.ExtraField4 = ""; }
                            lstResults.Add(sci);
                        }
                    }
                }
                return lstResults;
            });
        }


        /// <summary>
        /// TOP 1 1 yields 1 when ClientsToClients has any row and null when it is empty, so the
        /// result is true only if at least one relationship exists.
        /// </summary>
        public override bool AreParentChildClientRelationshipsUsed()
        {
            return m_oRetry.ExecuteWithRetry<bool>(delegate(SqlConnection conn)
            {
                bool bRelationshipsUsed = false;

                using (SqlCommand cmd = new SqlCommand("SELECT TOP 1 1 FROM ClientsToClients ", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    object objExists = cmd.ExecuteScalar();

                    bRelationshipsUsed = ((objExists != null) && Convert.ToInt32(objExists) == 1);
                }

                return bRelationshipsUsed;
            });
        }


        public override bool ClientRelationshipExists(Guid clientID, bool checkForParent, bool checkForChildren)
        {
            return m_oRetry.ExecuteWithRetry<bool>(delegate(SqlConnection conn)
            {
                SqlCommand cmd = new SqlCommand("ClientRelationshipExists", conn);
                if (checkForChildren) { cmd.Parameters.AddWithValue("@ClientID", clientID); }
                if (checkForParent) { cmd.Parameters.AddWithValue("@ChildClientID", clientID); }
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = CommandTimeOut;
                object objExists = cmd.ExecuteScalar();
                return ((objExists != null) && Convert.ToBoolean(objExists));
            });
        }


        #endregion

        #region HeldItemTypes

        /// <summary>
        /// Reads every HeldItemTypes row into the list. A NULL Inactive leaves Active at the value
        /// a new HeldItemType has; otherwise Active is the inverse of Inactive.
        /// </summary>
        public override HeldItemTypeList GetHeldItemTypes()
        {
            return m_oRetry.ExecuteWithRetry<HeldItemTypeList>(delegate(SqlConnection conn)
            {
                HeldItemTypeList lHeldItemTypes = new HeldItemTypeList();

                SqlCommand cmd = new SqlCommand("SELECT * From HeldItemTypes", conn);
                cmd.CommandType = CommandType.Text;
                cmd.CommandTimeout = CommandTimeOut;
                using (SqlDataReader oReader = cmd.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        HeldItemType oHeldItemType = new HeldItemType();
                        oHeldItemType.HeldItemTypeID = Convert.ToInt32(oReader["HeldItemTypeID"]);
                        oHeldItemType.Name = oReader["Name"].ToString();

                        if (oReader["Inactive"] != System.DBNull.Value)
                        {
                            oHeldItemType.Active = !Convert.ToBoolean(oReader["Inactive"]);
                        }
                        lHeldItemTypes.Add(oHeldItemType);
                    }
                }
                return lHeldItemTypes;
            });
        }

        #endregion
	}
}
