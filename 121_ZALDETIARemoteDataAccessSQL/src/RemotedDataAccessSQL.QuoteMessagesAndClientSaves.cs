/*
 * Forwards quote, user, vendor, client, message and view operations to a remote SQL data-access
 * layer. Each override either passes the call straight to the inner m_oRemoteDataAccessSQL object,
 * or takes a guarded path. On the guarded path it calls SetContext, runs a private method whose
 * name ends in P, and checks InvalidToken afterwards. If InvalidToken reports true, it calls
 * InitializeRemoteComponent(true), repeats the same call once and keeps that second result. If the
 * token is still invalid after the repeat, it throws the exception built by
 * CommonFunctions.CreateInvalidTokenMessageException. The history loaders also return an empty
 * list when given Guid.Empty.
 */
using System;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        /// <summary>
        /// Plain delegation: the inner object's return value and any exception reach the caller
        /// unchanged, with no SetContext call and no token check or retry around it.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses GetQuoteVerificationStatus(Guid QuoteID)
        {
            // Uses the inner remote object, not the guarded P-method path, so a stale token here
            // gets no re-initialize-and-retry step from this class.
            return m_oRemoteDataAccessSQL.GetQuoteVerificationStatus(QuoteID);
        }

        /// <summary>
        /// Same pass-through pattern as the verification-status lookup: the category list comes
        /// directly from the inner object.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.RapidResponseCategoryList GetRapidResponseCategories()
        {
            return m_oRemoteDataAccessSQL.GetRapidResponseCategories();
        }

        /// <summary>
        /// Returns the inner object's reason list as is, without a context set-up or token retry.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.RapidResponseReasonList GetRapidResponseReasons()
        {
            return m_oRemoteDataAccessSQL.GetRapidResponseReasons();
        }

        /// <summary>
        /// Returns the inner object's type list as is, without a context set-up or token retry.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.RapidResponseTypeList GetRapidResponseTypes()
        {
            return m_oRemoteDataAccessSQL.GetRapidResponseTypes();
        }

        /// <summary>
        /// Looks up one sales person by ID on the inner object; this class adds nothing for an
        /// empty or unknown ID.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SalesRep GetSalesPerson(Guid ID)
        {
            return m_oRemoteDataAccessSQL.GetSalesPerson(ID);
        }

        /// <summary>
        /// First of the guarded methods; every later guarded override follows the same steps with
        /// different P methods and arguments.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SecuritySettingsList GetSecuritySettings()
        {
            // The context is set before the first attempt so that the P call and the later
            // InvalidToken check both see it.
            this.SetContext();
            // First attempt; its result is kept only if the token turns out to be valid.
            ZALDETIA.CommonLibrary.SecuritySettingsList oReturnValue = this.GetSecuritySettingsP();
            // The token state is read after the call, so it reflects how that call went rather
            // than a state checked beforehand.
            if ((this.InvalidToken() == true))
            {
                // Re-initializes the remote component with true before the single retry; no retry
                // happens without this step.
                this.InitializeRemoteComponent(true);
                // The retry result replaces the first one, which is dropped even if it was not
                // null.
                oReturnValue = this.GetSecuritySettingsP();
                // A second invalid token ends the method; there is never a third attempt.
                if ((this.InvalidToken() == true))
                {
                    // Thrown only when both attempts left the token invalid, so a caller sees
                    // either a result from a valid token or this exception.
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            // Reached after one attempt if the token was valid, or after two if the retry fixed
            // it.
            return oReturnValue;
        }

        /// <summary>
        /// The value is a struct, so the first attempt always yields a DateTime. For example, if
        /// the first call leaves InvalidToken true and the retry leaves it false, the retry's time
        /// is returned and the first time is discarded.
        /// </summary>
        public override System.DateTime GetServerTime()
        {
            this.SetContext();
            System.DateTime oReturnValue = this.GetServerTimeP();
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetServerTimeP();
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// The same client ID is passed to both attempts; this wrapper does not check for an empty
        /// Guid.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ServiceOrderList GetServiceOrders(Guid gClientID)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.ServiceOrderList oReturnValue = this.GetServiceOrdersP(gClientID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetServiceOrdersP(gClientID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded lookup of one shipping branch by ID, with the same single re-initialize and
        /// retry as above.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ShippingBranch GetShippingBranch(Guid ID)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.ShippingBranch oReturnValue = this.GetShippingBranchP(ID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetShippingBranchP(ID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Shipping-method lookups skip the guarded path and go straight to the inner object,
        /// unlike the branch lookup just above.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Scheduling.ShippingMethod GetShippingMethod(System.Guid ID)
        {
            return m_oRemoteDataAccessSQL.GetShippingMethod(ID);
        }

        /// <summary>
        /// Shipping-zone lookups also go straight to the inner object with no token retry.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Scheduling.ShippingZone GetShippingZone(System.Guid ID)
        {
            return m_oRemoteDataAccessSQL.GetShippingZone(ID);
        }

        /// <summary>
        /// The status, search text and date array are handed unchanged to both attempts; this
        /// wrapper does not validate or copy them.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderLines(int SpecialUnitStatus, string SearchCriteria, System.DateTime[] DateParameters)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.SpecialOrderDisplayList oReturnValue = this.GetSpecialOrderLinesP(SpecialUnitStatus, SearchCriteria, DateParameters);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetSpecialOrderLinesP(SpecialUnitStatus, SearchCriteria, DateParameters);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Overload with a quote number; it routes to the matching P overload and keeps the same
        /// retry steps.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, System.DateTime[] DateParameters)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.SpecialOrderDisplayList oReturnValue = this.GetSpecialOrderLinesDynamicP(SpecialUnitStatus, QuoteNumber, SearchCriteria, DateParameters);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetSpecialOrderLinesDynamicP(SpecialUnitStatus, QuoteNumber, SearchCriteria, DateParameters);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// The widest overload also passes the flag for including the clients table and the column
        /// list to the P method, unchanged on both attempts.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, bool IncludeClientsTable, string ColumnsFromClientsTable, System.DateTime[] DateParameters)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.SpecialOrderDisplayList oReturnValue = this.GetSpecialOrderLinesDynamicP(SpecialUnitStatus, QuoteNumber, SearchCriteria, IncludeClientsTable, ColumnsFromClientsTable, DateParameters);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetSpecialOrderLinesDynamicP(SpecialUnitStatus, QuoteNumber, SearchCriteria, IncludeClientsTable, ColumnsFromClientsTable, DateParameters);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded quote-level counterpart of the special-order line queries, keyed by status and
        /// quote number.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderQuotesDynamic(int SpecialUnitStatus, string QuoteNumber)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.SpecialOrderDisplayList oReturnValue = this.GetSpecialOrderQuotesDynamicP(SpecialUnitStatus, QuoteNumber);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetSpecialOrderQuotesDynamicP(SpecialUnitStatus, QuoteNumber);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Returns a Guid, so a default Guid.Empty from the P method passes through as is; only the
        /// token state decides whether the call is retried.
        /// </summary>
        public override System.Guid GetSpecialOrderStatusAssignment(System.Guid QuoteID, int Status)
        {
            this.SetContext();
            System.Guid oReturnValue = this.GetSpecialOrderStatusAssignmentP(QuoteID, Status);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetSpecialOrderStatusAssignmentP(QuoteID, Status);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded list of special-order statuses with no arguments; every call repeats SetContext.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusList GetSpecialOrderStatuses()
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusList oReturnValue = this.GetSpecialOrderStatusesP();
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetSpecialOrderStatusesP();
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Overload keyed by user name; the ID-keyed overload below uses the same retry steps
        /// through its own P overload.
        /// </summary>
        public override string GetUserEmail(string UserName)
        {
            this.SetContext();
            string oReturnValue = this.GetUserEmailP(UserName);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserEmailP(UserName);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Same as the name-based lookup, but resolves the P overload that takes a Guid.
        /// </summary>
        public override string GetUserEmail(System.Guid UserID)
        {
            this.SetContext();
            string oReturnValue = this.GetUserEmailP(UserID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserEmailP(UserID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded email lookup by quote ID; what counts as the original user is decided inside the
        /// P method.
        /// </summary>
        public override string GetUserEmailForOriginalUserOnQuote(System.Guid QuoteID)
        {
            this.SetContext();
            string oReturnValue = this.GetUserEmailForOriginalUserOnQuoteP(QuoteID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserEmailForOriginalUserOnQuoteP(QuoteID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Overload that finds a user ID from a quote ID; the string overload below looks it up by
        /// user name.
        /// </summary>
        public override System.Guid GetUserID(System.Guid QuoteID)
        {
            this.SetContext();
            System.Guid oReturnValue = this.GetUserIDP(QuoteID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserIDP(QuoteID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Same guarded steps as the quote-based overload, routed to the P overload that takes a
        /// string.
        /// </summary>
        public override System.Guid GetUserID(string Username)
        {
            this.SetContext();
            System.Guid oReturnValue = this.GetUserIDP(Username);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserIDP(Username);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// The bool from the first attempt is discarded if the token was invalid, so only a value
        /// from a valid-token call is returned.
        /// </summary>
        public override bool GetUserManufacturerFlag(System.Guid UserID)
        {
            this.SetContext();
            bool oReturnValue = this.GetUserManufacturerFlagP(UserID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserManufacturerFlagP(UserID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Bulk user lookup goes directly to the inner object; the list is passed by reference and
        /// is not copied here.
        /// </summary>
        public override ZALDETIA.User.clsUserList GetUsersFromIDs(System.Collections.Generic.List<System.Guid> UserIDs)
        {
            return m_oRemoteDataAccessSQL.GetUsersFromIDs(UserIDs);
        }

        /// <summary>
        /// The column name is forwarded verbatim to both attempts; this wrapper does not check it.
        /// </summary>
        public override string GetUserTerritory(string UserName, string ColumnNameInUsersTable)
        {
            this.SetContext();
            string oReturnValue = this.GetUserTerritoryP(UserName, ColumnNameInUsersTable);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetUserTerritoryP(UserName, ColumnNameInUsersTable);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Vendor email goes straight to the inner object, while the fax-number lookup just below
        /// takes the guarded path.
        /// </summary>
        public override string GetVendorEmail(System.Guid VendorID, string invDataBaseLocation)
        {
            return m_oRemoteDataAccessSQL.GetVendorEmail(VendorID, invDataBaseLocation);
        }

        /// <summary>
        /// Guarded lookup using the vendor ID and the inventory database location string, both
        /// passed unchanged to each attempt.
        /// </summary>
        public override string GetVendorFaxNumber(System.Guid VendorID, string invDataBaseLocation)
        {
            this.SetContext();
            string oReturnValue = this.GetVendorFaxNumberP(VendorID, invDataBaseLocation);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetVendorFaxNumberP(VendorID, invDataBaseLocation);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Finds the vendor for a purchase order ID, with the scheduler database location passed
        /// through to both attempts.
        /// </summary>
        public override System.Guid GetVendorID(System.Guid POID, string schedulerDataBaseLocation)
        {
            this.SetContext();
            System.Guid oReturnValue = this.GetVendorIDP(POID, schedulerDataBaseLocation);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetVendorIDP(POID, schedulerDataBaseLocation);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded yes/no check for one client; a false from an attempt with an invalid token is
        /// never returned as the answer.
        /// </summary>
        public override bool IsQuoteVerificationRequiredForClient(System.Guid ClientID)
        {
            this.SetContext();
            bool oReturnValue = this.IsQuoteVerificationRequiredForClientP(ClientID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.IsQuoteVerificationRequiredForClientP(ClientID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded yes/no check on whether a credit memo type is in use; the result depends on the
        /// P method.
        /// </summary>
        public override bool IsUsedCreditMemoType(System.Guid CreditMemoTypeID)
        {
            this.SetContext();
            bool oReturnValue = this.IsUsedCreditMemoTypeP(CreditMemoTypeID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.IsUsedCreditMemoTypeP(CreditMemoTypeID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Unlike the other guarded methods, this one calls the m_oDataAccess field directly rather
        /// than a P method, but still checks the token and retries.
        /// </summary>
        public override void UpdateQuoteLastModified(Guid quoteID, System.DateTime quoteLastModified)
        {
            this.SetContext();
            // The update is sent first; only afterwards does the token check decide whether to
            // send it again.
            m_oDataAccess.UpdateQuoteLastModified(quoteID, quoteLastModified);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                // After re-initializing, the same update with the same timestamp is sent a second
                // time.
                m_oDataAccess.UpdateQuoteLastModified(quoteID, quoteLastModified);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Guarded load of one line item; the schema version argument is passed unchanged to each
        /// attempt.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.clsLineItem LoadLineItem(System.Guid lineItemId, ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions quoteRowSchemaVersion)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.Quotation.clsLineItem oReturnValue = this.LoadLineItemP(lineItemId, quoteRowSchemaVersion);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.LoadLineItemP(lineItemId, quoteRowSchemaVersion);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// An empty quote ID returns an empty result without any remote call or token check.
        /// </summary>
        public override CommonLibrary.LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(System.Guid QuoteID)
        {
            // SetContext runs before the empty-ID test, so it is called even when no remote call
            // follows.
            this.SetContext();
            // Only a non-empty quote ID reaches the guarded load and retry.
            if (QuoteID != System.Guid.Empty)
            {
                CommonLibrary.LineItemMasterLineNumbers oReturnValue = this.GetLineItemHistoryLineNumbersP(QuoteID);
                if ((this.InvalidToken() == true))
                {
                    this.InitializeRemoteComponent(true);
                    oReturnValue = this.GetLineItemHistoryLineNumbersP(QuoteID);
                    if ((this.InvalidToken() == true))
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return oReturnValue;
            }
            else
            {
                // For Guid.Empty the caller gets a fresh, default-constructed line-number object
                // rather than null.
                return new CommonLibrary.LineItemMasterLineNumbers();
            }
        }

        /// <summary>
        /// Same empty-ID guard as the line-number lookup: GUID.Empty yields a new empty history
        /// list, other IDs take the guarded path with the major number.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.HistoryEntryList LoadLineItemMasterHistory(System.Guid quoteID, int majorNumber)
        {
            this.SetContext();
            if (quoteID != System.Guid.Empty)
            {
                ZALDETIA.CommonLibrary.Quotation.HistoryEntryList oReturnValue = this.LoadLineItemMasterHistoryP(quoteID, majorNumber);
                if ((this.InvalidToken() == true))
                {
                    this.InitializeRemoteComponent(true);
                    oReturnValue = this.LoadLineItemMasterHistoryP(quoteID, majorNumber);
                    if ((this.InvalidToken() == true))
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return oReturnValue;
            }
            else
            {
                // For an empty quote ID, a new empty list is returned regardless of majorNumber.
                return new ZALDETIA.CommonLibrary.Quotation.HistoryEntryList();
            }
        }

        /// <summary>
        /// Adds a minor number to the master-history lookup. For example, (Guid.Empty, 2, 5)
        /// returns an empty list at once, while a real ID with (2, 5) passes both numbers to each
        /// attempt.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.HistoryEntryList LoadLineItemHistory(Guid QuoteID, int majorNumber, int minorNumber)
        {
            this.SetContext();
            if (QuoteID != System.Guid.Empty)
            {
                ZALDETIA.CommonLibrary.Quotation.HistoryEntryList oReturnValue = this.LoadLineItemHistoryP(QuoteID, majorNumber, minorNumber);
                if ((this.InvalidToken() == true))
                {
                    this.InitializeRemoteComponent(true);
                    oReturnValue = this.LoadLineItemHistoryP(QuoteID, majorNumber, minorNumber);
                    if ((this.InvalidToken() == true))
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return oReturnValue;
            }
            else
            {
                return new ZALDETIA.CommonLibrary.Quotation.HistoryEntryList();
            }
        }
        /// <summary>
        /// Unlike the history loaders, this load has no empty-ID guard; every ID goes to the P
        /// method with the loading options.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LoadLineItemMaster(System.Guid lineItemMasterId, ZALDETIA.IDataAccess.LineLoadingOptions loadingOptions)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oReturnValue = this.LoadLineItemMasterP(lineItemMasterId, loadingOptions);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.LoadLineItemMasterP(lineItemMasterId, loadingOptions);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Quote-level history, with the same Guid.Empty guard as the line-item history loaders.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.HistoryEntryList LoadQuoteHistory(System.Guid QuoteID)
        {
            this.SetContext();
            if (QuoteID != System.Guid.Empty)
            {
                ZALDETIA.CommonLibrary.Quotation.HistoryEntryList oReturnValue = this.LoadQuoteHistoryP(QuoteID);
                if ((this.InvalidToken() == true))
                {
                    this.InitializeRemoteComponent(true);
                    oReturnValue = this.LoadQuoteHistoryP(QuoteID);
                    if ((this.InvalidToken() == true))
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return oReturnValue;
            }
            else
            {
                // Empty quote ID: returns an empty list, and no remote call is made.
                return new ZALDETIA.CommonLibrary.Quotation.HistoryEntryList();
            }
        }

        /// <summary>
        /// The hash string and check digit are passed to both attempts; the byte array from the
        /// successful attempt is returned without being copied.
        /// </summary>
        public override byte[] LoadUnitConfigHash(string hashCode, int checkDigit)
        {
            this.SetContext();
            byte[] oReturnValue = this.LoadUnitConfigHashP(hashCode, checkDigit);

            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.LoadUnitConfigHashP(hashCode, checkDigit);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Cancel messages are posted through the inner object directly, with no token retry.
        /// </summary>
        public override void PostCancelQuoteMessage(Guid QuoteID, string QuoteNumber, System.DateTime LastServerUpdate)
        {
            m_oRemoteDataAccessSQL.PostCancelQuoteMessage(QuoteID, QuoteNumber, LastServerUpdate);
        }

        /// <summary>
        /// Guarded void post: there is no return value, so the token state alone decides whether
        /// the post is sent again.
        /// </summary>
        public override void PostDeleteQuoteMessage(Guid QuoteID, string QuoteNumber)
        {
            this.SetContext();
            this.PostDeleteQuoteMessageP(QuoteID, QuoteNumber);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                // After re-initializing, the delete message is posted a second time with the same
                // arguments.
                this.PostDeleteQuoteMessageP(QuoteID, QuoteNumber);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Only the quote ID is passed to the P method on both attempts.
        /// </summary>
        public override void PostDownloadQuoteMessage(Guid QuoteID, string UserQuoteNumber)
        {
            this.SetContext();
            this.PostDownloadQuoteMessageP(QuoteID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.PostDownloadQuoteMessageP(QuoteID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Same guarded post as the overload above, called with just the quote ID.
        /// </summary>
        public override void PostDownloadQuoteMessage(Guid QuoteID)
        {
            this.SetContext();
            this.PostDownloadQuoteMessageP(QuoteID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.PostDownloadQuoteMessageP(QuoteID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Reads QuotationID from the quote object on each attempt, so a null quote throws a
        /// NullReferenceException before any post is made.
        /// </summary>
        public override void PostDownloadQuoteMessage(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
        {
            this.SetContext();
            this.PostDownloadQuoteMessageP(oQuote.QuotationID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.PostDownloadQuoteMessageP(oQuote.QuotationID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// The remaining message posts go straight to the inner object, with no SetContext or token
        /// retry.
        /// </summary>
        public override void PostEngineeringFinishedMessage(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
        {
            m_oRemoteDataAccessSQL.PostEngineeringFinishedMessage(oQuote);
        }

        /// <summary>
        /// Pending-verification message: all four arguments go unchanged to the inner object.
        /// </summary>
        public override void PostQuotePendingVerificationMessage(Guid QuoteID, string QuoteNumber, System.DateTime LastServerUpdate, Guid UserID)
        {
            m_oRemoteDataAccessSQL.PostQuotePendingVerificationMessage(QuoteID, QuoteNumber, LastServerUpdate, UserID);
        }

        /// <summary>
        /// Passes the whole quote object to the inner object.
        /// </summary>
        public override void PostQuoteVerificationCompleteMessage(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            m_oRemoteDataAccessSQL.PostQuoteVerificationCompleteMessage(Quote);
        }

        /// <summary>
        /// Passes both user IDs, the status and the timestamp to the inner object unchanged.
        /// </summary>
        public override void PostUpdateQuoteVerificationFieldsMssage(Guid QuoteID, string QuoteNumber, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses VerificationStatus, System.DateTime LastServerUpdate)
        {
            m_oRemoteDataAccessSQL.PostUpdateQuoteVerificationFieldsMssage(QuoteID, QuoteNumber, VerificationStatusModifiedUserID, VerificationCompletedUserID, VerificationStatus, LastServerUpdate);
        }

        /// <summary>
        /// Generic quote message: text, name, the background and display flags and the user ID are
        /// passed straight to the inner object.
        /// </summary>
        public override void PostMessageForQuote(Guid QuoteID, string Message, string MessageName, bool BackGroundProcessing, bool DisplayMessageToUser, Guid UserID)
        {
            m_oRemoteDataAccessSQL.PostMessageForQuote(QuoteID, Message, MessageName, BackGroundProcessing, DisplayMessageToUser, UserID);
        }

        /// <summary>
        /// Returns the inner object's list of client IDs for the integration ID; an ID can map to
        /// several clients.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetClientIDsByIntegrationID(string IntegrationID)
        {
            return m_oRemoteDataAccessSQL.GetClientIDsByIntegrationID(IntegrationID);
        }

        /// <summary>
        /// Counts child quotes of the given type using the inner object, with no retry in this
        /// class.
        /// </summary>
        public override int QuoteChildCountByChildType(Guid oQuoteID, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes eType)
        {
            return m_oRemoteDataAccessSQL.QuoteChildCountByChildType(oQuoteID, eType);
        }
        
        /// <summary>
        /// Existence check done wholly by the inner object.
        /// </summary>
        public override bool QuoteIntegrationIDExists(string IntegrationID)
        {
            return m_oRemoteDataAccessSQL.QuoteIntegrationIDExists(IntegrationID);
        }

        /// <summary>
        /// Guarded void call; if the token is invalid after the first attempt, the hold-removal
        /// request is sent again after re-initializing.
        /// </summary>
        public override void RemoveQuoteVerificationHold(System.Guid QuoteID, System.Guid UserID)
        {
            this.SetContext();
            this.RemoveQuoteVerificationHoldP(QuoteID, UserID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.RemoveQuoteVerificationHoldP(QuoteID, UserID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        /// <summary>
        /// Guarded reset for one client; the request is sent a second time if the first call left
        /// the token invalid.
        /// </summary>
        public override void ResetClientShippingDefault(System.Guid ClientID)
        {
            this.SetContext();
            this.ResetClientShippingDefaultP(ClientID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.ResetClientShippingDefaultP(ClientID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Guarded save of an int flag; this wrapper does not check the value's range.
        /// </summary>
        public override void SaveAutoProcessFlag(int ProcessFlag)
        {
            this.SetContext();
            this.SaveAutoProcessFlagP(ProcessFlag);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.SaveAutoProcessFlagP(ProcessFlag);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Client saves pass straight to the inner object along with the ID of the user making the
        /// change.
        /// </summary>
        public override void SaveClient(ParadigmPlus.WebCommon.ClientData updateClients, Guid userId)
        {
            m_oRemoteDataAccessSQL.SaveClient(updateClients, userId);
        }

        /// <summary>
        /// Guarded duplicate check; the list from the valid-token attempt is returned, and the
        /// first list is dropped after a retry.
        /// </summary>
        public override CommonLibrary.DuplicateClientList CheckForDuplicateClients(ParadigmPlus.WebCommon.ClientData client)
        {
            this.SetContext();
            CommonLibrary.DuplicateClientList oReturnValue = this.CheckForDuplicateClientsP(client);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.CheckForDuplicateClientsP(client);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// This and the following client save methods, up to the credit memo type save, all pass
        /// through to the inner object; only the ship-address discount save in this group is
        /// guarded.
        /// </summary>
        public override void SaveClientAddrToShipMethods(Guid ShipID, ZALDETIA.CommonLibrary.NameValue.NameGUIDList alData)
        {
            m_oRemoteDataAccessSQL.SaveClientAddrToShipMethods(ShipID, alData);
        }

        /// <summary>
        /// The float discount and the three discount-related IDs go through unchanged.
        /// </summary>
        public override void SaveClientDiscount(Guid ClientID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID)
        {
            m_oRemoteDataAccessSQL.SaveClientDiscount(ClientID, DiscountID, PresetID, Discount, NewDiscountID);
        }

        /// <summary>
        /// Saves one note for a client through the inner object.
        /// </summary>
        public override void SaveClientNote(CommonLibrary.ClientNote clientNote, Guid ClientID)
        {
            m_oRemoteDataAccessSQL.SaveClientNote(clientNote, ClientID);
        }

        /// <summary>
        /// Saves a whole note list for a client through the inner object.
        /// </summary>
        public override void SaveClientNotes(CommonLibrary.ClientNoteList alClientNotes, Guid ClientID)
        {
            m_oRemoteDataAccessSQL.SaveClientNotes(alClientNotes, ClientID);
        }

        /// <summary>
        /// The guarded one in this group: after an invalid token, the same discount values are
        /// saved a second time following re-initialization.
        /// </summary>
        public override void SaveClientShipAddrDiscount(System.Guid ShipID, System.Guid DiscountID, System.Guid PresetID, float Discount, System.Guid NewDiscountID)
        {
            this.SetContext();
            this.SaveClientShipAddrDiscountP(ShipID, DiscountID, PresetID, Discount, NewDiscountID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.SaveClientShipAddrDiscountP(ShipID, DiscountID, PresetID, Discount, NewDiscountID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Calendar data is saved under the given record ID and client ID through the inner object.
        /// </summary>
        public override void SaveClientShipCalenderData(Guid ID, Guid ClientID, ParadigmPlus.WebCommon.ClientShipCalenderData data)
        {
            m_oRemoteDataAccessSQL.SaveClientShipCalenderData(ID, ClientID, data);
        }

        /// <summary>
        /// Shipping data is forwarded whole to the inner object.
        /// </summary>
        public override void SaveClientShipping(ParadigmPlus.WebCommon.ClientShipData updateClients)
        {
            m_oRemoteDataAccessSQL.SaveClientShipping(updateClients);
        }

        /// <summary>
        /// Lockup data is forwarded whole to the inner object.
        /// </summary>
        public override void SaveClientsLockup(CommonLibrary.ClientsLockup oCL)
        {
            m_oRemoteDataAccessSQL.SaveClientsLockup(oCL);
        }

        /// <summary>
        /// The DataSet is passed by reference to the inner object; this class neither reads nor
        /// changes it.
        /// </summary>
        public override void SaveClientsToInstallers(Guid InstallerID, System.Data.DataSet dsSaveData)
        {
            m_oRemoteDataAccessSQL.SaveClientsToInstallers(InstallerID, dsSaveData);
        }

        /// <summary>
        /// Tax code is forwarded whole to the inner object.
        /// </summary>
        public override void SaveClientTaxCode(CommonLibrary.ClientTaxCode taxCode)
        {
            m_oRemoteDataAccessSQL.SaveClientTaxCode(taxCode);
        }

        /// <summary>
        /// Pay-terms links come as a name/Guid list and are forwarded with the client ID.
        /// </summary>
        public override void SaveClientToPayTerms(Guid ClientID, ZALDETIA.CommonLibrary.NameValue.NameGUIDList alData)
        {
            m_oRemoteDataAccessSQL.SaveClientToPayTerms(ClientID, alData);
        }

        /// <summary>
        /// Sales-rep links come as a name/Guid list and are forwarded with the client ID.
        /// </summary>
        public override void SaveClientToSalesRep(Guid ClientID, ZALDETIA.CommonLibrary.NameValue.NameGUIDList alData)
        {
            m_oRemoteDataAccessSQL.SaveClientToSalesRep(ClientID, alData);
        }

        /// <summary>
        /// Credit memo is forwarded whole to the inner object.
        /// </summary>
        public override void SaveCreditMemo(CommonLibrary.CreditMemo cm)
        {
            m_oRemoteDataAccessSQL.SaveCreditMemo(cm);
        }

        /// <summary>
        /// The bool result comes straight from the inner object, with no retry.
        /// </summary>
        public override bool SaveCreditMemoType(CommonLibrary.CreditMemoType oCreditMemoType)
        {
            return m_oRemoteDataAccessSQL.SaveCreditMemoType(oCreditMemoType);
        }

        /// <summary>
        /// Guarded lookup of the default view for a view type and the user's default-view number.
        /// </summary>
        public override ZALDETIA.CommonLibrary.CenterpointView GetDefaultCenterpointView(ZALDETIA.CommonLibrary.CenterpointViewTypes type, int userDefaultView)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.CenterpointView oReturnValue = this.GetDefaultCenterpointViewP(type, userDefaultView);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetDefaultCenterpointViewP(type, userDefaultView);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Both the field metadata list and the quote ID go unchanged to each attempt of the
        /// guarded call.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfo(CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, System.Guid quoteID)
        {
            this.SetContext();
            ZALDETIA.CommonLibrary.Quotation.ProjectGridDisplayQuoteInfo oReturnValue = this.GetProjectGridDisplayQuoteInfoP(metaData, quoteID);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetProjectGridDisplayQuoteInfoP(metaData, quoteID);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// The flag controlling whether definition XML is included is passed through to both
        /// attempts.
        /// </summary>
        public override CommonLibrary.CenterpointViewDBList GetAllCenterpointViews(bool includeDefinitionXML)
        {
            this.SetContext();
            CommonLibrary.CenterpointViewDBList oReturnValue = this.GetAllCenterpointViewsP(includeDefinitionXML);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetAllCenterpointViewsP(includeDefinitionXML);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue; ;
        }

        /// <summary>
        /// Guarded load of one view by integer ID.
        /// </summary>
        public override CommonLibrary.CenterpointViewDB GetCenterpointView(int id)
        {
            this.SetContext();
            CommonLibrary.CenterpointViewDB oReturnValue = this.GetCenterpointViewP(id);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.GetCenterpointViewP(id);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue; ;
        }

        /// <summary>
        /// Returns the int from the P method; after a retry it comes from the second save.
        /// </summary>
        public override int SaveCenterpointView(CommonLibrary.CenterpointViewDB view)
        {
            this.SetContext();
            int oReturnValue = this.SaveCenterpointViewP(view);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.SaveCenterpointViewP(view);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded void update of a view's default flag; it is sent again after an invalid token.
        /// </summary>
        public override void SetCenterpointviewDefaultFlag(int id, CommonLibrary.CenterpointViewTypes type, bool isDefault)
        {
            this.SetContext();
            this.SetCenterpointviewDefaultFlagP(id, type, isDefault);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.SetCenterpointviewDefaultFlagP(id, type, isDefault);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Guarded delete by ID; after re-initializing, the delete is issued a second time with the
        /// same ID.
        /// </summary>
        public override void DeleteCenterpointview(int id)
        {
            this.SetContext();
            this.DeleteCenterpointviewP(id);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.DeleteCenterpointviewP(id);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Guarded save that returns the int from the valid-token attempt.
        /// </summary>
        public override int SaveCustomSetupCharge(CommonLibrary.CustomSetupCharge customSetupCharge)
        {
            this.SetContext();
            int oReturnValue = this.SaveCustomSetupChargeP(customSetupCharge);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.SaveCustomSetupChargeP(customSetupCharge);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Dealer-vendor definitions are saved through the inner object with no retry.
        /// </summary>
        public override void SaveDealerVendor(CommonLibrary.DealerVendor.DealerVendorDefinition dv)
        {
            m_oRemoteDataAccessSQL.SaveDealerVendor(dv);
        }

        /// <summary>
        /// No arguments: the P method decides what fax data is saved, and this wrapper returns its
        /// bool after at most one retry.
        /// </summary>
        public override bool SaveFaxDataToDatabase()
        {
            this.SetContext();
            bool oReturnValue = this.SaveFaxDataToDatabaseP();
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                oReturnValue = this.SaveFaxDataToDatabaseP();
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Guarded void save of fax queue data; if the token is invalid after the first attempt,
        /// the same object is passed to the P method again.
        /// </summary>
        public override void SaveFaxQueueData(CommonLibrary.FaxQueueData data)
        {
            this.SetContext();
            this.SaveFaxQueueDataP(data);
            if ((this.InvalidToken() == true))
            {
                this.InitializeRemoteComponent(true);
                this.SaveFaxQueueDataP(data);
                if ((this.InvalidToken() == true))
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

    }
}
