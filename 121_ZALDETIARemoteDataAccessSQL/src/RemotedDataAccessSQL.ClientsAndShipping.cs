/*
 * Wraps lookups and updates for favorites, quotes, clients, shipping, sales reps, promotions and
 * margins. Each public override either calls a matching private method whose name ends in P, or
 * hands the call straight to the m_oRemoteDataAccessSQL field. Most overrides follow one shape:
 * SetContext runs, the private call runs, and if InvalidToken then reports true,
 * InitializeRemoteComponent(true) runs and the private call is repeated once. A second invalid
 * token raises the exception built by CommonFunctions.CreateInvalidTokenMessageException. The
 * delegating group skips both SetContext and the token check in this class, and overloads taking a
 * SqlConnection and SqlTransaction, or fewer arguments, route into another overload here.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;

#region Refactoring usings
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.User;
using ZALDETIA.UserManagement;
using ResourceSchedulingDataAccess;
using ZALDETIA.CommonLibrary.Scheduling;
#endregion


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        #region "UserManagement - Favorites"

        /// <summary>
        /// Hands the request straight to m_oRemoteDataAccessSQL with both loading flags unchanged.
        /// No SetContext call and no token re-initialization happen in this override, unlike the
        /// count and delete methods below.
        /// </summary>
        public override Favorites GetAllUserFavorites(Guid userID, bool loadUnitConfiguration, bool LoadUnitDrawing)
        {
            return m_oRemoteDataAccessSQL.GetAllUserFavorites(userID, loadUnitConfiguration, LoadUnitDrawing);
        }

        /// <summary>
        /// The same direct hand-off as GetAllUserFavorites, passing the favorite ID and the
        /// configuration flag through unchanged and returning whatever Favorite the field produces.
        /// </summary>
        public override Favorite GetUserFavorite(Int32 favoriteID, bool loadUnitConfiguration)
        {
            return m_oRemoteDataAccessSQL.GetUserFavorite(favoriteID, loadUnitConfiguration);
        }

        /// <summary>
        /// Returns the count from GetUserFavoriteCountP. SetContext runs once, before the first
        /// attempt. If InvalidToken is true after that attempt, the remote component is
        /// re-initialized with true and the count is fetched again. Only one retry is made, and a
        /// second invalid token throws instead of returning a count.
        /// </summary>
        public override Int32 GetUserFavoriteCount(Guid userID)
        {
            SetContext();
            Int32 retValue = GetUserFavoriteCountP(userID);
            // The token check comes after the call, so at least one attempt is always made before
            // any re-initialization. For example, if the first attempt yields 3 but InvalidToken
            // is then true, that 3 is discarded and only the retry's count can be returned.
            if (InvalidToken())
            {
                // SetContext is not called again before the retry, so the retry runs with the
                // context set at the start of the method.
                InitializeRemoteComponent(true);
                retValue = GetUserFavoriteCountP(userID);
                if (InvalidToken())
                {
                    // Reaching this throw means two consecutive attempts ended with an invalid
                    // token. The exception propagates to the caller, and the count from the second
                    // attempt is never returned.
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Deletes through DeleteFavoriteP under the same single-retry token pattern. When the
        /// first token check fails, the delete is issued a second time with the same favorite and
        /// user IDs after re-initialization. The returned flag is always the one from the last
        /// attempt made.
        /// </summary>
        public override Boolean DeleteFavorite(Int32 favoriteID, Guid userID)
        {
            SetContext();
            Boolean retValue = DeleteFavoriteP(favoriteID, userID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // retValue is overwritten here, so once the token has been found invalid, the
                // first attempt's flag never reaches the caller.
                retValue = DeleteFavoriteP(favoriteID, userID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Asks IsFavoriteNameUniqueP about the given name for the given user, using one
        /// re-initialization and retry. The name string is passed unchanged to both attempts.
        /// </summary>
        public override Boolean IsFavoriteNameUnique(Guid UserID, String favoriteName)
        {
            SetContext();
            Boolean retValue = IsFavoriteNameUniqueP(UserID, favoriteName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = IsFavoriteNameUniqueP(UserID, favoriteName);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Passes the caller's local favorites and the user ID directly to m_oRemoteDataAccessSQL.
        /// The returned Favorites come from that field, with no SetContext call or token check in
        /// this class.
        /// </summary>
        public override Favorites GetUserSyncFavorites(Favorites localFavorites, Guid userID)
        {
            return m_oRemoteDataAccessSQL.GetUserSyncFavorites(localFavorites, userID);
        }

        #endregion

        #region "WorkOrder - Excluded Dates"

        /// <summary>
        /// Loads the excluded dates through GetAllExcludedDatesP, which takes no arguments. The
        /// list from a failed-token first attempt is replaced by the retry's list.
        /// </summary>
        public override ExcludedDatesList GetAllExcludedDates()
        {
            SetContext();
            ExcludedDatesList retValue = GetAllExcludedDatesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetAllExcludedDatesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #endregion

        #region "Quotes"

        /// <summary>
        /// Has no return value, so the caller can learn of success only from the absence of an
        /// exception. When the first token check fails, UpdateQuoteStatusP runs a second time with
        /// the same QuoteID and status after re-initializing, which makes two update calls in that
        /// case.
        /// </summary>
        public override void UpdateQuoteStatus(Guid QuoteID, Quotation.QuoteStatus qs)
        {
            SetContext();
            UpdateQuoteStatusP(QuoteID, qs);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateQuoteStatusP(QuoteID, qs);
                if (InvalidToken())
                {
                    // Throwing is the only signal that the status update did not get past the
                    // token check on either attempt.
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// conn and trans are not used. The call goes to the single-argument GetQuoteID overload
        /// that takes a Guid, so the caller's transaction is not passed on.
        /// </summary>
        public override Guid GetQuoteID(Guid LineItemID, SqlConnection conn, SqlTransaction trans)
        {
            return GetQuoteID(LineItemID);
        }
        /// <summary>
        /// Drops conn and trans and calls GetQuoteID(String) just below, so this lookup gets that
        /// overload's context and token handling rather than anything tied to the caller's
        /// connection.
        /// </summary>
        public override Guid GetQuoteID(string QuoteNumber, SqlConnection conn, SqlTransaction trans)
        {
            return GetQuoteID(QuoteNumber);
        }

        /// <summary>
        /// Resolves a quote number to its Guid through GetQuoteIDP, with one re-initialization and
        /// retry on an invalid token.
        /// </summary>
        public override Guid GetQuoteID(String QuoteNumber)
        {
            SetContext();
            Guid retValue = GetQuoteIDP(QuoteNumber);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetQuoteIDP(QuoteNumber);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Checks existence by quote Guid through QuoteExistsP. The next overload makes the same
        /// check by quote number, and both use the single-retry pattern.
        /// </summary>
        public override Boolean QuoteExists(Guid quoteID)
        {
            SetContext();
            Boolean retValue = QuoteExistsP(quoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = QuoteExistsP(quoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Picked by the argument's static type. A string argument calls this overload and reaches
        /// the QuoteExistsP overload that takes the number, never the Guid version.
        /// </summary>
        public override Boolean QuoteExists(String QuoteNumber)
        {
            SetContext();
            Boolean retValue = QuoteExistsP(QuoteNumber);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = QuoteExistsP(QuoteNumber);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Direct hand-off to m_oRemoteDataAccessSQL for the quote line number check, without
        /// SetContext or a token retry in this class.
        /// </summary>
        public override bool QuoteLineNumberExists(Guid quoteID, int lineNumber)
        {
            return m_oRemoteDataAccessSQL.QuoteLineNumberExists(quoteID, lineNumber);
        }

        #endregion "Quotes"


        #region "Clients"

        /// <summary>
        /// Returns the string from GetIntegrationIDP for the client Guid, using the usual single
        /// retry.
        /// </summary>
        public override string GetIntegrationID(Guid ClientID)
        {
            SetContext();
            string retValue = GetIntegrationIDP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetIntegrationIDP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Reverse direction of GetIntegrationID: turns an integration ID string into a client Guid
        /// through GetClientIDP.
        /// </summary>
        public override Guid GetClientID(String IntegrationID)
        {
            SetContext();
            Guid retValue = GetClientIDP(IntegrationID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientIDP(IntegrationID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Takes no input, so GetNewClientIntegrationIDP alone produces the value. If a retry
        /// happens, the private call runs twice and only the second value is returned.
        /// </summary>
        public override String GetNewClientIntegrationID()
        {
            SetContext();
            String retValue = GetNewClientIntegrationIDP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetNewClientIntegrationIDP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }
        
        /// <summary>
        /// Unlike the neighbouring lookups, this one tests for Guid.Empty before making any remote
        /// call.
        /// </summary>
        public override String GetClientIntegrationID(Guid ClientID)
        {
            SetContext();
            // For example, GetClientIntegrationID(Guid.Empty) skips GetClientIntegrationIDP and
            // the token check entirely and returns String.Empty. SetContext has still run just
            // above.
            if (ClientID != Guid.Empty)
            {
                String retValue = GetClientIntegrationIDP(ClientID);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    retValue = GetClientIntegrationIDP(ClientID);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return retValue;
            }
            else
                return String.Empty;
        }

        /// <summary>
        /// Backed by GetClientIntegrationID2P. There is no Guid.Empty test here, so an empty
        /// ClientID goes to the private call as is.
        /// </summary>
        public override String GetClientIntegrationID2(Guid ClientID)
        {
            SetContext();
            String retValue = GetClientIntegrationID2P(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientIntegrationID2P(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Same shape as GetClientIntegrationID2, backed by GetClientIntegrationID3P. It also sends
        /// an empty ClientID on to the private call.
        /// </summary>
        public override String GetClientIntegrationID3(Guid ClientID)
        {
            SetContext();
            String retValue = GetClientIntegrationID3P(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientIntegrationID3P(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the list from GetClientInitialsP. When a retry happens, the list from the first
        /// attempt is discarded and the retry's list is returned.
        /// </summary>
        public override System.Collections.Generic.List<string> GetClientInitials(Guid ClientID)
        {
            SetContext();
            System.Collections.Generic.List<string> retValue = GetClientInitialsP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientInitialsP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Passes the field name string unchanged to GetClientFieldAsStringP, which produces the
        /// returned string, and retries once on an invalid token.
        /// </summary>
        public override string GetClientFieldAsString(Guid ClientID, string Field)
        {
            SetContext();
            string retValue = GetClientFieldAsStringP(ClientID, Field);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientFieldAsStringP(ClientID, Field);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Direct delegation to m_oRemoteDataAccessSQL. The DataSet is returned as that field
        /// produces it, with no token handling in this class.
        /// </summary>
        public override System.Data.DataSet GetUserNamesAndIDs()
        {
            return m_oRemoteDataAccessSQL.GetUserNamesAndIDs();
        }

        /// <summary>
        /// Direct delegation with AllUsers and the UserIDs string unchanged, and no context or
        /// token step here.
        /// </summary>
        public override ZALDETIA.User.clsUserList GetUsers(bool AllUsers, String UserIDs)
        {
            return m_oRemoteDataAccessSQL.GetUsers(AllUsers, UserIDs);
        }

        /// <summary>
        /// Looks up postal codes through GetPostalCodesP with the usual single retry and returns
        /// its DataSet.
        /// </summary>
        public override System.Data.DataSet GetPostalCodes(string PostalCode)
        {
            SetContext();
            System.Data.DataSet retValue = GetPostalCodesP(PostalCode);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetPostalCodesP(PostalCode);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;

        }

        #region Sales

        /// <summary>
        /// Maps a list of sales rep IDs to user IDs through GetUserIDsForSalesPeopleP. The same
        /// list instance is handed to both attempts when a retry occurs.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetUserIDsForSalesPeople(System.Collections.Generic.List<Guid> SalesRepIDs)
        {
            SetContext();
            System.Collections.Generic.List<Guid> retValue = GetUserIDsForSalesPeopleP(SalesRepIDs);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetUserIDsForSalesPeopleP(SalesRepIDs);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }
        
        /// <summary>
        /// Lookup without arguments that returns a Guid list from GetUsersToSalesRepIDsP.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetUsersToSalesRepIDs()
        {
            SetContext();
            System.Collections.Generic.List<Guid> retValue = GetUsersToSalesRepIDsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetUsersToSalesRepIDsP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns names paired with Guids from GetUsersToSalesRepIDsAndNamesP, rather than the
        /// bare Guid list returned by GetUsersToSalesRepIDs.
        /// </summary>
        public override NameGUIDList GetUsersToSalesRepIDsAndNames()
        {
            SetContext();
            NameGUIDList retValue = GetUsersToSalesRepIDsAndNamesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetUsersToSalesRepIDsAndNamesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns string codes from GetUsersToSalesRepCodesP, with one retry on an invalid token.
        /// </summary>
        public override System.Collections.Generic.List<string> GetUsersToSalesRepCodes()
        {
            SetContext();
            System.Collections.Generic.List<string> retValue = GetUsersToSalesRepCodesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetUsersToSalesRepCodesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #endregion
        #region Rep

        /// <summary>
        /// Field is an int here, unlike the string field name taken by GetClientFieldAsString. It
        /// goes unchanged to GetClientExtraFieldP on both attempts.
        /// </summary>
        public override string GetClientExtraField(Guid ClientID, int Field)
        {
            SetContext();
            string retValue = GetClientExtraFieldP(ClientID, Field);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientExtraFieldP(ClientID, Field);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #endregion


        /// <summary>
        /// Fetches child clients as a name and Guid list by calling GetChildClientsP with no
        /// arguments, and retries once after re-initialization.
        /// </summary>
        public override NameGUIDList GetChildClients(bool IsManufacturer)
        {
            SetContext();
            NameGUIDList retValue = GetChildClientsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetChildClientsP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Parent-client counterpart of GetChildClients, backed by GetParentClientsP, which is also
        /// called with no arguments.
        /// </summary>
        public override NameGUIDList GetParentClients(bool IsManufacturer)
        {
            SetContext();
            NameGUIDList retValue = GetParentClientsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetParentClientsP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the child client Guids for one parent through GetChildClientIDsP, using the
        /// usual single retry.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetChildClientIDs(Guid ParentClientID)
        {
            SetContext();
            System.Collections.Generic.List<Guid> retValue = GetChildClientIDsP(ParentClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetChildClientIDsP(ParentClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Overload with three values and no ExcludeParent. Each GetAllClients overload calls the
        /// GetAllClientsP of matching arity rather than one overload defaulting into the other.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, Guid ParentClientID)
        {
            SetContext();
            DataSet retValue = GetAllClientsP(IsManufacturer, filter, ParentClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetAllClientsP(IsManufacturer, filter, ParentClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Adds ExcludeParent and passes all four values to the four-argument GetAllClientsP,
        /// unchanged on both attempts.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, Guid ParentClientID, bool ExcludeParent)
        {
            SetContext();
            DataSet retValue = GetAllClientsP(IsManufacturer, filter, ParentClientID, ExcludeParent);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetAllClientsP(IsManufacturer, filter, ParentClientID, ExcludeParent);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #endregion
        #region ClientShipping
        /// <summary>
        /// GetClientShipping has three overloads here: by integration ID string, by client Guid,
        /// and by both. Each calls the GetClientShippingP overload with the same argument list and
        /// follows the single-retry pattern.
        /// </summary>
        public override DataSet GetClientShipping(string IntegrationID)
        {
            SetContext();
            DataSet retValue = GetClientShippingP(IntegrationID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShippingP(IntegrationID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the Guid produced by GetIDForDefaultShippingAddressP for the client,
        /// re-initializing and retrying once on an invalid token.
        /// </summary>
        public override Guid GetIDForDefaultShippingAddress(Guid clientID)
        {
            SetContext();
            Guid retValue = GetIDForDefaultShippingAddressP(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetIDForDefaultShippingAddressP(clientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Client Guid overload of GetClientShipping. Because its parameter is a Guid, a string
        /// argument resolves to the overload above instead.
        /// </summary>
        public override DataSet GetClientShipping(Guid ClientID)
        {
            SetContext();
            DataSet retValue = GetClientShippingP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShippingP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Passes both ClientID and IntegrationID to the two-argument GetClientShippingP.
        /// </summary>
        public override DataSet GetClientShipping(Guid ClientID, string IntegrationID)
        {
            SetContext();
            DataSet retValue = GetClientShippingP(ClientID, IntegrationID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShippingP(ClientID, IntegrationID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Takes an ID parameter named only ID and passes it to GetClientShipping2P.
        /// </summary>
        public override DataSet GetClientShipping2(Guid ID)
        {
            SetContext();
            DataSet retValue = GetClientShipping2P(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShipping2P(ID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the DataSet from GetClientAddressListP for the client, with the usual single
        /// retry.
        /// </summary>
        public override DataSet GetClientAddressList(Guid ClientID)
        {
            SetContext();
            DataSet retValue = GetClientAddressListP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientAddressListP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns a DataSet, whereas GetClientBilling just below returns a Clients object. Both
        /// take only the client Guid.
        /// </summary>
        public override DataSet GetClientBilling2(Guid ClientID)
        {
            SetContext();
            DataSet retValue = GetClientBilling2P(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientBilling2P(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Typed billing lookup through GetClientBillingP. As elsewhere, the object from a
        /// failed-token first attempt is replaced by the retry's object.
        /// </summary>
        public override Clients GetClientBilling(Guid ClientID)
        {
            SetContext();
            Clients retValue = GetClientBillingP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientBillingP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the shipping DataSet for a user through GetClientShippingForUserP. The next
        /// overload adds a sort field.
        /// </summary>
        public override DataSet GetClientShippingForUser(Guid UserID)
        {
            SetContext();
            DataSet retValue = GetClientShippingForUserP(UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShippingForUserP(UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// SortField is passed unchanged to the two-argument GetClientShippingForUserP.
        /// </summary>
        public override DataSet GetClientShippingForUser(Guid UserID, string SortField)
        {
            SetContext();
            DataSet retValue = GetClientShippingForUserP(UserID, SortField);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShippingForUserP(UserID, SortField);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the default-shipping DataSet from GetClientShippingDefaultP for the client.
        /// </summary>
        public override DataSet GetClientShippingDefault(Guid ClientID)
        {
            SetContext();
            DataSet retValue = GetClientShippingDefaultP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientShippingDefaultP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #endregion

        /// <summary>
        /// Full GetClientsForUser overload that passes all four values to GetClientsForUserP. The
        /// three-argument overload below funnels into this one.
        /// </summary>
        public override NameGUIDList GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID, ClientFilter filter)
        {
            SetContext();
            NameGUIDList retValue = GetClientsForUserP(UserID, Manufacturer, DisplayIntegrationID, filter);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientsForUserP(UserID, Manufacturer, DisplayIntegrationID, filter);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Supplies ClientFilter.None and calls the four-argument overload. It therefore gets that
        /// overload's SetContext and single-retry handling and adds none of its own.
        /// </summary>
        public override NameGUIDList GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID)
        {
            return GetClientsForUser(UserID, Manufacturer, DisplayIntegrationID, ClientFilter.None);
        }

        /// <summary>
        /// Singular lookup that returns one Guid from GetClientForUserP for the user.
        /// </summary>
        public override Guid GetClientForUser(Guid UserID)
        {
            SetContext();
            Guid retValue = GetClientForUserP(UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientForUserP(UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns an int count from GetClientsForUserCountP for the user and the Manufacturer
        /// flag.
        /// </summary>
        public override int GetClientsForUserCount(Guid UserID, bool Manufacturer)
        {
            SetContext();
            int retValue = GetClientsForUserCountP(UserID, Manufacturer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientsForUserCountP(UserID, Manufacturer);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the ClientOrderIntegrationData object built by GetClientOrderIntegrationDataP
        /// for the client.
        /// </summary>
        public override ClientOrderIntegrationData GetClientOrderIntegrationData(Guid clientID)
        {
            SetContext();
            ClientOrderIntegrationData retValue = GetClientOrderIntegrationDataP(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientOrderIntegrationDataP(clientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Fills five out values through GetClientInformationForUserInfoFileP. No value is
        /// returned, so results reach the caller only through these out parameters.
        /// </summary>
        public override void GetClientInformationForUserInfoFile(Guid UserID,
            bool IsInternalUser,
            bool LoadClientsOnDemand,
            out int ClientCount,
            out String ClientName,
            out String BillCity,
            out String BillState,
            out String BillPhone)
        {

            SetContext();
            GetClientInformationForUserInfoFileP(UserID, IsInternalUser, LoadClientsOnDemand, out ClientCount, out ClientName, out BillCity, out BillState, out BillPhone);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // Passing the same out parameters again lets the retry overwrite every value
                // written by the failed-token first attempt.
                GetClientInformationForUserInfoFileP(UserID, IsInternalUser, LoadClientsOnDemand, out ClientCount, out ClientName, out BillCity, out BillState, out BillPhone);

                
                if (InvalidToken())
                {
                    // When this throws, the second call has already written the out parameters,
                    // but the caller gets an exception instead of a normal return.
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
         }


        /// <summary>
        /// Returns the UserDataMgtList from the two-argument GetUsersCorrespondingToP. The overload
        /// below adds an optional user filter.
        /// </summary>
        public override UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer)
        {
                SetContext();
                UserDataMgtList retValue = GetUsersCorrespondingToP(userID, isManufacturer);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    retValue = GetUsersCorrespondingToP(userID, isManufacturer);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return retValue;
        }

        
        /// <summary>
        /// filterByUserId is nullable and is passed through as is, including null, to the
        /// three-argument GetUsersCorrespondingToP.
        /// </summary>
        public override UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, Guid? filterByUserId)
        {
                SetContext();
                UserDataMgtList retValue = GetUsersCorrespondingToP(userID, isManufacturer, filterByUserId);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    retValue = GetUsersCorrespondingToP(userID, isManufacturer, filterByUserId);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return retValue;
        }

        /// <summary>
        /// Returns the bool from DoesUserCorrespondToP for userID, isManufacturer and
        /// lookForUserId, retrying once on an invalid token.
        /// </summary>
        public override bool DoesUserCorrespondTo(Guid userID, bool isManufacturer, Guid lookForUserId)
        {
                SetContext();
                bool retValue = DoesUserCorrespondToP(userID, isManufacturer, lookForUserId);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    retValue = DoesUserCorrespondToP(userID, isManufacturer, lookForUserId);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return retValue;
        }

        /// <summary>
        /// UserID is the only value given to GetClientsIntegrationIDForUserP on both attempts.
        /// </summary>
        public override NameGUIDList GetClientsIntegrationIDForUser(Guid UserID, bool bManufacturer)
        {
            SetContext();
            NameGUIDList retValue = GetClientsIntegrationIDForUserP(UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetClientsIntegrationIDForUserP(UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }
        #region Shipping

        /// <summary>
        /// Returns shipping zones as a DataSet. GetShippingZoneList below returns them as a typed
        /// list instead, and both take no arguments.
        /// </summary>
        public override DataSet GetShippingZones()
        {
            SetContext();
            DataSet retValue = GetShippingZonesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetShippingZonesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Typed counterpart of GetShippingZones, backed by GetShippingZoneListP.
        /// </summary>
        public override ShippingZoneList GetShippingZoneList()
        {
            SetContext();
            ShippingZoneList retValue = GetShippingZoneListP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetShippingZoneListP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// ClientShippingID is nullable and goes to GetShippingMethodsP as is, together with the
        /// OnlyVisibleToConsumer flag.
        /// </summary>
        public override ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer)
        {
            SetContext();
            ShippingMethodList retValue = GetShippingMethodsP(ClientShippingID, OnlyVisibleToConsumer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetShippingMethodsP(ClientShippingID, OnlyVisibleToConsumer);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the PayTermsList from GetPayTermsP. ClientID is nullable and is passed through
        /// unchanged.
        /// </summary>
        public override PayTermsList GetPayTerms(Guid? ClientID)
        {
            SetContext();
            PayTermsList retValue = GetPayTermsP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetPayTermsP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns a single PayTerms for one client ship address through
        /// GetPayTermsForClientShipAddressP.
        /// </summary>
        public override PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID)
        {
            SetContext();
            PayTerms retValue = GetPayTermsForClientShipAddressP(ClientShipAddressID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetPayTermsForClientShipAddressP(ClientShipAddressID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the SalesRepList from GetSalesPeopleP, passing the nullable ClientID through as
        /// is.
        /// </summary>
        public override SalesRepList GetSalesPeople(Guid? ClientID)
        {
            SetContext();
            SalesRepList retValue = GetSalesPeopleP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetSalesPeopleP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #region Branches

        /// <summary>
        /// Returns the ShippingBranchList from GetShippingBranchesP, which takes no arguments,
        /// using the single retry.
        /// </summary>
        public override ShippingBranchList GetShippingBranches()
        {
            SetContext();
            ShippingBranchList retValue = GetShippingBranchesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetShippingBranchesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Direct delegation to m_oRemoteDataAccessSQL with the product group name, without
        /// SetContext or token handling here.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetShippingBranchIdsForProductGroup(String productGroupName)
        {
            return m_oRemoteDataAccessSQL.GetShippingBranchIdsForProductGroup(productGroupName);
        }

        #endregion
        #endregion


        /// <summary>
        /// Passes all six values unchanged to GetBaseQuoteHeaderAvailableDataP, including
        /// discountDate and QuotePromotionID. A retry repeats the call with the same six values,
        /// and only the retry's result is returned.
        /// </summary>
        public override BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableData(Guid ClientID,
            Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, int QuotePromotionID)
        {
            SetContext();
            BaseQuoteHeaderAvailableData retValue = GetBaseQuoteHeaderAvailableDataP(ClientID, ClientShippingAddressID, IsManufacturer, HaveQuote, discountDate, QuotePromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetBaseQuoteHeaderAvailableDataP(ClientID, ClientShippingAddressID, IsManufacturer, HaveQuote, discountDate, QuotePromotionID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        #region "Contracting"

        /// <summary>
        /// Returns the ClientDataLimitedList from GetPromotionClientListP for the int promotion ID.
        /// </summary>
        public override ClientDataLimitedList GetPromotionClientList(int PromotionID)
        {
            SetContext();
            ClientDataLimitedList retValue = GetPromotionClientListP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetPromotionClientListP(PromotionID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the promotion name string from GetPromotionNameP, with one re-initialization and
        /// retry on an invalid token.
        /// </summary>
        public override string GetPromotionName(Int32 PromotionID)
        {
            SetContext();
            String retValue = GetPromotionNameP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = GetPromotionNameP(PromotionID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retValue;
        }
        /// <summary>
        /// int and Int32 are the same type, so this call resolves to the overload above. conn and
        /// trans are dropped and the lookup takes that overload's token path.
        /// </summary>
        public override string GetPromotionName(int PromotionID, SqlConnection conn, SqlTransaction trans)
        {
            return GetPromotionName(PromotionID);
        }

        #endregion

        #region AS3: Margins

        /// <summary>
        /// Fills the minimum and maximum margin amounts through out parameters from
        /// GetMarginAmtRangeP. On a retry, both values are overwritten by the second call.
        /// </summary>
        public override void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt)
        {
            SetContext();
            GetMarginAmtRangeP(ClientID, twoStepCompanyID, out dMinAmt, out dMaxAmt);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                GetMarginAmtRangeP(ClientID, twoStepCompanyID, out dMinAmt, out dMaxAmt);

                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Percentage counterpart of GetMarginAmtRange. It gets dMinPct and dMaxPct from
        /// GetMarginPctRangeP with the same single retry.
        /// </summary>
        public override void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct)
        {
            SetContext();
            GetMarginPctRangeP(ClientID, twoStepCompanyID, out dMinPct, out dMaxPct);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                GetMarginPctRangeP(ClientID, twoStepCompanyID, out dMinPct, out dMaxPct);

                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Reads four system-wide margin values through out parameters, with no client argument.
        /// GetSystemMarginSettingsP writes all four on each attempt, so a retry replaces the full
        /// set.
        /// </summary>
        public override void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
        {
            SetContext();

            GetSystemMarginSettingsP(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                GetSystemMarginSettingsP(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);

                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Saves the four system margin values through SaveSystemMarginSettingsP. If the first
        /// token check fails, the save is sent a second time with the same values, and the bool
        /// from that second attempt is returned.
        /// </summary>
        public override bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt)
        {
            SetContext();

            bool retValue = SaveSystemMarginSettingsP(dMinPct, dMaxPct, dMinAmt, dMaxAmt);

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retValue = SaveSystemMarginSettingsP(dMinPct, dMaxPct, dMinAmt, dMaxAmt);

                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return retValue;
        }

        #endregion

        /// <summary>
        /// Calls the two-argument GetAllConfigurators overload, passing IncludeTestPK through and
        /// null as the second argument.
        /// </summary>
        public override ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK)
        {
            return GetAllConfigurators(IncludeTestPK, null);
        }
    }
}
