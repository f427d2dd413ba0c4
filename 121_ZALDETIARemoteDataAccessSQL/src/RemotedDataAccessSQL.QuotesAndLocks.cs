/*
 * Passes calls for client groupings, quote price locks, quote loading and saving, line item
 * masters, quote flags and errors, remoting and archive logs, quote locks and user preferences to
 * a remote data layer. Most methods follow the same order: SetContext, one call to m_oDataAccess
 * or to a P-suffixed helper, then an InvalidToken check. When that check is true,
 * InitializeRemoteComponent(true) runs and the call is repeated once; a second invalid token
 * throws the exception built by CommonFunctions. Short overloads fill in default arguments and
 * pass to the full overload, so the retry runs only once per request. GetVersionID,
 * SavePreferences and SaveFavorite go straight to m_oRemoteDataAccessSQL without this wrapper.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, UserManagement.IUserManagementDataAccess
    {
		/// <summary>
		/// Removes the grouping links under parentID through m_oDataAccess. It is the plainest form
		/// of the retry wrapper that the other methods here repeat with different calls and return
		/// types.
		/// </summary>
		public override void DeleteClientGroupingToCustomGroup(Guid parentID)
		{
			// SetContext runs once, before the first attempt. The retry path calls
			// InitializeRemoteComponent but does not call SetContext again, so the second attempt
			// runs in the context set here.
			SetContext();

			m_oDataAccess.DeleteClientGroupingToCustomGroup(parentID);

            // The token is checked after the call, not before, so the first attempt always runs. A
            // true result reinitialises the remote component with true and repeats the identical
            // call with the same argument.
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                m_oDataAccess.DeleteClientGroupingToCustomGroup(parentID);

                // A second invalid token is not retried again. The exception is thrown instead, so
                // each call to this method makes at most two attempts.
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
		}

		/// <summary>
		/// Same retry wrapper as the grouping delete above, keyed by groupID. The void call gives
		/// no result, so success is signalled only by not throwing.
		/// </summary>
		public override void DeleteClientToCustomGroup(Guid groupID)
		{
			SetContext();

			m_oDataAccess.DeleteClientToCustomGroup(groupID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                m_oDataAccess.DeleteClientToCustomGroup(groupID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
		}

		/// <summary>
		/// All seven arguments go unchanged to both attempts. Nothing is checked here, so null or
		/// empty strings and any groupHierarchyID value reach m_oDataAccess exactly as given.
		/// </summary>
		public override void UpdateClientGroupValues(Guid groupID, string groupBackendName, string groupType, Boolean excludeFromVendorExport, Int32 groupHierarchyID, string integrationID, string integrationID2)
		{
			SetContext();

			m_oDataAccess.UpdateClientGroupValues(groupID, groupBackendName, groupType, excludeFromVendorExport, groupHierarchyID, integrationID, integrationID2);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                m_oDataAccess.UpdateClientGroupValues(groupID, groupBackendName, groupType, excludeFromVendorExport, groupHierarchyID, integrationID, integrationID2);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
		}

        /// <summary>
        /// Deletes the custom group identified by groupID through m_oDataAccess. It uses the same
        /// single-retry token handling as the other void wrappers.
        /// </summary>
        public override void DeleteCustomClientGroup(Guid groupID)
		{
			SetContext();

			m_oDataAccess.DeleteCustomClientGroup(groupID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

				m_oDataAccess.DeleteCustomClientGroup(groupID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
		}

		/// <summary>
		/// Returns the flag from the last attempt made.
		/// </summary>
		public override bool HasActiveClientGroupings()
		{
			SetContext();

			Boolean blnHasGroupings = m_oDataAccess.HasActiveClientGroupings();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

				// The retry overwrites blnHasGroupings, so a value read while the token was
				// invalid is never returned.
				blnHasGroupings = m_oDataAccess.HasActiveClientGroupings();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

			return blnHasGroupings;
		}

        //LockPricesForXDaysFromQuoteCreation ------------
		/// <summary>
        /// Returns the number of days that a user should be able to lock a quote after its creation
		/// </summary>
		/// <param name="ClientID">Id of the client</param>
		/// <param name="DefaultValue">Default value to return if there is no lock value configured</param>
		/// <returns>The lock value or null</returns>
        public override System.Nullable<int> GetLockPricesForXDaysFromQuoteCreation(Guid ClientID, System.Nullable<int> DefaultValue)
		{
			SetContext();

            // DefaultValue is passed through on both attempts and is not applied by this wrapper.
            // Whether null or the default comes back is decided by m_oDataAccess.
            System.Nullable<int> result = m_oDataAccess.GetLockPricesForXDaysFromQuoteCreation(ClientID, DefaultValue);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = m_oDataAccess.GetLockPricesForXDaysFromQuoteCreation(ClientID, DefaultValue);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
		}

		/// <summary>
		/// Returns value of the lock date for a client
		/// </summary>
		/// <param name="ClientID">Id of the client</param>
		/// <param name="DefaultValue">Default value to return if there is no lock value configured</param>
		/// <returns>The date value or DefaultValue</returns>
		public override DateTime GetPriceLockClearDate(Guid ClientID, DateTime DefaultValue)
		{
			SetContext();

            // Like the lock-days lookup, DefaultValue is passed through rather than used here. The
            // DateTime from the retry, when there is one, replaces the first result.
            DateTime result = m_oDataAccess.GetPriceLockClearDate(ClientID, DefaultValue);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = m_oDataAccess.GetPriceLockClearDate(ClientID, DefaultValue);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
		}

		/// <summary>
		/// Goes through the DeleteQuoteP helper instead of m_oDataAccess directly. A false result
		/// is returned as it is; only an invalid token on both attempts turns into an exception.
		/// </summary>
		public override bool DeleteQuote(Guid QuoteID)
		{
			SetContext();

			Boolean blnReturn = DeleteQuoteP(QuoteID);

			if (InvalidToken())
			{
				InitializeRemoteComponent(true);

				blnReturn = DeleteQuoteP(QuoteID);

				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}

			return (blnReturn);
		}

		/// <summary>
		/// Passes oIMid and QuoteID to DeleteLineItemMasterP in that order on both attempts. It
		/// returns the bool from the last attempt.
		/// </summary>
		public override bool DeleteLineItemMaster(Guid oIMid, Guid QuoteID)
		{
			SetContext();

			Boolean blnReturn = DeleteLineItemMasterP(oIMid, QuoteID);

			if (InvalidToken())
			{
				InitializeRemoteComponent(true);

				blnReturn = DeleteLineItemMasterP(oIMid, QuoteID);

				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}

			return (blnReturn);
		}

        /// <summary>
        /// Loads the quote by ID through LoadQuoteP. The quote object from the first attempt is
        /// dropped when the token check triggers a retry.
        /// </summary>
        public override clsQuotation LoadQuote(Guid quoteId)
        {
            SetContext();

            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote = LoadQuoteP(quoteId);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                quote = LoadQuoteP(quoteId);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return quote;
        }

        /// <summary>
        /// Takes the full LoadQuote(quoteId) path, including its SetContext and token retry. The
        /// quote returned is the same one that LoadQuote gives for this ID.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteWithoutLineInformation(Guid quoteId)
        {
            return LoadQuote(quoteId);
        }

        /// <summary>
        /// Same as the single-argument LoadQuote, but Version is passed to LoadQuoteP on both
        /// attempts to choose the row schema version.
        /// </summary>
        public override clsQuotation LoadQuote(Guid quoteId, QuoteRowSchemaVersions Version)
        {
            SetContext();

            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote = LoadQuoteP(quoteId, Version);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                quote = LoadQuoteP(quoteId, Version);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return quote;
        }

        /// <summary>
        /// Calls the string overload of LoadQuoteP, so the quote number, not a Guid, picks the
        /// quote.
        /// </summary>
        public override clsQuotation LoadQuoteFromQuoteNumber(string QuoteNumber)
        {
            SetContext();

            clsQuotation quote = LoadQuoteP(QuoteNumber);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                quote = LoadQuoteP(QuoteNumber);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return quote;
        }

        /// <summary>
        /// Returns the relationship list for quotes under QuoteID. The list from the retry replaces
        /// the first one.
        /// </summary>
        public override QuoteRelationShipList LoadChildQuotes(Guid QuoteID)
        {
            SetContext();

            QuoteRelationShipList rls = LoadChildQuotesP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                rls = LoadChildQuotesP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return rls;
        }

        /// <summary>
        /// Looks up one parent/child relationship. Both IDs are passed in the same order to each
        /// attempt.
        /// </summary>
        public override QuoteRelationShip LoadChildQuote(Guid ParentQuoteID, Guid ChildQuoteID)
        {
            SetContext();

            QuoteRelationShip rl = LoadChildQuoteP(ParentQuoteID, ChildQuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                rl = LoadChildQuoteP(ParentQuoteID, ChildQuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return rl;
        }

        /// <summary>
        /// The reverse of LoadChildQuotes: it lists relationships where QuoteID is the child. It
        /// uses the same single-retry token handling.
        /// </summary>
        public override QuoteRelationShipList LoadParentQuotes(Guid QuoteID)
        {
            SetContext();

            QuoteRelationShipList rls = LoadParentQuotesP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                rls = LoadParentQuotesP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return rls;
        }

        /// <summary>
        /// Starts the overload chain with Guid.Empty as the history ID. That leads to the full
        /// overload with ForceSaveAllLines false, null modified time, null history action and hash
        /// version VERSION_4_0_0_0.
        /// </summary>
        public override bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM)
        {
            return AddSmartLineItemMaster(QuoteID, oIM, Guid.Empty);
        }

        /// <summary>
        /// Supplies the remaining defaults: no forced save of all lines, no last-modified time, no
        /// history action override, and hash code type VERSION_4_0_0_0.
        /// </summary>
        public override bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, Guid quoteHistoryID)
        {
            return AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID, false, null, null, QuoteHashCodeTypeVersion.VERSION_4_0_0_0);
        }

        /// <summary>
        /// The only AddSmartLineItemMaster overload that calls SetContext and retries. All seven
        /// arguments, including the nullable ones, go unchanged to AddSmartLineItemMasterP on both
        /// attempts.
        /// </summary>
        public override bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, Guid quoteHistoryID, bool ForceSaveAllLines, DateTime? quoteLastModified, HistoryAction? overrideHistoryAction, QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion)
        {
            SetContext();

            bool result = AddSmartLineItemMasterP(QuoteID, oIM, quoteHistoryID, ForceSaveAllLines, quoteLastModified, overrideHistoryAction, quoteHashCodeTypeVersion);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = AddSmartLineItemMasterP(QuoteID, oIM, quoteHistoryID, ForceSaveAllLines, quoteLastModified, overrideHistoryAction, quoteHashCodeTypeVersion);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Returns the existence check from the last attempt. A result read under an invalid token
        /// is replaced by the retry result.
        /// </summary>
        public override bool LineItemMasterExists(Guid lineItemMasterID)
        {
            SetContext();

            bool result = LineItemMasterExistsP(lineItemMasterID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = LineItemMasterExistsP(lineItemMasterID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Leads to the out-parameter overload and drops the history ID it produces.
        /// </summary>
        public override bool AddSmartQuote(clsQuotation oQD, Guid gUserID)
        {
            Guid tmpHID = System.Guid.Empty;

            return AddSmartQuote(oQD, gUserID, out tmpHID);
        }

        /// <summary>
        /// Returns true whenever the six-argument AddSmartQuote returns without throwing. A failed
        /// save shows up only as an exception, never as false.
        /// </summary>
        public override bool AddSmartQuote(clsQuotation oQD, Guid gUserID, out Guid quoteHistoryID)
        {
            // These locals exist only to receive the out values of the six-argument overload.
            // Nothing reads them afterwards.
            bool wasLikelyFirstSave;
            DateTime quoteLastModified, existingQuoteLastModified;

            // Passes null as overrideHistoryAction, so no history action override is requested.
            this.AddSmartQuote(oQD, null, out quoteHistoryID, out wasLikelyFirstSave, out quoteLastModified, out existingQuoteLastModified);

            return true;
        }

        /// <summary>
        /// AddSmartQuoteP assigns every out value. On a retry, the second call's out values replace
        /// the first's, so the caller sees only values from the last attempt.
        /// </summary>
        public override void AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, HistoryAction? overrideHistoryAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, out DateTime quoteLastModified, out DateTime existingQuoteLastModified)
        {
            SetContext();

            AddSmartQuoteP(oQD, overrideHistoryAction, out quoteHistoryID, out wasLikelyFirstSave, out quoteLastModified, out existingQuoteLastModified);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                AddSmartQuoteP(oQD, overrideHistoryAction, out quoteHistoryID, out wasLikelyFirstSave, out quoteLastModified, out existingQuoteLastModified);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return;
        }

        /// <summary>
        /// Leads to AddQuote with an out history ID and drops that ID, returning only the bool
        /// result.
        /// </summary>
        public override bool AddQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD)
        {
            Guid tmpHID = System.Guid.Empty;

            return AddQuote(oQD, out tmpHID);
        }

        /// <summary>
        /// Returns the bool and history ID from the last attempt. quoteHistoryID is overwritten by
        /// the retry when one happens.
        /// </summary>
        public override bool AddQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, out Guid quoteHistoryID)
        {
            SetContext();

            bool result = AddQuoteP(oQD, out quoteHistoryID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = AddQuoteP(oQD, out quoteHistoryID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Leads to the out-parameter EditQuote and drops the history ID.
        /// </summary>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD)
        {
            Guid tmpHID = System.Guid.Empty;

            return EditQuote(oQD, out tmpHID);
        }

        /// <summary>
        /// Edits through EditQuoteP without a DeleteMissingLines argument. The result and history
        /// ID come from the last attempt.
        /// </summary>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, out Guid quoteHistoryID)
        {
            SetContext();

            bool result = EditQuoteP(oQD, out quoteHistoryID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = EditQuoteP(oQD, out quoteHistoryID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Leads to the three-argument EditQuote with the caller's DeleteMissingLines value and
        /// drops the history ID.
        /// </summary>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines)
        {
            Guid tmpHID = System.Guid.Empty;

            return EditQuote(oQD, DeleteMissingLines, out tmpHID);
        }

        /// <summary>
        /// Passes DeleteMissingLines to EditQuoteP on both attempts, so a retry repeats the edit
        /// with the same line-deletion choice.
        /// </summary>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines, out Guid quoteHistoryID)
        {
            SetContext();

            bool result = EditQuoteP(oQD, DeleteMissingLines, out quoteHistoryID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = EditQuoteP(oQD, DeleteMissingLines, out quoteHistoryID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Loads a line item master by its own ID alone through LoadLineItemMasterP.
        /// </summary>
        public override clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId)
        {
            SetContext();

            clsLineItemMaster IM = LoadLineItemMasterP(lineItemMasterId);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                IM = LoadLineItemMasterP(lineItemMasterId);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return IM;
        }

        /// <summary>
        /// Overload that also passes QuoteID to LoadLineItemMasterP. It uses the same single-retry
        /// token handling.
        /// </summary>
        public override clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, Guid QuoteID)
        {
            SetContext();

            clsLineItemMaster IM = LoadLineItemMasterP(lineItemMasterId, QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                IM = LoadLineItemMasterP(lineItemMasterId, QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return IM;
        }

        /// <summary>
        /// Returns the error message text from the last attempt.
        /// </summary>
        public override string GetQuoteErrorMessage(Guid QuoteID)
        {
            SetContext();

            string Message = GetQuoteErrorMessageP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                Message = GetQuoteErrorMessageP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return Message;
        }

        /// <summary>
        /// Clearing means setting the status to QuoteErrors.None with a null message through
        /// UpdateQuoteErrorStatusAndMessage. Any token handling happens inside that method.
        /// </summary>
        public override void ClearQuoteError(Guid QuoteID)
        {
            UpdateQuoteErrorStatusAndMessage(QuoteID, QuoteErrors.None, null);
        }

        /// <summary>
        /// Flag and FlagMessage are passed as given on both attempts; no check is made on the
        /// message.
        /// </summary>
        public override void SetQuoteFlag(Guid QuoteID, QuoteFlags Flag, string FlagMessage)
        {
            SetContext();

            SetQuoteFlagP(QuoteID, Flag, FlagMessage);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                SetQuoteFlagP(QuoteID, Flag, FlagMessage);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Flag and FlagMessage are ref, so the caller's values go into the first attempt. A retry
        /// receives whatever the first attempt left in them, not the caller's originals.
        /// </summary>
        public override void ViewQuoteFlag(Guid QuoteID, ref QuoteFlags Flag, ref string FlagMessage)
        {
            SetContext();

            ViewQuoteFlagP(QuoteID, ref Flag, ref FlagMessage);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                ViewQuoteFlagP(QuoteID, ref Flag, ref FlagMessage);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Clears the flag through ClearQuoteFlagP. Unlike ClearQuoteError, it has its own
        /// SetContext and retry here.
        /// </summary>
        public override void ClearQuoteFlag(Guid QuoteID)
        {
            SetContext();

            ClearQuoteFlagP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                ClearQuoteFlagP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns the NameGUID for clientID from the last attempt.
        /// </summary>
        public override NameGUID GetLimitedClientInfo(Guid clientID)
        {
            SetContext();

            NameGUID name = GetLimitedClientInfoP(clientID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                name = GetLimitedClientInfoP(clientID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return name;
        }

        /// <summary>
        /// Fetches the client list through GetAllClientsForUserP with UserID. The list from the
        /// retry, when there is one, is returned.
        /// </summary>
        public override NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer)
        {
            SetContext();

            NameGUIDList names = GetAllClientsForUserP(UserID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                names = GetAllClientsForUserP(UserID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return names;
        }

        /// <summary>
        /// Fetches the version by VersionID and then sets ClassToLoad on the result.
        /// </summary>
        public override ConfiguratorStruct GetVersionInfo(Guid VersionID, ConfiguratorClasses ClassToLoad)
        {
            SetContext();

            ConfiguratorStruct str = GetVersionInfoP(VersionID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                str = GetVersionInfoP(VersionID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            // ClassToLoad is set after the retry block, so it is applied once to whichever result
            // is returned, whichever attempt produced it.
            str.ClassToLoad = ClassToLoad;

            return str;
        }
        /// <summary>
        /// Calls m_oRemoteDataAccessSQL directly, with no SetContext and no token check. An invalid
        /// token here is not retried by this method.
        /// </summary>
        public override Guid GetVersionID(int pkVersion, ConfiguratorTypes configuratorType)
        {
            return m_oRemoteDataAccessSQL.GetVersionID(pkVersion, configuratorType);
        }

        /// <summary>
        /// No arguments. It returns the machine list from the last attempt.
        /// </summary>
        public override GuidNameList GetLimitedMachineList()
        {
            SetContext();

            GuidNameList list = GetLimitedMachineListP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                list = GetLimitedMachineListP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return list;
        }

        /// <summary>
        /// Returns the token log display list for the given search, from the last attempt.
        /// </summary>
        public override TokenRemotingMessageLogDisplayList GetTokenRemotingMessageLogForDisplay(BaseRemotingMessageLogSearch search)
        {
            SetContext();

            TokenRemotingMessageLogDisplayList result = GetTokenRemotingMessageLogForDisplayP(search);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetTokenRemotingMessageLogForDisplayP(search);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Same shape as the token log lookup, for the exception log, with the same search type.
        /// </summary>
        public override ExceptionRemotingMessageLogDisplayList GetExceptionRemotingMessageLogForDisplay(BaseRemotingMessageLogSearch search)
        {
            SetContext();

            ExceptionRemotingMessageLogDisplayList result = GetExceptionRemotingMessageLogForDisplayP(search);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetExceptionRemotingMessageLogForDisplayP(search);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Returns the user name strings for the given archive source from the last attempt.
        /// </summary>
        public override List<string> GetArchiveUsers(ArchiveLogViewSource source)
        {
            SetContext();

            List<string> result = GetArchiveUsersP(source);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetArchiveUsersP(source);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Passes both search and source to each attempt and returns the application error list
        /// from the last one.
        /// </summary>
        public override ArchiveApplicationErrorList GetArchiveApplicationErrors(ArchiveLogSearch search, ArchiveLogViewSource source)
        {
            SetContext();

            ArchiveApplicationErrorList result = GetArchiveApplicationErrorsP(search, source);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetArchiveApplicationErrorsP(search, source);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Same as the application error lookup, for the DMO automation error archive.
        /// </summary>
        public override ArchiveDMOAutomationErrorList GetArchiveDMOAutomationErrors(ArchiveLogSearch search, ArchiveLogViewSource source)
        {
            SetContext();

            ArchiveDMOAutomationErrorList result = GetArchiveDMOAutomationErrorsP(search, source);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetArchiveDMOAutomationErrorsP(search, source);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// The compiler picks this overload for an AuditRemotingMessageLogSearch argument. It calls
        /// the matching GetRemotingMessageLogForDisplayP overload on both attempts.
        /// </summary>
        public override AuditRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(AuditRemotingMessageLogSearch search)
        {
            SetContext();

            AuditRemotingMessageLogDisplayList result = GetRemotingMessageLogForDisplayP(search);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetRemotingMessageLogForDisplayP(search);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// The overload for FunctionRemotingMessageLogSearch. It calls the matching
        /// GetRemotingMessageLogForDisplayP overload on both attempts.
        /// </summary>
        public override FunctionRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(FunctionRemotingMessageLogSearch search)
        {
            SetContext();

            FunctionRemotingMessageLogDisplayList result = GetRemotingMessageLogForDisplayP(search);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetRemotingMessageLogForDisplayP(search);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Looks up log detail by the integer ID and returns the list from the last attempt.
        /// </summary>
        public override BaseRemotingMessageLogDetailDisplayList GetRemotingMessageLogDetailForDisplay(int ID)
        {
            SetContext();

            BaseRemotingMessageLogDetailDisplayList result = GetRemotingMessageLogDetailForDisplayP(ID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetRemotingMessageLogDetailForDisplayP(ID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Returns the hash string of the chosen type for one line item master, from the last
        /// attempt.
        /// </summary>
        public override string GetLineItemMasterHashCode(LineItemMasterHashCodeTypes type, Guid LineItemMasterID)
		{
			SetContext();

			String result = GetLineItemMasterHashCodeP(type, LineItemMasterID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

				result = GetLineItemMasterHashCodeP(type, LineItemMasterID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

			return result;
		}

        /// <summary>
        /// Sets the sent-to-backend flag on one line item master. A retry writes the same value
        /// again.
        /// </summary>
        public override void UpdateLineItemMasterSentToBackendSystem(Guid lineItemMasterID, bool sentToBackendSystem)
        {
            SetContext();

            UpdateLineItemMasterSentToBackendSystemP(lineItemMasterID, sentToBackendSystem);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                UpdateLineItemMasterSentToBackendSystemP(lineItemMasterID, sentToBackendSystem);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Works on the whole quote rather than one line item master, keyed by quoteID. It uses the
        /// same single-retry token handling.
        /// </summary>
        public override void UpdateLineItemMasterIntegrationHashCodeToNullForQuote(Guid quoteID)
        {
            SetContext();

            UpdateLineItemMasterIntegrationHashCodeToNullForQuoteP(quoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                UpdateLineItemMasterIntegrationHashCodeToNullForQuoteP(quoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Quote-wide form of the sent-to-backend update. sentToBackendSystem is applied through
        /// the helper on both attempts.
        /// </summary>
        public override void UpdateLineItemMasterSentToBackendSystemForQuote(Guid quoteID, bool sentToBackendSystem)
        {
            SetContext();

            UpdateLineItemMasterSentToBackendSystemForQuoteP(quoteID, sentToBackendSystem);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                UpdateLineItemMasterSentToBackendSystemForQuoteP(quoteID, sentToBackendSystem);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Leads to the LCID overload with null, so no locale ID is passed.
        /// </summary>
        public override ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID)
        {
            return GetNewestVersion(ConfiguratorID, null);
        }

		/// <summary>
		/// Passes LCID, which may be null, to GetNewestVersionP on both attempts and returns the
		/// struct from the last one.
		/// </summary>
		public override ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, int? LCID)
		{
			SetContext();

			ConfiguratorStruct str = GetNewestVersionP(ConfiguratorID, LCID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

				str = GetNewestVersionP(ConfiguratorID, LCID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

			return str;
		}

		/// <summary>
		/// Returns the engineering check for the quote and line item master pair, from the last
		/// attempt.
		/// </summary>
		public override bool LinesNeedEngineering(Guid QuoteID, Guid LineItemMasterID)
		{
			SetContext();

			bool NeedsEngineering = LinesNeedEngineeringP(QuoteID, LineItemMasterID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

				NeedsEngineering = LinesNeedEngineeringP(QuoteID, LineItemMasterID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

			return NeedsEngineering;
		}

        /// <summary>
        /// newLock is an out value. A retry overwrites it together with the bool result, so both
        /// describe the same attempt.
        /// </summary>
        public override bool LockQuoteOrContinueLock(Guid quoteID, Guid userID, out bool newLock)
        {
            SetContext();

            bool result = m_oDataAccess.LockQuoteOrContinueLock(quoteID, userID, out newLock);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = m_oDataAccess.LockQuoteOrContinueLock(quoteID, userID, out newLock);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Calls m_oDataAccess directly rather than a P helper. It returns the lock result from the
        /// last attempt.
        /// </summary>
        public override bool LockQuoteExclusive(Guid quoteID, Guid userID)
        {
            SetContext();

            bool result = m_oDataAccess.LockQuoteExclusive(quoteID, userID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = m_oDataAccess.LockQuoteExclusive(quoteID, userID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Releases the lock for the quote and user pair through m_oDataAccess. A retry repeats the
        /// unlock with the same arguments.
        /// </summary>
        public override void UnlockQuote(Guid quoteID, Guid userID)
        {
            SetContext();

            m_oDataAccess.UnlockQuote(quoteID, userID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                m_oDataAccess.UnlockQuote(quoteID, userID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// evenRemoveServerLocks is passed unchanged to both attempts.
        /// </summary>
        public override void ForceUnlockQuote(Guid quoteID, bool evenRemoveServerLocks)
        {
            SetContext();

            m_oDataAccess.ForceUnlockQuote(quoteID, evenRemoveServerLocks);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                m_oDataAccess.ForceUnlockQuote(quoteID, evenRemoveServerLocks);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns the LockReason from the last attempt.
        /// </summary>
        public override LockReason QuoteLocked(Guid QuoteID)
        {
            SetContext();

            LockReason result = QuoteLockedP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = QuoteLockedP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Returns the lock holder's name string from the last attempt.
        /// </summary>
        public override string GetLockUserName(Guid QuoteID)
        {
            SetContext();

            string result = GetLockUserNameP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetLockUserNameP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Returns the lock time from the last attempt.
        /// </summary>
        public override DateTime GetLockTime(Guid QuoteID)
        {
            SetContext();

            DateTime result = GetLockTimeP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetLockTimeP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Returns the last update time from the last attempt.
        /// </summary>
        public override DateTime GetLastUpdateTime(Guid QuoteID)
        {
            SetContext();

            DateTime result = GetLastUpdateTimeP(QuoteID);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetLastUpdateTimeP(QuoteID);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Takes no arguments. It returns the preferences list from the last attempt.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferencesAll()
        {
            SetContext();

            ZALDETIA.CommonLibrary.Preferences.clsPreferencesList result = GetUserPreferencesAllP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                result = GetUserPreferencesAllP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return result;
        }

        /// <summary>
        /// Goes straight to m_oRemoteDataAccessSQL, with no SetContext and no token retry in this
        /// method.
        /// </summary>
        public override void SavePreferences(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alPrefs)
        {
            m_oRemoteDataAccessSQL.SavePreferences(alPrefs);
        }
        /// <summary>
        /// Like SavePreferences, this bypasses the retry wrapper and returns
        /// m_oRemoteDataAccessSQL's bool directly.
        /// </summary>
        public override bool SaveFavorite(Favorite favorite) 
        {
            return m_oRemoteDataAccessSQL.SaveFavorite(favorite);
        }
    }
}
