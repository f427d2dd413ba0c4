/*
 * Posts quote notifications and loads quote line data for one part of the SQL data-access class.
 * Each public Post method builds an XML message string with a root ZALDETIAMessage element, a
 * messagedata section and two flag elements. It hands that string to the private
 * PostMessageForQuote, which reads UserToQuotes for the quote and calls AddMessage once per linked
 * row whose user is not the sender, inserting one MessageQueue row per call. Those inserts run on
 * the connection and transaction that m_oRetry passes into the lambda, so one call's rows share
 * that transaction. PostDownloadQuoteMessage instead calls a stored procedure through
 * m_oRetryNoEnlist. The remaining methods load a line item master by resolving loading options and
 * a row schema version before dispatching to a version-specific loader, and read top-level line
 * IDs and the current user's preferences.
 */
using System;
using System.Globalization;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using System.Xml;
using System.IO;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Data.SqlClient;
using System.Data;
using ZALDETIA.History;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;
using System.Linq;
using ZALDETIA.CommonLibrary.Preferences;
using System.Text;
using System.Runtime.Caching;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Queues an updatequote message with the verification status and both user IDs for
        /// everyone on the quote except the user in the UserID member. The lock on m_oLockObject
        /// serializes this with the other verification posts that take the same lock. The XML is
        /// rebuilt inside the lambda, so each run of the lambda produces a fresh string.
        /// </summary>
        public override void PostUpdateQuoteVerificationFieldsMssage(Guid QuoteID, string QuoteNumber, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID, QuoteVerificationStatuses VerificationStatus, DateTime LastServerUpdate)
        {
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    string sMessage = CreateUpdateQuoteVerificationFieldsMessage(QuoteID, QuoteNumber, VerificationStatusModifiedUserID, VerificationCompletedUserID, VerificationStatus, LastServerUpdate);
                    // The true/false flags match the backgroundprocessing and displaymessagetouser
                    // values CreateUpdateQuoteVerificationFieldsMessage writes, so the
                    // MessageQueue columns and the message body agree.
                    PostMessageForQuote(QuoteID, sMessage, "Quote " + QuoteNumber + " updated verification fields", true, false, UserID, conn, trans);
                });
            }
        }

        /// <summary>
        /// Builds the updatequote XML in memory: root ZALDETIAMessage, then messagedata holding
        /// usermessage and updatedatabase/quote, then backgroundprocessing true and
        /// displaymessagetouser false as siblings of messagedata under the root.
        /// </summary>
        private string CreateUpdateQuoteVerificationFieldsMessage(Guid QuoteID, string QuoteNumber, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID, QuoteVerificationStatuses VerificationStatus, DateTime LastServerUpdate)
        {
            StringBuilder oStringBuilder = new StringBuilder();

            // The writer appends to oStringBuilder, and XmlSettingHelper.GetSettings controls
            // declaration, indentation and encoding of the text; the builder is read only after
            // Flush and Close.
            XmlWriter oWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            oWriter.WriteStartElement("ZALDETIAMessage");
            oWriter.WriteAttributeString("type", "updatequote");

            // Invariant culture keeps the LastServerUpdate text identical on every machine,
            // whatever its regional settings.
            IFormatProvider oCulture = CultureInfo.InvariantCulture;

            // Message Data
            oWriter.WriteStartElement("messagedata");
            oWriter.WriteStartElement("usermessage");
            oWriter.WriteString("Quote " + QuoteNumber + " updated verification fields");
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("updatedatabase");
            oWriter.WriteStartElement("quote");
            oWriter.WriteStartElement("quoteid");
            oWriter.WriteString(QuoteID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quotenumber");
            oWriter.WriteString(QuoteNumber);
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteverificationstatus");
            // The status is written as its integer value rather than its name, so receivers depend
            // on the enum's numeric values.
            oWriter.WriteString(Convert.ToInt32(VerificationStatus).ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteverificationcompleteduserid");
            oWriter.WriteString(VerificationCompletedUserID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteverificationstatusmodifieduserid");
            oWriter.WriteString(VerificationStatusModifiedUserID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("LastServerUpdate");
            // The 24-hour pattern keeps whole seconds only, so any milliseconds and the DateTime
            // kind are lost from the text.
            oWriter.WriteString(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", oCulture));
            oWriter.WriteEndElement();
            // These three closes end quote, updatedatabase and messagedata in that order; the two
            // flag elements that follow sit directly under the root.
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("backgroundprocessing");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("displaymessagetouser");
            oWriter.WriteString("false");
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();

            // Flush pushes any buffered output into the builder before ToString reads it.
            oWriter.Flush();
            oWriter.Close();

            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Marks a quote as pending verification for the other users on it; the message is flagged
        /// for background processing and for display. The sender excluded from the recipients is
        /// the UserID parameter.
        /// </summary>
        public override void PostQuotePendingVerificationMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate, Guid UserID)
        {
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    string sMessage = CreateQuotePendingVerificationMessage(QuoteID, QuoteNumber, LastServerUpdate);
                    PostMessageForQuote(QuoteID, sMessage, "Quote " + QuoteNumber + " is now pending verification", true, true, UserID, conn, trans);
                });
            }
        }

        /// <summary>
        /// Same layout as the verification-fields message, but with type pendingverification, a
        /// status element in place of the verification fields, and displaymessagetouser true.
        /// </summary>
        private string CreateQuotePendingVerificationMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate)
        {
            StringBuilder oStringBuilder = new StringBuilder();

            XmlWriter oWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            oWriter.WriteStartElement("ZALDETIAMessage");
            oWriter.WriteAttributeString("type", "pendingverification");

            IFormatProvider oCulture = CultureInfo.InvariantCulture;

            // Message Data
            oWriter.WriteStartElement("messagedata");
            oWriter.WriteStartElement("usermessage");
            oWriter.WriteString("Quote " + QuoteNumber + " is now pending verification.");
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("updatedatabase");
            oWriter.WriteStartElement("quote");
            oWriter.WriteStartElement("quoteid");
            oWriter.WriteString(QuoteID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quotenumber");
            oWriter.WriteString(QuoteNumber);
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("status");
            // The status is fixed here rather than passed in, so this message always carries
            // PendingVerification.
            oWriter.WriteString(Convert.ToInt32(QuoteStatus.PendingVerification).ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("LastServerUpdate");
            oWriter.WriteString(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", oCulture));
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("backgroundprocessing");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("displaymessagetouser");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();

            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Takes IDs and number from the quote object and gets the timestamp from GetLastUpdateTime
        /// instead of from the caller; gUserID is the sender left out of the recipients.
        /// </summary>
        public override void PostQuoteVerificationCompleteMessage(clsQuotation Quote)
        {
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    // GetLastUpdateTime runs inside the lambda, so its value is read again each
                    // time the lambda runs.
                    string sMessage = CreateQuoteVerificationCompleteMessage(Quote.QuotationID, Quote.UserQuoteNumber, Quote.QuoteVerificationCompletedUserID, Quote.QuoteVerificationStatusModifiedUserID, GetLastUpdateTime(Quote.QuotationID));
                    PostMessageForQuote(Quote.QuotationID, sMessage, "Quote " + Quote.UserQuoteNumber + " has been verified", true, true, gUserID, conn, trans);
                });
            }
        }

        /// <summary>
        /// Writes both status (QuoteStatus.Verified) and quoteverificationstatus
        /// (QuoteVerificationStatuses.Verified); unlike the other quote updates here it has no
        /// quotenumber element.
        /// </summary>
        private string CreateQuoteVerificationCompleteMessage(Guid QuoteID, String QuoteNumber, Guid QuoteVerificationCompletedUserID, Guid QuoteVerificationStatusModifiedUserID, DateTime LastServerUpdate)
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oWriter.WriteStartElement("ZALDETIAMessage");
            oWriter.WriteAttributeString("type", "verificationcomplete");

            IFormatProvider oCulture = CultureInfo.InvariantCulture;

            // Message Data
            oWriter.WriteStartElement("messagedata");
            oWriter.WriteStartElement("usermessage");
            oWriter.WriteString("Quote " + QuoteNumber + " has been verified.");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("updatedatabase");
            oWriter.WriteStartElement("quote");
            oWriter.WriteStartElement("quoteid");
            oWriter.WriteString(QuoteID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("status");
            oWriter.WriteString(Convert.ToInt32(QuoteStatus.Verified).ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteverificationstatus");
            oWriter.WriteString(Convert.ToInt32(QuoteVerificationStatuses.Verified).ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteverificationcompleteduserid");
            oWriter.WriteString(QuoteVerificationCompletedUserID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteverificationstatusmodifieduserid");
            oWriter.WriteString(QuoteVerificationStatusModifiedUserID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("LastServerUpdate");
            oWriter.WriteString(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", oCulture));
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("backgroundprocessing");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("displaymessagetouser");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();

            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Not wrapped in the lock. GetUserName runs twice with identical arguments on the same
        /// connection and transaction, once for the XML body text and once for the MessageName.
        /// </summary>
        public override void PostDeleteQuoteMessage(Guid QuoteID, string QuoteNumber)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string sMessage = "Quote " + QuoteNumber + " has been deleted by " + GetUserName(gUserID, conn, trans);
                // The delete message carries no updatedatabase section; the quote ID sits directly
                // in messagedata.
                string sXMLMessage = CreateDeleteQuoteMessage(QuoteID, sMessage);
                PostMessageForQuote(QuoteID, sXMLMessage, "Quote " + QuoteNumber + " has been deleted by " + GetUserName(gUserID, conn, trans), true, true, gUserID, conn, trans);
            });
        }

        /// <summary>
        /// Posts a cancel as an updatequote message whose status is QuoteStatus.Canceled, using the
        /// caller's LastServerUpdate. The body text capitalizes Canceled while the MessageName uses
        /// lower case.
        /// </summary>
        public override void PostCancelQuoteMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string sMessage = "Order " + QuoteNumber + " has been Canceled by " + GetUserName(gUserID, conn, trans);
                string sXMLMessage = CreateCancelQuoteMessage(QuoteID, sMessage, LastServerUpdate);
                PostMessageForQuote(QuoteID, sXMLMessage, "Order " + QuoteNumber + " has been canceled by " + GetUserName(gUserID, conn, trans), true, true, gUserID, conn, trans);
            });
        }

        public override void PostDownloadQuoteMessage(clsQuotation oQuote)
        {
            // Only the quote's ID is used; nothing else from the quote object reaches the stored
            // procedure.
            PostDownloadQuoteMessage(oQuote.QuotationID);
        }

        /// <summary>
        /// History is written once through _historyService before and outside the lambda, so it is
        /// not part of the connection and transaction the lambda receives. Inside the lambda the
        /// header change is recorded before the message is posted, both on the same transaction.
        /// </summary>
        public override void PostEngineeringFinishedMessage(clsQuotation oQuote)
        {
            _historyService.PostEngineeringFinishedMessageHistory(oQuote.QuotationID, gUserID, gMachineID);
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                UpdateLastQuoteHeaderChange(oQuote.QuotationID, conn, trans);
                string sXMLMessage = CreateEngineeringFinishedMessage(oQuote.QuotationID, oQuote.UserQuoteNumber);
                // Background processing is false here, matching the backgroundprocessing element
                // CreateEngineeringFinishedMessage writes.
                PostMessageForQuote(oQuote.QuotationID, sXMLMessage, "Quote " + oQuote.UserQuoteNumber + " has completed the engineering process", false, true, gUserID, conn, trans);
            });
        }

        /// <summary>
        /// Unlike the other posts, recipients and row creation are left to the
        /// PostDownloadQuoteMessage stored procedure, run through m_oRetryNoEnlist, whose lambda
        /// receives only a connection and no transaction.
        /// </summary>
        public override void PostDownloadQuoteMessage(Guid QuoteID)
        {
            m_oRetryNoEnlist.ExecuteWithRetry((conn) =>
            {
                using (SqlCommand oCommand = new SqlCommand("PostDownloadQuoteMessage", conn))
                {
                    oCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
                    oCommand.Parameters.AddWithValue("@UserID", gUserID);
                    oCommand.Parameters.AddWithValue("@MachineID", gMachineID);
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.ExecuteNonQuery();
                }
            });
        }

        public override void PostDownloadQuoteMessage(Guid QuoteID, string UserQuoteNumber)
        {
            // UserQuoteNumber is ignored; the stored procedure receives only the quote, user and
            // machine IDs.
            PostDownloadQuoteMessage(QuoteID);
        }

        /// <summary>
        /// Entry point for callers that already hold message XML: enters the retry scope and
        /// forwards to the private overload with its connection and transaction.
        /// </summary>
        public override void PostMessageForQuote(Guid QuoteID, string Message, string MessageName, bool BackGroundProcessing, bool DisplayMessageToUser, Guid UserID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                PostMessageForQuote(QuoteID, Message, MessageName, BackGroundProcessing, DisplayMessageToUser, UserID, conn, trans);
            });
        }

        #region Private Methods

        /// <summary>
        /// The type attribute is updatequote; the cancel is expressed only by the status value. The
        /// caller's text goes into usermessage as is, and WriteString escapes any XML special
        /// characters in it.
        /// </summary>
        private string CreateCancelQuoteMessage(Guid QuoteID, string sMessage, DateTime LastServerUpdate)
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oWriter.WriteStartElement("ZALDETIAMessage");
            oWriter.WriteAttributeString("type", "updatequote");

            IFormatProvider oCulture = CultureInfo.InvariantCulture;

            // Message Data
            oWriter.WriteStartElement("messagedata");
            oWriter.WriteStartElement("usermessage");
            oWriter.WriteString(sMessage);
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("updatedatabase");
            oWriter.WriteStartElement("quote");
            oWriter.WriteStartElement("quoteid");
            oWriter.WriteString(QuoteID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("status");
            oWriter.WriteString(Convert.ToInt32(QuoteStatus.Canceled).ToString());
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("LastServerUpdate");
            oWriter.WriteString(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", oCulture));
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("backgroundprocessing");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("displaymessagetouser");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();

            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Minimal message of type deletequote: usermessage and quoteid directly inside
        /// messagedata, with both flags true.
        /// </summary>
        private string CreateDeleteQuoteMessage(Guid QuoteID, string sMessage)
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oWriter.WriteStartElement("ZALDETIAMessage");
            oWriter.WriteAttributeString("type", "deletequote");
            oWriter.WriteStartElement("messagedata");
            oWriter.WriteStartElement("usermessage");
            oWriter.WriteString(sMessage);
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteid");
            oWriter.WriteString(QuoteID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("backgroundprocessing");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("displaymessagetouser");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();

            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Type usermessage with fixed text naming the quote; backgroundprocessing is false and
        /// displaymessagetouser true.
        /// </summary>
        private string CreateEngineeringFinishedMessage(Guid QuoteID, string UserQuoteNumber)
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oWriter.WriteStartElement("ZALDETIAMessage");
            oWriter.WriteAttributeString("type", "usermessage");
            oWriter.WriteStartElement("messagedata");
            oWriter.WriteStartElement("usermessage");
            oWriter.WriteString("Quote " + UserQuoteNumber + " has finished the engineering process and is ready for review");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("quoteid");
            oWriter.WriteString(QuoteID.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("backgroundprocessing");
            oWriter.WriteString("false");
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("displaymessagetouser");
            oWriter.WriteString("true");
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();

            return oStringBuilder.ToString();
        }

        /// <summary>
        /// Reads every UserID/MachineID pair linked to the quote and inserts one MessageQueue row
        /// per pair whose user differs from UserID, so the sender gets no copy. A user linked on
        /// two machines gets two rows. With no linked rows nothing is inserted. The result is
        /// always true, and every insert uses the caller's connection and transaction.
        /// </summary>
        private bool PostMessageForQuote(Guid QuoteID, string Message, string MessageName, bool BackGroundProcessing, bool DisplayMessageToUser, Guid UserID, SqlConnection pplusConn, SqlTransaction trans)
        {
            DataSet oDataSet;

            String sQuery = "SELECT UserID, MachineID from UserToQuotes where QuoteID = @QuoteID";
            // The transaction is passed to the command because SqlClient rejects a command without
            // it on a connection that has a pending local transaction.
            SqlCommand selectCommand = new SqlCommand(sQuery, pplusConn, trans);
            selectCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
            selectCommand.CommandType = CommandType.Text;
            selectCommand.CommandTimeout = CommandTimeOut;

            SqlDataAdapter oDataAdapter = new SqlDataAdapter(selectCommand);
            oDataSet = new DataSet();
            oDataAdapter.Fill(oDataSet, "UserToQuotes");

            if (oDataSet.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow oDataRow in oDataSet.Tables[0].Rows)
                {
                    // The cast requires UserID to hold a uniqueidentifier; a DBNull in that column
                    // throws InvalidCastException.
                    if (UserID != (Guid)oDataRow["UserID"])
                    {
                        AddMessage((Guid)oDataRow["UserID"], (Guid)oDataRow["MachineID"], Message, MessageName, BackGroundProcessing, DisplayMessageToUser, pplusConn, trans);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Inserts one MessageQueue row through a DataAdapter: the WHERE 1=0 select returns no rows
        /// but fills the table schema, the SqlCommandBuilder derives an INSERT from that select,
        /// and Update sends the single added row.
        /// </summary>
        private void AddMessage(Guid UserID, Guid MachineID, string Message, string sMessageName, bool BackGroundProcessing, bool DisplayMessageToUser, SqlConnection pplusConn, SqlTransaction trans)
        {
            DataSet oDataSet;

            SqlCommand selectCommand = new SqlCommand("Select * from MessageQueue where 1=0", pplusConn, trans);
            selectCommand.CommandTimeout = CommandTimeOut;
            selectCommand.CommandType = CommandType.Text;
            SqlDataAdapter oDataAdapter = new SqlDataAdapter(selectCommand);
            oDataSet = new DataSet();
            // The builder supplies the INSERT command that Update uses for the new row; AddWithKey
            // makes Fill load key and column schema information as well as columns.
            SqlCommandBuilder oCmdBuilder = new SqlCommandBuilder(oDataAdapter);
            oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            oDataAdapter.Fill(oDataSet, "MessageQueue");

            DataRow oDataRow = oDataSet.Tables[0].NewRow();
            oDataRow["MachineID"] = MachineID;
            oDataRow["userid"] = UserID;
            oDataRow["MessageText"] = Message;
            // The timestamp comes from GetServerTime rather than the local clock.
            oDataRow["MessageDate"] = GetServerTime();
            oDataRow["MessageName"] = sMessageName;
            // Each row gets a new MessageID, so posting the same message twice yields two separate
            // rows.
            oDataRow["MessageID"] = Guid.NewGuid();
            // Flags are stored as 0 or 1, and every new row starts unprocessed, unread and without
            // an error.
            oDataRow["BackGroundProcessing"] = Convert.ToInt32(BackGroundProcessing);
            oDataRow["DisplayMessageToUser"] = Convert.ToInt32(DisplayMessageToUser);
            oDataRow["ProcessingFinished"] = 0;
            oDataRow["MessageRead"] = 0;
            oDataRow["ErrorOccurred"] = 0;

            oDataSet.Tables[0].Rows.Add(oDataRow);

            oDataAdapter.Update(oDataSet, "MessageQueue");
        }
        #endregion Private Methods

        public override clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, Guid QuoteID)
        {
            // QuoteID is ignored; loading goes by the line item master ID alone.
            return LoadLineItemMaster(lineItemMasterId);
        }

        /// <summary>
        /// Only this overload, and the one above that forwards to it, rejects Guid.Empty; the
        /// schema-version and loading-options overloads pass an empty ID straight on.
        /// </summary>
        public override clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId)
        {
            if (lineItemMasterId == Guid.Empty)
            {
                throw new Exception("LineItemMasterID cannot be empty.");
            }

            return LoadLineItemMaster(lineItemMasterId, null, null);
        }

        public clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, QuoteRowSchemaVersions quoteRowSchemaVersion)
        {
            return LoadLineItemMaster(lineItemMasterId, null, quoteRowSchemaVersion);
        }

        public override clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, LineLoadingOptions loadingOptions)
        {
            return LoadLineItemMaster(lineItemMasterId, loadingOptions, null);
        }

        private clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, LineLoadingOptions loadingOptions, QuoteRowSchemaVersions? quoteRowSchemaVersion)
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                clsLineItemMaster lineItemMaster = new clsLineItemMaster { LineItemMasterID = lineItemMasterId };
                // A null loadingOptions becomes a default that skips unit drawings only in the
                // ItemLink context. Because the lambda assigns to the captured parameters, a rerun
                // of the lambda reuses the options and version resolved on the first run.
                loadingOptions = loadingOptions ?? new LineLoadingOptions { SkipLoadingUnitDrawings = (Context == RemoteDataAccessSQLContext.ItemLink) };
                // With no version given, it is looked up for this line item master on the same
                // connection.
                quoteRowSchemaVersion = quoteRowSchemaVersion ?? GetQuoteSchemaVersionByLineItemMaster(lineItemMaster.LineItemMasterID, conn);

                // Any version other than VersionOne or VersionTwo, including one returned by the
                // lookup, throws before the shared loaders run.
                switch (quoteRowSchemaVersion)
                {
                    case QuoteRowSchemaVersions.VersionOne:
                        LoadLineItemMasterSchemaVersionOne(lineItemMaster, loadingOptions, conn);
                        break;
                    case QuoteRowSchemaVersions.VersionTwo:
                        LoadLineItemMasterSchemaVersionTwo(lineItemMaster, loadingOptions, conn);
                        break;
                    default:
                        throw new Exception("Unhandled quote schema version: " + quoteRowSchemaVersion);
                }

                // Runs after the version-specific loader, on the same object and connection.
                LoadLineItemMasterSchemaIndependentFunctions(lineItemMaster, conn);

                // The two-step copy happens only when AppConfig exists, its
                // TwoStepStoresCustomerPricingInExtraFields flag is on and the line item master is
                // on a two-step quote; the single item is wrapped in a list for the list-based
                // helper.
                if (AppConfig != null && AppConfig.TwoStepStoresCustomerPricingInExtraFields && IsLIMOnATwoStepQuote(lineItemMaster.LineItemMasterID, conn))
                {
                    TwoStepCopyExtraFieldsToCustomerPrices(new LineItemMasterList { lineItemMaster });
                }

                return lineItemMaster;
            });
        }

        /// <summary>
        /// Loads the parts that do not depend on the row schema version, all on the given
        /// connection and in this order.
        /// </summary>
        private void LoadLineItemMasterSchemaIndependentFunctions(clsLineItemMaster oLIM, SqlConnection conn)
        {
            LoadLineItemMasterAdditionalDrawings(oLIM, conn);
            LoadLineItemMasterTouchQuoteTabletInformation(oLIM, conn);
            LoadLineItemMasterTouchQuoteTakeoffData(oLIM, conn);
            LoadLineItemMasteri360LineInformation(oLIM, conn);
            LoadLineItemMasterMyBuildLineInformation(oLIM, conn);
            LoadLineItemMasterWebViewInformation(oLIM, conn);

            // A ClientSKUID of 0 skips the description lookup, leaving ClientSKU as it was.
            if (oLIM.ClientSKUID != 0)
            {
                oLIM.ClientSKU = m_oSKUDataAccess.GetStockUnitDescription(oLIM.BrandID, oLIM.ClientSKUID, conn);
            }

            oLIM.ReorderDetails = LineItemMasterReorderDetailsLoad(oLIM.LineItemMasterID, conn);
            oLIM.AssociatedProductGroups = GetLIMAssociatedProductGroups(oLIM.LineItemMasterID, conn);
        }

        /// <summary>
        /// Returns only top-level line item masters of the quote, those whose
        /// ParentLineItemMasterID is NULL; a quote with none yields an empty list, not null.
        /// </summary>
        public override List<Guid> GetLineItemMasterIDs(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                List<Guid> oLineItemIDs = new List<Guid>();
                using (SqlCommand oCommand = new SqlCommand("select lineitemmasterid from lineitemmaster where quoteid = @QuoteID and ParentLineItemMasterID is null", conn))
                {
                    // The parameter is typed explicitly as UniqueIdentifier instead of being
                    // inferred from the value.
                    SqlParameter prmParam = new SqlParameter("@QuoteID", System.Data.SqlDbType.UniqueIdentifier);
                    prmParam.Value = QuoteID;
                    oCommand.Parameters.Add(prmParam);

                    oCommand.CommandType = System.Data.CommandType.Text;
                    oCommand.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader rdr = oCommand.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            oLineItemIDs.Add(rdr.GetGuid(0));
                        }
                    }
                }

                return oLineItemIDs;
            });
        }

        public override clsPreferencesList GetQuotePreferences(Guid QuoteID, bool AllPrefs)
        {
            // Returns a new empty list whatever QuoteID and AllPrefs are, without touching the
            // database.
            return new clsPreferencesList();
        }

        public override clsPreferencesList GetUserPreferencesAll()
        {
            // Runs through m_oRetryNoEnlist, so the read gets a connection and no transaction.
            return m_oRetryNoEnlist.ExecuteWithRetry((conn) =>
            {
                return GetUserPreferencesAll(conn);
            });
        }

        /// <summary>
        /// Reads every preferences row for the UserID member. The string columns are cast directly,
        /// so a NULL in any of them throws InvalidCastException, and BrandID goes through
        /// Convert.ToInt32, which also throws on DBNull.
        /// </summary>
        private clsPreferencesList GetUserPreferencesAll(SqlConnection centerpointConnection)
        {
            clsPreferences oPref;
            clsPreferencesList oPrefList = new clsPreferencesList();

            using (var cmd = new SqlCommand("select * from preferences where UserID = @UserID", centerpointConnection))
            {

                SqlParameter prmParam = new SqlParameter("@UserID", System.Data.SqlDbType.UniqueIdentifier);
                prmParam.Value = UserID;
                cmd.Parameters.Add(prmParam);

                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.Text;

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        oPref = new clsPreferences();
                        oPref.Name = (String)reader["Name"];
                        oPref.AnswerName = (String)reader["QuestionAnswerName"];
                        oPref.AnswerValue = (String)reader["QuestionAnswerValue"];
                        oPref.GroupName = (String)reader["GroupName"];
                        oPref.BrandID = System.Convert.ToInt32(reader["BrandID"]);
                        oPref.BackendGroupName = (String)reader["BackendGroupName"];
                        oPref.HeaderName = (String)reader["HeaderName"];
                        oPrefList.Add(oPref);
                    }
                }
            }

            return oPrefList;
        }
    }
}
