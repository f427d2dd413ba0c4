/*
 * Acts as a data-access front for quotes, disclaimers, messages, security settings, application
 * and brand permissions, email queueing and unit hash checks. Many public overrides hand their
 * arguments to m_oRemoteDataAccessSQL, and DeleteGroup and DeleteSecuritySettings hand theirs to
 * m_oDataAccess; these pass arguments and results through unchanged. The rest call SetContext, run
 * a private method with a P suffix, then ask InvalidToken whether the attempt failed on its token.
 * On failure they call InitializeRemoteComponent(true) and repeat the same call once with the same
 * arguments, throwing the exception built by CommonFunctions.CreateInvalidTokenMessageException if
 * the token is still invalid. The retrying methods therefore depend on that call order and on
 * whatever state those three helpers share.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using System.Data;
using System.Xml;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;

using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;

using WeltaRia;
using ZALDETIA.StockUnitDataAccess;
using System.Net.Configuration;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        #region Interface to SQL::RemoteDataAccessSQL

        /// <summary>
        /// Forwards without SetContext or an InvalidToken check. This method therefore never
        /// retries and never raises the invalid-token exception itself; whatever the inner call
        /// returns or throws reaches the caller unchanged.
        /// </summary>
        public override void SaveInstaller(ZALDETIA.CommonLibrary.Installer InstallerToSave)
        {
            m_oRemoteDataAccessSQL.SaveInstaller(InstallerToSave);
        }

        public override void SavePayTerm(ZALDETIA.CommonLibrary.PayTerms payTerm)
        {
            m_oRemoteDataAccessSQL.SavePayTerm(payTerm);
        }

        /// <summary>
        /// Takes the certification text and the quote ID separately, while the overload below takes
        /// the whole quote object; both hand off unchanged.
        /// </summary>
        public override void SaveQuoteCertification(string certification, System.Guid quoteID)
        {
            m_oRemoteDataAccessSQL.SaveQuoteCertification(certification, quoteID);
        }

        public override void SaveQuoteCertification(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
        {
            m_oRemoteDataAccessSQL.SaveQuoteCertification(oQuote);
        }

        /// <summary>
        /// The bool result is the inner call's result, returned without inspection.
        /// </summary>
        public override bool SaveQuoteHeaderExpandableFied(ZALDETIA.CommonLibrary.QuoteHeaderExpandableField QHEF)
        {
            return m_oRemoteDataAccessSQL.SaveQuoteHeaderExpandableFied(QHEF);
        }

        /// <summary>
        /// Unlike SaveQuoteHistory below, this overload takes the quote ID as its own argument next
        /// to the history entry.
        /// </summary>
        public override void SaveResourceSchedulingQuoteNotesHistory(ZALDETIA.CommonLibrary.Quotation.HistoryEntry he, System.Guid quoteId)
        {
            m_oRemoteDataAccessSQL.SaveResourceSchedulingQuoteNotesHistory(he, quoteId);
        }

        public override void SaveQuoteHistory(ZALDETIA.CommonLibrary.Quotation.HistoryEntry he)
        {
            m_oRemoteDataAccessSQL.SaveQuoteHistory(he);
        }

        public override void SaveQuoteOrderAck(string orderAck, System.Guid quoteID)
        {
            m_oRemoteDataAccessSQL.SaveQuoteOrderAck(orderAck, quoteID);
        }

        public override void SaveSalesPerson(ZALDETIA.CommonLibrary.SalesRep salesRep)
        {
            m_oRemoteDataAccessSQL.SaveSalesPerson(salesRep);
        }

        public override void SaveSalesTerritory(ZALDETIA.CommonLibrary.SalesTerritory salesTerritory)
        {
            m_oRemoteDataAccessSQL.SaveSalesTerritory(salesTerritory);
        }

        /// <summary>
        /// Uses the retry pattern: SetContext, one attempt through the P method, then a token
        /// check. Example: if the first attempt leaves the token invalid, the component is
        /// reinitialized and the delete runs again. If the second attempt succeeds the method
        /// returns normally; if the token is still invalid it throws. The P method runs at most
        /// twice.
        /// </summary>
        public override void DeleteSalesTerritory(int salesTerritoryID)
        {
            // Comes before the first attempt, so the P call runs with the context this method has
            // just set.
            SetContext();
            DeleteSalesTerritoryP(salesTerritoryID);
            // Checked only after the call, so the first attempt runs before the token is tested. A
            // valid token here means the method ends after one attempt.
            if (InvalidToken())
            {
                // Reinitializes with true before the repeat. Without this step the second attempt
                // would run against the same state as the first.
                InitializeRemoteComponent(true);
                DeleteSalesTerritoryP(salesTerritoryID);
                // A second invalid token ends the method with an exception instead of another
                // retry, so the calls are bounded at two.
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void SaveShippingBranch(ZALDETIA.CommonLibrary.ShippingBranch sb)
        {
            m_oRemoteDataAccessSQL.SaveShippingBranch(sb);
        }

        public override void SaveShippingMethod(ZALDETIA.CommonLibrary.Scheduling.ShippingMethod sm)
        {
            m_oRemoteDataAccessSQL.SaveShippingMethod(sm);
        }

        public override void SaveShippingZone(ZALDETIA.CommonLibrary.Scheduling.ShippingZone sz)
        {
            m_oRemoteDataAccessSQL.SaveShippingZone(sz);
        }

        public override void SetClientShippingDefault(System.Guid ID, bool flag)
        {
            m_oRemoteDataAccessSQL.SetClientShippingDefault(ID, flag);
        }

        /// <summary>
        /// The returned flag comes from whichever attempt ran last. Example: the first attempt
        /// returns false with an invalid token, reinitialization follows, and the second returns
        /// true, so the method returns true and the first value is discarded.
        /// </summary>
        public override bool SetFaxSentFlagForQuote(System.Guid QuoteID, int Value)
        {
            SetContext();
            // Holds the first attempt's result, which is returned only if the token check passes.
            bool bReturnValue = SetFaxSentFlagForQuoteP(QuoteID, Value);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = SetFaxSentFlagForQuoteP(QuoteID, Value);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bReturnValue;
        }

        /// <summary>
        /// Returns the bool from the last attempt made by ValidClientDisclaimerForClientP for this
        /// disclaimer id and client, under the same two-attempt limit.
        /// </summary>
        public override bool ValidClientDisclaimerForClient(int id, Guid clientID)
        {
            SetContext();
            bool bReturnValue = ValidClientDisclaimerForClientP(id, clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = ValidClientDisclaimerForClientP(id, clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bReturnValue;
        }

        /// <summary>
        /// Looks up one disclaimer's text by its integer id. The string from the first attempt is
        /// replaced if a retry happens.
        /// </summary>
        public override string GetClientDisclaimer(int id)
        {
            SetContext();
            string sReturnValue = GetClientDisclaimerP(id);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sReturnValue = GetClientDisclaimerP(id);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sReturnValue;
        }

        /// <summary>
        /// Returns a NameIDList for the client, a lighter result than the ClientDisclaimerList
        /// returned by GetDisclaimersForClient below. Both follow the same retry sequence.
        /// </summary>
        public override NameIDList GetDisclaimersForClientLimitedInfo(Guid clientID)
        {
            SetContext();
            NameIDList cdTemp = GetDisclaimersForClientLimitedInfoP(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                cdTemp = GetDisclaimersForClientLimitedInfoP(clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return cdTemp;
        }

        /// <summary>
        /// Returns the integer id that GetDefaultDisclaimerForClientP gives for the client, taken
        /// from the second attempt when a retry occurs.
        /// </summary>
        public override int GetDefaultDisclaimerForClient(Guid clientID)
        {
            SetContext();
            int iTemp = GetDefaultDisclaimerForClientP(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iTemp = GetDefaultDisclaimerForClientP(clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return iTemp;
        }

        /// <summary>
        /// Returns the full ClientDisclaimerList for one client; the list reference from a failed
        /// first attempt is overwritten by the retry.
        /// </summary>
        public override ParadigmPlus.WebCommon.ClientDisclaimerList GetDisclaimersForClient(Guid clientID)
        {
            SetContext();
            ParadigmPlus.WebCommon.ClientDisclaimerList cdTemp = GetDisclaimersForClientP(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                cdTemp = GetDisclaimersForClientP(clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return cdTemp;
        }

        /// <summary>
        /// Deletes by integer id with the retry pattern. The second attempt repeats the whole P
        /// call with the same id.
        /// </summary>
        public override void DeleteClientDisclaimer(int id)
        {
            SetContext();
            DeleteClientDisclaimerP(id);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientDisclaimerP(id);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Passes the same disclaimer object to both attempts, so the retry resubmits exactly what
        /// the first attempt received.
        /// </summary>
        public override void SaveClientDisclaimer(ParadigmPlus.WebCommon.ClientDisclaimer disclaimer)
        {
            SetContext();
            SaveClientDisclaimerP(disclaimer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveClientDisclaimerP(disclaimer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Both the disclaimer ID and the integer value are passed unchanged to each attempt.
        /// </summary>
        public override void SetClientDisclaimerAsDefault(int ID, int value)
        {
            SetContext();
            SetClientDisclaimerAsDefaultP(ID, value);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SetClientDisclaimerAsDefaultP(ID, value);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Forwards the logging info without a context or token step.
        /// </summary>
        public override void SendUploadQuoteLoggingInfo(UploadQuoteErrorLoggingInfo info)
        {
            m_oRemoteDataAccessSQL.SendUploadQuoteLoggingInfo(info);
        }

        /// <summary>
        /// The quote is passed by reference through to the inner call, so any reassignment made
        /// there replaces the caller's StandardQuote variable. This overload omits the
        /// includePendingQuotes argument taken by the next one.
        /// </summary>
        public override bool LoadIntegrationQuoteInfo(ref ZALDETIA.DealerIntegration.Framework.StandardQuote quote, object additionalSettings)
        {
            return m_oRemoteDataAccessSQL.LoadIntegrationQuoteInfo(ref quote, additionalSettings);
        }

        /// <summary>
        /// Adds includePendingQuotes to the forwarded call; the ref quote behaves as in the
        /// overload above.
        /// </summary>
        public override bool LoadIntegrationQuoteInfo(ref ZALDETIA.DealerIntegration.Framework.StandardQuote quote, object additionalSettings, bool includePendingQuotes)
        {
            return m_oRemoteDataAccessSQL.LoadIntegrationQuoteInfo(ref quote, additionalSettings, includePendingQuotes);
        }

        /// <summary>
        /// The userID argument is forwarded by reference, so any value the inner call assigns to it
        /// reaches the caller together with the bool result.
        /// </summary>
        public override bool VerifyUserCredentials(string userName, string password, ref System.Guid userID)
        {
            return m_oRemoteDataAccessSQL.VerifyUserCredentials(userName, password, ref userID);
        }

        /// <summary>
        /// Returns the bool of the last attempt, so a successful retry overrides whatever the first
        /// attempt returned.
        /// </summary>
        public override bool UpdateQuoteDealerIntegrationFlag(System.Guid quoteID, int dealerIntegrationFlag)
        {
            SetContext();
            bool bReturnValue = UpdateQuoteDealerIntegrationFlagP(quoteID, dealerIntegrationFlag);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = UpdateQuoteDealerIntegrationFlagP(quoteID, dealerIntegrationFlag);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return bReturnValue;
        }

        /// <summary>
        /// Forwards the quote ID, error status and message to both attempts without changing them.
        /// </summary>
        public override void UpdateQuoteErrorStatusAndMessage(System.Guid quoteID, ZALDETIA.CommonLibrary.Quotation.QuoteErrors errorStatus, string errorStatusMessage)
        {
            SetContext();
            UpdateQuoteErrorStatusAndMessageP(quoteID, errorStatus, errorStatusMessage);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateQuoteErrorStatusAndMessageP(quoteID, errorStatus, errorStatusMessage);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Forwards a query for quote IDs filtered by user, status, dealer integration flag and
        /// minimum order date.
        /// </summary>
        public override List<System.Guid> GetQuotesForUserByDealerFlag(System.Guid userID, int quoteStatus, int dealerIntegrationFlag, System.DateTime minimumOrderDate)
        {
            return m_oRemoteDataAccessSQL.GetQuotesForUserByDealerFlag(userID, quoteStatus, dealerIntegrationFlag, minimumOrderDate);
        }

        /// <summary>
        /// Adds pendingIntegrationTimeLimit to the forwarded query; the other four filters match
        /// the overload above.
        /// </summary>
        public override List<System.Guid> GetQuotesForUserByDealerFlag(System.Guid userID, int quoteStatus, int dealerIntegrationFlag, System.DateTime minimumOrderDate, int pendingIntegrationTimeLimit)
        {
            return m_oRemoteDataAccessSQL.GetQuotesForUserByDealerFlag(userID, quoteStatus, dealerIntegrationFlag, minimumOrderDate, pendingIntegrationTimeLimit);
        }

        /// <summary>
        /// All seven arguments, including the update list and lastServerUpdate, are passed straight
        /// through, and the inner bool is returned.
        /// </summary>
        public override bool PostUpdateQuoteFieldsMessage(System.Guid quoteID, System.Guid userIDtoSkip, string quoteNumber, ZALDETIA.CommonLibrary.NameValue.clsNameValueList updateFields, bool backgroundProcessing, bool displayMessageToUser, System.DateTime lastServerUpdate)
        {
            return m_oRemoteDataAccessSQL.PostUpdateQuoteFieldsMessage(quoteID, userIDtoSkip, quoteNumber, updateFields, backgroundProcessing, displayMessageToUser, lastServerUpdate);
        }
        /// <summary>
        /// The column name, value and System.Type reach the inner call as given; no checks are made
        /// here.
        /// </summary>
        public override bool SetFieldForQuote(System.Guid QuoteID, string columnName, object data, System.Type type)
        {
            return m_oRemoteDataAccessSQL.SetFieldForQuote(QuoteID, columnName, data, type);
        }

        /// <summary>
        /// Forwards the table name, selection column and value, target column, data and type in
        /// that order, unchanged.
        /// </summary>
        public override void SetFieldForTable(string TableName, string SelectCriteriaColumn, string SelectCriteriaValue, string ColumnNameToUpdate, object data, System.Type type)
        {
            m_oRemoteDataAccessSQL.SetFieldForTable(TableName, SelectCriteriaColumn, SelectCriteriaValue, ColumnNameToUpdate, data, type);
        }

        /// <summary>
        /// A call with only a quote ID and time resolves to this overload. The source argument
        /// defaults to "Source not set", and the call is forwarded without a context or token step.
        /// </summary>
        public override bool SetLastUpdateTime(System.Guid QuoteID, System.DateTime LastServerUpdate, string source = "Source not set")
        {
            return m_oRemoteDataAccessSQL.SetLastUpdateTime(QuoteID, LastServerUpdate, source);
        }

        /// <summary>
        /// Chosen when a bool Log argument is supplied. Unlike the overload above, it goes through
        /// the SetContext and retry path, and the source default is the same text.
        /// </summary>
        public override bool SetLastUpdateTime(System.Guid QuoteID, System.DateTime LastServerUpdate, bool Log, string source = "Source not set")
        {
            SetContext();
            bool bReturnValue = SetLastUpdateTimeP(QuoteID, LastServerUpdate, Log, source);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = SetLastUpdateTimeP(QuoteID, LastServerUpdate, Log, source);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return bReturnValue;
        }

        /// <summary>
        /// Forwards the status change with no return value and no token handling.
        /// </summary>
        public override void SetQuoteStatus(System.Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status)
        {
            m_oRemoteDataAccessSQL.SetQuoteStatus(QuoteID, status);
        }

        /// <summary>
        /// Sets the verification status together with the modifying and completing user IDs in one
        /// forwarded call.
        /// </summary>
        public override void SetQuoteVerificationStatusFields(System.Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses Status, System.Guid VerificationStatusModifiedUserID, System.Guid VerificationCompletedUserID)
        {
            m_oRemoteDataAccessSQL.SetQuoteVerificationStatusFields(QuoteID, Status, VerificationStatusModifiedUserID, VerificationCompletedUserID);
        }

        /// <summary>
        /// Sends the report info XML string for the quote through the retry pattern; the same
        /// string is passed to both attempts.
        /// </summary>
        public override void SetReportInfoComp(System.Guid QuoteID, string ReportInfoXML)
        {
            SetContext();
            SetReportInfoCompP(QuoteID, ReportInfoXML);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SetReportInfoCompP(QuoteID, ReportInfoXML);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Forwards directly, unlike SendEmailMessage and SendNonQuoteReportEmail below, which
        /// retry on an invalid token.
        /// </summary>
        public override bool SendReportEmail(ZALDETIA.CommonLibrary.Quotation.clsQuotation currentQuote, string subject, string emailAddress, string fromEmail, string emailMessage, string reportName, string reportOptionXML, System.Guid submittedByUserID)
        {
            return m_oRemoteDataAccessSQL.SendReportEmail(currentQuote, subject, emailAddress, fromEmail, emailMessage, reportName, reportOptionXML, submittedByUserID);
        }

        /// <summary>
        /// Returns the bool from the last SendEmailMessageP attempt; the four string arguments are
        /// reused unchanged on the retry.
        /// </summary>
        public override bool SendEmailMessage(string emailTo, string emailFrom, string emailSubject, string emailMessage)
        {
            SetContext();
            bool bReturnValue = SendEmailMessageP(emailTo, emailFrom, emailSubject, emailMessage);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = SendEmailMessageP(emailTo, emailFrom, emailSubject, emailMessage);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bReturnValue;
        }

        /// <summary>
        /// All nine arguments are repeated in the same order on the retry, and the returned bool is
        /// that of the last attempt.
        /// </summary>
        public override bool SendNonQuoteReportEmail(string messageTo, string messageFrom, string subject, string message, ZALDETIA.CommonLibrary.EmailPriority priority, string reportName, string reportOptionsXML, ZALDETIA.CommonLibrary.EmailQueueNonQuoteReportTypes reportType, string dataSourceXML)
        {
            SetContext();
            bool bReturnValue = SendNonQuoteReportEmailP(messageTo, messageFrom, subject, message, priority, reportName, reportOptionsXML, reportType, dataSourceXML);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = SendNonQuoteReportEmailP(messageTo, messageFrom, subject, message, priority,
                    reportName, reportOptionsXML, reportType, dataSourceXML);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bReturnValue;
        }

        /// <summary>
        /// This overload also carries OwnerUserID; the one below passes only the assignee.
        /// </summary>
        public override bool SetSpecialOrderAssignment(System.Guid QuoteID, System.Guid AssignedToUserID, System.Guid OwnerUserID)
        {
            return m_oRemoteDataAccessSQL.SetSpecialOrderAssignment(QuoteID, AssignedToUserID, OwnerUserID);
        }

        /// <summary>
        /// Forwards with the quote ID and assignee only.
        /// </summary>
        public override bool SetSpecialOrderAssignment(System.Guid QuoteID, System.Guid AssignedToUserID)
        {
            return m_oRemoteDataAccessSQL.SetSpecialOrderAssignment(QuoteID, AssignedToUserID);
        }

        /// <summary>
        /// Passes the integer status and user ID to each attempt of
        /// SetSpecialOrderStatusAssignmentP.
        /// </summary>
        public override void SetSpecialOrderStatusAssignment(System.Guid QuoteID, int Status, Guid UserID)
        {
            SetContext();
            SetSpecialOrderStatusAssignmentP(QuoteID, Status, UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SetSpecialOrderStatusAssignmentP(QuoteID, Status, UserID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Accepts a list of child quote types, while the next overload accepts a single type; both
        /// return the inner DataSet unchanged.
        /// </summary>
        public override System.Data.DataSet SumOfLineItems(System.Guid oQuoteID, List<ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes> TypesList)
        {
            return m_oRemoteDataAccessSQL.SumOfLineItems(oQuoteID, TypesList);
        }

        public override System.Data.DataSet SumOfLineItems(System.Guid oQuoteID, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes eType)
        {
            return m_oRemoteDataAccessSQL.SumOfLineItems(oQuoteID, eType);
        }

        /// <summary>
        /// Returns whether the hash and check digit were found, as reported by the last attempt of
        /// UnitDrawingHashExistsP.
        /// </summary>
        public override bool UnitDrawingHashExists(string hashCode, int checkDigit)
        {

            SetContext();
            bool bReturnValue = UnitDrawingHashExistsP(hashCode, checkDigit);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = UnitDrawingHashExistsP(hashCode, checkDigit);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bReturnValue;
        }

        /// <summary>
        /// Adds checkAttributeXML to the lookup; the result comes from the second attempt if the
        /// first left the token invalid.
        /// </summary>
        public override bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXML)
        {
            SetContext();
            bool bReturnValue = UnitHashExistsP(hashCode, checkDigit, checkAttributeXML);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bReturnValue = UnitHashExistsP(hashCode, checkDigit, checkAttributeXML);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bReturnValue;
        }

        /// <summary>
        /// Forwards the group ID with no context or token step.
        /// </summary>
        public override void UpdateEngineerFlagOnUsers(Guid GroupID)
        {
            m_oRemoteDataAccessSQL.UpdateEngineerFlagOnUsers(GroupID);
        }

        /// <summary>
        /// Passes bCanUpdate through together with the settings object.
        /// </summary>
        public override void UpdateGroupSecuritys(ZALDETIA.CommonLibrary.GroupSecuritys oGroupSecuritys, bool bCanUpdate)
        {
            m_oRemoteDataAccessSQL.UpdateGroupSecuritys(oGroupSecuritys, bCanUpdate);
        }

        /// <summary>
        /// Returns the string list from the last attempt made by GetUsersInGroupP.
        /// </summary>
        public override List<string> GetUsersInGroup(Guid groupID)
        {
            SetContext();
            List<string> sUsersInGroup = GetUsersInGroupP(groupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sUsersInGroup = GetUsersInGroupP(groupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sUsersInGroup;
        }

        /// <summary>
        /// Goes to m_oDataAccess rather than m_oRemoteDataAccessSQL, and calls neither SetContext
        /// nor InvalidToken.
        /// </summary>
        public override void DeleteGroup(Guid groupID)
        {
            m_oDataAccess.DeleteGroup(groupID);
        }

        /// <summary>
        /// Like DeleteGroup, this forwards to m_oDataAccess with the settings string unchanged.
        /// </summary>
        public override void DeleteSecuritySettings(string settingsToDelete)
        {
            m_oDataAccess.DeleteSecuritySettings(settingsToDelete);
        }

        public override void CleanUpDuplicateSecuritySettings()
        {
            m_oRemoteDataAccessSQL.CleanUpDuplicateSecuritySettings();
        }

        /// <summary>
        /// The AddHistoryEntry flag is forwarded along with the status and user.
        /// </summary>
        public override void UpdateQuoteVerificationStatus(System.Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses Status, System.Guid UserID, bool AddHistoryEntry)
        {
            m_oRemoteDataAccessSQL.UpdateQuoteVerificationStatus(QuoteID, Status, UserID, AddHistoryEntry);
        }

        /// <summary>
        /// Applies the ReadOnly flag through the retry pattern; the second attempt sends the same
        /// value.
        /// </summary>
        public override void UpdateReadOnlyFlag(System.Guid QuoteID, bool ReadOnly)
        {
            SetContext();
            UpdateReadOnlyFlagP(QuoteID, ReadOnly);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateReadOnlyFlagP(QuoteID, ReadOnly);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void UpdateSecuritySettings(ZALDETIA.CommonLibrary.SecuritySettings oSecuritySettings, bool bCanUpdate)
        {
            m_oRemoteDataAccessSQL.UpdateSecuritySettings(oSecuritySettings, bCanUpdate);
        }

        /// <summary>
        /// Passes the line item ID and timestamp unchanged to each attempt.
        /// </summary>
        public override void UpdateSpecialOrderEmail(System.Guid LineItemID, System.DateTime timestamp)
        {
            SetContext();
            UpdateSpecialOrderEmailP(LineItemID, timestamp);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateSpecialOrderEmailP(LineItemID, timestamp);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Sets the opened status for a line item with the same two-attempt limit.
        /// </summary>
        public override void UpdateSpecialOrderOpened(System.Guid LineItemID, bool status)
        {
            SetContext();
            UpdateSpecialOrderOpenedP(LineItemID, status);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateSpecialOrderOpenedP(LineItemID, status);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns the manufacturer flag from the last attempt made by UserIsManufacturerP.
        /// </summary>
        public override bool UserIsManufacturer(System.Guid UserID)
        {
            SetContext();
            bool bManufacturerUser = UserIsManufacturerP(UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bManufacturerUser = UserIsManufacturerP(UserID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bManufacturerUser;
        }

        public override bool ValidateGroups(string sName)
        {
            return m_oRemoteDataAccessSQL.ValidateGroups(sName);
        }

        /// <summary>
        /// Forwards the name and SecuritySettingID and returns the inner bool.
        /// </summary>
        public override bool ValidateSecuritySettings(string sName, Guid SecuritySettingID)
        {
            return m_oRemoteDataAccessSQL.ValidateSecuritySettings(sName, SecuritySettingID);
        }

        /// <summary>
        /// The data argument is forwarded by reference, so a value written by the inner call is
        /// what the caller sees after the call returns.
        /// </summary>
        public override bool ViewFieldForQuote(System.Guid QuoteID, string columnName, ref object data, System.Type type)
        {
            return m_oRemoteDataAccessSQL.ViewFieldForQuote(QuoteID, columnName, ref data, type);
        }

        /// <summary>
        /// All ten arguments, including the price, cash deposits and flags, are reused unchanged if
        /// the first attempt is retried. The bool returned is that of the last attempt.
        /// </summary>
        public override bool WillQuoteExceedClientCreditLimit(System.Guid ClientID, System.Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity)
        {
            SetContext();
            bool bResult = false;
            bResult = WillQuoteExceedClientCreditLimitP(ClientID, QuoteID, QuotePrice, CashDeposits, CalculateQuoteInfoOnServer, CheckOutstandingQuotes, DeductCashDeposits, DeductCreditMemos, PackingChargeInHandling, PackingChargeUseQuantity);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bResult = WillQuoteExceedClientCreditLimitP(ClientID, QuoteID, QuotePrice, CashDeposits, CalculateQuoteInfoOnServer, CheckOutstandingQuotes, DeductCashDeposits, DeductCreditMemos, PackingChargeInHandling, PackingChargeUseQuantity);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bResult;
        }

        /// <summary>
        /// Unlike the other retrying methods, both attempts call m_oDataAccess.IsClientOnCreditHold
        /// directly rather than a P method, yet they still use SetContext, InvalidToken and
        /// reinitialization.
        /// </summary>
        public override bool IsClientOnCreditHold(Guid clientID)
        {
            SetContext();
            bool bResult = m_oDataAccess.IsClientOnCreditHold(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bResult = m_oDataAccess.IsClientOnCreditHold(clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bResult;
        }

        /// <summary>
        /// The list returned is the one produced by the last call of
        /// CheckLineItemMasterUnitHashCodesP for the given data.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.LineItemMasterHashCodeReturnDataList CheckLineItemMasterUnitHashCodes(LineItemMasterHashCodeData data)
        {
            SetContext();
            LineItemMasterHashCodeReturnDataList hashData = new LineItemMasterHashCodeReturnDataList();
            hashData = CheckLineItemMasterUnitHashCodesP(data);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                hashData = CheckLineItemMasterUnitHashCodesP(data);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return hashData;
        }

        public override bool SaveMessages(System.Collections.Generic.List<ZALDETIA.CommonLibrary.Message> alMessages)
        {
            return m_oRemoteDataAccessSQL.SaveMessages(alMessages);
        }

        /// <summary>
        /// The result is the Message from the last GetNextMessageP attempt.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Message GetNextMessage()
        {
            SetContext();
            ZALDETIA.CommonLibrary.Message oTempMessage = new Message();

            oTempMessage = GetNextMessageP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oTempMessage = GetNextMessageP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return oTempMessage;
        }

        /// <summary>
        /// Forwards the delete by message ID and returns the inner bool.
        /// </summary>
        public override bool DeleteMessage(System.Guid MessageID)
        {
            return m_oRemoteDataAccessSQL.DeleteMessage(MessageID);
        }

        public override bool DeleteAllMessages()
        {
            return m_oRemoteDataAccessSQL.DeleteAllMessages();
        }

        public override bool UpdateMessage(Message m)
        {
            return m_oRemoteDataAccessSQL.UpdateMessage(m);
        }

        /// <summary>
        /// Returns the MessageList from the last attempt made by GetDisplayMessagesP.
        /// </summary>
        public override ZALDETIA.CommonLibrary.MessageList GetDisplayMessages()
        {
            SetContext();
            ZALDETIA.CommonLibrary.MessageList tempML = GetDisplayMessagesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                tempML = GetDisplayMessagesP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return tempML;
        }

        /// <summary>
        /// Forwards the quote ID and the line item XML node together.
        /// </summary>
        public override bool UpdateLeadTime(Guid QuoteID, System.Xml.XmlNode LineItemMasters)
        {
            return m_oRemoteDataAccessSQL.UpdateLeadTime(QuoteID, LineItemMasters);
        }

        /// <summary>
        /// Passes the format provider through with the quote node and ID.
        /// </summary>
        public override bool UpdateQuoteFields(XmlNode quoteNode, Guid QuoteID, IFormatProvider format)
        {
            return m_oRemoteDataAccessSQL.UpdateQuoteFields(quoteNode, QuoteID, format);
        }

        /// <summary>
        /// Returns the count from the second attempt when the first left the token invalid.
        /// </summary>
        public override int GetUnreadMessageCount()
        {
            SetContext();
            int iRetVal = GetUnreadMessageCountP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iRetVal = GetUnreadMessageCountP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iRetVal;
        }

        public override List<ZALDETIA.CommonLibrary.Message> GetMessagesForQuote(Guid QuoteID)
        {
            return m_oRemoteDataAccessSQL.GetMessagesForQuote(QuoteID);
        }

        /// <summary>
        /// defaultReport is passed by reference, so the inner call can set it alongside the
        /// returned dictionary.
        /// </summary>
        public override System.Collections.Generic.Dictionary<string, string> GetInvoiceReports(ref string defaultReport)
        {
            return m_oRemoteDataAccessSQL.GetInvoiceReports(ref defaultReport);
        }

        public override string GetClientToMPInvoiceReport(System.Guid clientID)
        {
            return m_oRemoteDataAccessSQL.GetClientToMPInvoiceReport(clientID);
        }

        public override void UpdateClientToMPInvoiceReport(System.Guid clientID, string reportID)
        {
            m_oRemoteDataAccessSQL.UpdateClientToMPInvoiceReport(clientID, reportID);
        }

        /// <summary>
        /// defaultCurrencyID is passed by reference in the same way, next to the currency
        /// dictionary.
        /// </summary>
        public override Dictionary<int, string> GetCurrencies(ref int defaultCurrencyID)
        {
            return m_oRemoteDataAccessSQL.GetCurrencies(ref defaultCurrencyID);
        }

        /// <summary>
        /// Takes no arguments; returns the application names from the last attempt made by
        /// GetUserAllowedApplicationsP.
        /// </summary>
        public override List<string> GetUserAllowedApplications()
        {
            SetContext();
            List<string> sApps = GetUserAllowedApplicationsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sApps = GetUserAllowedApplicationsP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sApps;
        }

        /// <summary>
        /// Returns application names for a given user, while GetGroupsToApps below does the same
        /// for a group.
        /// </summary>
        public override List<string> GetUsersToApps(Guid userID)
        {
            SetContext();
            List<string> sApps = GetUsersToAppsP(userID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sApps = GetUsersToAppsP(userID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sApps;
        }

        public override List<string> GetGroupsToApps(Guid GroupID)
        {
            SetContext();
            List<string> sApps = GetGroupsToAppsP(GroupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sApps = GetGroupsToAppsP(GroupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return sApps;
        }

        /// <summary>
        /// Passes the six application flags to both attempts in the same order that SaveUsersToApps
        /// uses for a user.
        /// </summary>
        public override void SaveGroupsToApps(Guid GroupID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            SetContext();
            SaveGroupsToAppsP(GroupID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveGroupsToAppsP(GroupID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Mirrors SaveGroupsToApps with a user ID in place of the group ID.
        /// </summary>
        public override void SaveUsersToApps(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            SetContext();
            SaveUsersToAppsP(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveUsersToAppsP(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns integer brand ids for the user, taken from the last attempt made by
        /// GetUsersToBrandsP.
        /// </summary>
        public override List<int> GetUsersToBrands(Guid UserID)
        {
            SetContext();
            List<int> iBrands = GetUsersToBrandsP(UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iBrands = GetUsersToBrandsP(UserID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iBrands;
        }

        public override List<int> GetClientsToBrands(Guid ClientID)
        {
            SetContext();
            List<int> iBrands = GetClientsToBrandsP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iBrands = GetClientsToBrandsP(ClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iBrands;
        }

        /// <summary>
        /// ClientID is nullable and is passed as given, null included, together with the filter
        /// type and the active-only flag.
        /// </summary>
        public override List<int> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter, Guid UserID, Guid? ClientID, bool ActiveBrandsOnly)
        {
            SetContext();
            List<int> iBrands = GetBrandsAllowedP(BrandFilter, UserID, ClientID, ActiveBrandsOnly);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iBrands = GetBrandsAllowedP(BrandFilter, UserID, ClientID, ActiveBrandsOnly);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iBrands;
        }

        /// <summary>
        /// Returns the XML string from the last attempt made by GetClientSecurityXMLP for the
        /// parent and child client IDs.
        /// </summary>
        public override string GetClientSecurityXML(Guid ParentClientID, Guid ClientID)
        {
            SetContext();
            string strXML = GetClientSecurityXMLP(ParentClientID, ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                strXML = GetClientSecurityXMLP(ParentClientID, ClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return strXML;
        }

        /// <summary>
        /// Returns 0 for every QuoteID without calling SetContext or any data-access object.
        /// </summary>
        public override int GetQuoteDirtyBit(Guid QuoteID)
        {
            return 0;
        }
        #endregion

    }
}
