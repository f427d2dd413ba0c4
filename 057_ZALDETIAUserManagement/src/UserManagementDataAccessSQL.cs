/*
 * Implements IUserManagementDataAccess for a SQL Server store by handing each request to a
 * UserManagementDataAccessGeneral built from the configuration's SQLServerConnectionString and the
 * configuration object itself. Each call that reaches the store builds its own query object, so no
 * query state carries from one call to the next. The only state the methods share is the
 * configuration and the TripleDES key and IV. Most methods pass arguments and results straight
 * through. A few add work on the way: credit card numbers are encrypted before a client is saved
 * and decrypted after one is read, cache options are serialized, zipped and Base64-encoded around
 * storage, blank search patterns become wildcards, group lists are sorted, and user-to-client
 * links are chosen by the user's manufacturer flags.
 */
using System;
using System.Collections.Generic;

using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.User;
using ZALDETIA.AutoloaderLib.Shared;
using ZALDETIA.ApplicationConfiguration;
using System.Linq;

namespace ZALDETIA.UserManagement
{
	/// <summary>
	/// This class talks with the declared database satisfying the Query need of the parent class
	/// </summary>
    internal class UserManagementDataAccessSQL : IUserManagementDataAccess
    {
        #region ClassR/O Private Properties

        private clsUser m_User;
        private clsApplicationConfiguration m_ConfigObject;

        /// <summary>
        /// This key and the IV below are passed to EncryptionTripleDES in both directions.
        /// GetClientInfo can only turn a stored card number back into plain text if UpdateClient
        /// wrote it with these same two arrays. Changing either one leaves card numbers that were
        /// stored earlier undecodable.
        /// </summary>
        private byte[] m_EncryptionKey = { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24 };
        private byte[] m_EncryptionIV = { 24, 23, 22, 21, 20, 19, 18, 17, 16, 15, 14, 13, 12, 11, 10, 9, 8, 7, 6, 5, 4, 3, 2, 1 };
        #endregion

        #region Construct/Destruct
        /// <summary>
        /// Class default constructor
        /// </summary>
        public UserManagementDataAccessSQL(clsApplicationConfiguration configObject, clsUser User)
        {
            // Every method reads SQLServerConnectionString from this configuration when it builds
            // its query object, so it must be set before any method is called.
            this.m_ConfigObject = configObject;
            this.m_User = User;
        }
        #endregion

        #region Class Public/Private/Protected/Internal Methods
        /// <summary>
        /// This is the interface method which is responsible to fetch
        /// the information about a particular client identified by its
        /// unique ID
        /// </summary>
        /// <param name="ClientID">Unique client identifier</param>
        /// <returns>The corresponding client</returns>
        public ClientDataList GetClientInfo(Guid ClientID)
        {
            UserManagementDataAccessGeneral Query =
                new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // Only the first entry is decrypted. An empty list comes back unchanged, and any
            // entries after the first are returned exactly as the query produced them.
            ClientDataList Result = Query.GetClientInfoArray(ClientID);
            if (Result.Count > 0)
            {
                // A null or empty card number skips DeCrypt, so a client with no card on file is
                // returned as is. Otherwise the stored text, which UpdateClient produces as Base64
                // of the TripleDES output, is replaced in place by the decrypted number.
                if (Result[0].CreditCardNumber != null && Result[0].CreditCardNumber.Length > 0)
                {
                    Result[0].CreditCardNumber = EncryptionTripleDES.DeCrypt(
                         Result[0].CreditCardNumber, this.m_EncryptionKey, this.m_EncryptionIV);
                }
            }
            return Result;
        }

        /// <summary>
        /// This is the interface method which is responsible to fetch
        /// the information about a particular User identified by its
        /// unique ID
        /// </summary>
        /// <param name="UserID">Unique user identifier</param>
        /// <returns>The corresponding user list</returns>
        public UserDataMgtList GetUserInfo(Guid userID)
        {
            UserManagementDataAccessGeneral Query =
                new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            UserDataMgtList userList = Query.GetUserInfo(userID);
            return userList;
        }

        /// <summary>
        /// This is the interface method which is responsible to fetch
        /// the machine objects corresponding to a particul user.
        /// </summary>
        /// <param name="UserID">The User Identifier</param>
        /// <returns>The list of corresponding objects</returns>
        public clsMachineList GetMachinesCorrespondingTo(Guid userID)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            clsMachineList Result = Query.GetMachinesAssociatedWithArray(userID);
            return (Result);
        }

        /// <summary>
        /// The user row is written before the client links. The links are written from ClientList
        /// unless the user is an unrestricted manufacturer. For example, Manufacturer false writes
        /// the links, Manufacturer true with ManufacturerRestrictedClients true writes them, and
        /// Manufacturer true with ManufacturerRestrictedClients false ignores ClientList entirely.
        /// </summary>
        public void InsertNewUser(UserDataMgt user, UserClientDataList ClientList)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            Query.InsertUser(user);

            if (!user.Manufacturer || user.ManufacturerRestrictedClients)  // Don't try to do anything with the clients if they are Unrestricted Manufacturers.
            {
                Query.UpdateUserToClientRelation(ClientList);
            }
        }

        /// <summary>
        /// Deletes a Client
        /// </summary>
        /// <param name="ClientID"></param>
        public void DeleteClient(Guid ClientID)
        {
            UserManagementDataAccessGeneral Query = new
                    UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // The query layer decides what else is removed along with the client; nothing here
            // touches related rows.
            Query.DeleteClient(ClientID);
        }

        /// <summary>
        /// Deletes a user, and User->Client relationship
        /// </summary>
        /// <param name="userID"></param>
        public void DeleteUser(Guid userID)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // User-to-client relations are not removed here separately, so any cleanup of them
            // rests on Query.DeleteUser.
            Query.DeleteUser(userID);
        }

        public ReturnCodes UpdateClient(ClientData client)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // The caller's plain number is kept so it can be put back on the same object after the
            // save.
            String creditCardNumber = client.CreditCardNumber;

            // A null or empty card number is saved as it is, with no encryption step.
            if (creditCardNumber != null && creditCardNumber.Length > 0)
            {
                // EnCrypt returns bytes, which are Base64-encoded so the value can be kept as a
                // string. GetClientInfo hands that same text back to DeCrypt.
                client.CreditCardNumber = Convert.ToBase64String(EncryptionTripleDES.EnCrypt(creditCardNumber, this.m_EncryptionKey, this.m_EncryptionIV));
            }

            ReturnCodes result = Query.UpdateClient(client);
            // Restores the plain number on the caller's ClientData, so after a normal return the
            // object looks as it did before the call, whatever code the update returned.
            client.CreditCardNumber = creditCardNumber;
            return result;
        }

        /// <summary>
        /// Interface method to update a particular user
        /// </summary>
        /// <param name="user">Updated user information</param>
        /// <returns>Status represented by Success/Green to reject, yellow represents email id problem, others are generic</returns>
        public ReturnCodes UpdateUser(UserDataMgt user)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // Only the user row is updated and the query layer's code is returned unchanged.
            // Client links are left alone, unlike in the three-argument overload.
            return Query.UpdateUser(user);

        }
        /// <summary>
        /// Interface method to update a particular user
        /// </summary>
        /// <param name="user">Updated user information</param>
        /// <param name="oldInfoUser">Old user information</param>
        /// <returns>Status represented by Success/Green to reject, yellow represents email id problem, others are generic</returns>
        public ReturnCodes UpdateUser(UserDataMgt user, UserDataMgt oldInfoUser, UserClientDataList ClientList)
        {
            UserManagementDataAccessGeneral Connection = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // oldInfoUser is accepted for the interface, but only the new user data is sent to the
            // query layer.
            ReturnCodes result = Connection.UpdateUser(user);

            // Client links change only when the user update returns Success. Any other code is
            // returned with the existing links left as they were.
            if (result == ReturnCodes.Success)
            {
                if (user.Manufacturer && !user.ManufacturerRestrictedClients)  // An Unrestricted Manufacturer can have no linked Clients, so delete them all.
                {
                    Connection.RemoveAllUserToClientRelation(user);                // Otherwise, update the linked Clients.
                }
                else
                {
                    // The whole supplied ClientList is handed over in one call, and the query
                    // layer decides how existing links are changed.
                    Connection.UpdateUserToClientRelation(ClientList);
                }
            }

            return result;
        }

        /// <summary>
        /// Six bool flags are forwarded in a fixed order. Because they share one type, swapping two
        /// arguments here or at a call site compiles without error and writes the wrong flags.
        /// </summary>
        public void UpdateUsersToApps(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK,
            bool EMU, bool CacheManager)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            Query.UpdateUsersToApps(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);

        }

        public ReturnCodes UpdateSelf(UserDataMgt user)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // Kept apart from UpdateUser, and it returns the query layer's code unchanged with no
            // client links involved.
            return Query.UpdateSelf(user);

        }

        public ReturnCodes UpdateUserCacheOptions(Guid UserID, Guid MachineID, DataCacheOptions CacheOptions)
        {
            ReturnCodes result = ReturnCodes.Success;

            // A null options object counts as nothing to save and returns Success without opening
            // a query.
            if (CacheOptions == null)
            {
                return result;
            }

            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            try
            {
                // The options go through a pipeline of serialize, zip, then Base64 encode, so they
                // can be stored as text. GetUserCacheOptions reverses these steps in the opposite
                // order.
                result = Query.UpdateUserCacheOptions(UserID, MachineID, Convert.ToBase64String(Zip.ZipData(CacheOptions.GetSerialization())));
            }
            catch
            {
                // Any exception, whether from serialization, compression or the query, is turned
                // into Failure instead of reaching the caller.
                result = ReturnCodes.Failure;
            }

            return result;
        }

        public DataCacheOptions GetUserCacheOptions(Guid UserID, Guid MachineID)
        {
            // A fresh default object is returned when nothing is stored, so callers never receive
            // null from this method.
            DataCacheOptions cacheOptions = new DataCacheOptions();

            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            String serializedData = Query.GetUserCacheOptions(UserID, MachineID);

            // A null or empty stored string leaves the defaults in place. Otherwise the text is
            // Base64-decoded, unzipped and loaded into the object, and errors in these steps are
            // not caught here.
            if (serializedData != null && serializedData.Length > 0)
            {
                cacheOptions.LoadSerialization(Zip.UnZipData(Convert.FromBase64String(serializedData)));
            }

            return cacheOptions;
        }

        public ReturnCodes UpdateUserRemotingOptions(Guid UserID, int RemoteServerID)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // Stores one remote server ID per user and returns the query layer's code unchanged.
            return Query.UpdateUserRemotingOptions(UserID, RemoteServerID);
        }



        public UserClientDataList GetClientList(Guid userID, bool isManufacturer)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // isManufacturer is passed through so the query layer can pick the client set that
            // fits the user's kind.
            return Query.GetClientListForUser(userID, isManufacturer);
        }

        public UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // This is the overload without filters, so every associated user is returned subject
            // only to isManufacturer.
            return Query.GetUsersAssociatedWith(userID, isManufacturer);
        }

        public UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer,
            string UserNamePattern, string FullNamePattern, string CompanyNamePattern, Guid groupID,
            bool ActiveOnly)
        {
            // fix up the incoming data.
            if (UserNamePattern == null || UserNamePattern.Trim().Length == 0)
            {
                // A null, empty or whitespace-only pattern becomes the wildcard "*", so that field
                // does not narrow the search. A pattern with content is passed on untrimmed, so "
                // bob" reaches the query with its leading space.
                UserNamePattern = "*";
            }
            if (FullNamePattern == null || FullNamePattern.Trim().Length == 0)
            {
                FullNamePattern = "*";
            }
            if (CompanyNamePattern == null || CompanyNamePattern.Trim().Length == 0)
            {
                CompanyNamePattern = "*";
            }

            UserManagementDataAccessGeneral Query = new
            UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // groupID and ActiveOnly are passed as given, with no defaulting.
            return Query.GetUsersAssociatedWith(userID, isManufacturer,
                UserNamePattern, FullNamePattern, CompanyNamePattern, groupID, ActiveOnly);
        }

        public TwoStepCompanyData GetCompany(Guid companyID)
        {
            UserManagementDataAccessGeneral Query = new
            UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
            this.m_ConfigObject);

            // Returns the company record from the query layer unchanged.
            return Query.GetCompany(companyID);
        }

        public DiscountInfoList GetDiscountsForClientLimitedInfo(Guid clientID)
        {
            UserManagementDataAccessGeneral Query = new
            UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
            this.m_ConfigObject);

            // Returns the query layer's discount list unchanged.
            return Query.GetDiscountsForClientLimitedInfo(clientID);
        }

        public TwoStepCompanyDataList GetCompanyCorrespondingTo(Guid ClientID, bool isManufacturer)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // The ID is passed to GetCompanyCorrespondingToList under the name ClientID, together
            // with the manufacturer flag.
            return Query.GetCompanyCorrespondingToList(ClientID, isManufacturer);
        }

        public SalesRepList GetSalesRepCorrespondingTo(List<Guid> clients, bool isManufacturer)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // The list is copied into an array for the query layer. An empty list becomes an empty
            // array, and a null list throws in ToArray before any query is built.
            return Query.GetSalesRepCorrespondingToList(clients.ToArray(), isManufacturer);
        }

        public ClientDataList GetClientCorrespondingTo(Guid clientID, bool skipUserToClientsFiltering)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // With skipUserToClientsFiltering true, the query layer is asked not to restrict
            // results by user-to-client links.
            return Query.GetClientsAssociatedWithList(clientID, skipUserToClientsFiltering);
        }

        public ClientDataList GetClientCorrespondingTo(Guid UserID, bool skipUserToClientsFiltering,
            String ClientNamePattern, String ClientNumberPattern)
        {
            // When both the name and number patterns are blank, an empty list is returned without
            // reaching the database, so a search with no criteria never lists every client. One
            // non-blank pattern is enough to run the query.
            if ((ClientNamePattern == null || ClientNamePattern.Trim().Length == 0) &&
                (ClientNumberPattern == null || ClientNumberPattern.Trim().Length == 0))
            {
                return new ClientDataList();
            }

            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            ClientDataList clientList = Query.GetClientsAssociatedWithList(UserID,
                skipUserToClientsFiltering, ClientNamePattern, ClientNumberPattern);

            // A null result from the query layer is turned into an empty list, so callers can
            // count or loop over the result without a null check.
            if (clientList == null)
            {
                return(new ClientDataList());
            }

            return (clientList);
        }

        public GroupDataList GetPossibleGroupsOf(Guid userID)
        {
            UserManagementDataAccessGeneral Query = new
        UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
        this.m_ConfigObject);

            // The list is sorted here after retrieval, so the order the query layer returns does
            // not matter.
            GroupDataList list = Query.RetrievePossibleGroupsFor(userID);

            // Sorts in place by groupName using String.CompareTo, which is a culture-sensitive
            // comparison, so "Admins" comes before "sales" and both come before "Support".
            list.Sort(delegate(GroupData x, GroupData y)
            {
                return (x.groupName.CompareTo(y.groupName));
            }
            );

            return list;
        }

        public Boolean IsUserNameExist(String userName)
        {
            UserManagementDataAccessGeneral Query = new
        UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
        this.m_ConfigObject);

            // Returns CheckForUserName2's answer unchanged.
            return Query.CheckForUserName2(userName);
        }

        // Modified to give app-side opportunity to change query if necessary
        public Boolean IsUserManager(UserDataMgt user)
        {
            bool result = false;
            // A null user returns false without building a query object.
            if (user != null)
            {
                UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

                // Only user.UserID is used. The security level check itself happens in the query
                // layer.
                result = Query.CheckForManagerSecurityLevel(user.UserID);
            }

            return result;
        }

        // Modified to give app-side opportunity to change query if necessary
        public Boolean IsUserClientManager(UserDataMgt user)
        {
            bool result = false;
            // As in IsUserManager, a null user returns false without reaching the database.
            if (user != null)
            {
                UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

                result = Query.CheckForClientManagerSecurityLevel(user.UserID);
            }

            return result;
        }

        public void UpdatePassword(UserDataMgt user, int iUpdateExpirationDays, out byte[] salt)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Only UserID and Password are read from user. The salt comes back through the out
            // parameter, which the query layer assigns.
            Query.UpdatePasswordUser(user.UserID, user.Password, iUpdateExpirationDays, out salt);
        }


        public Boolean GetAccessLock(UserDataMgt user)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Requires a non-null user, because UserID is read with no check. The status the query
            // layer returns is passed back unchanged.
            Boolean status = Query.GetLock(user.UserID);
            return status;
        }

        public void ReleaseAccessLock(UserDataMgt user)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Takes the same UserID that GetAccessLock used, so the two are meant to be called as
            // a pair around an edit.
            Query.ReleaseLock(user.UserID);
        }

        public ReportList GetAllReports()
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Returns the full report list from the query layer unchanged.
            return (Query.GetAllReportsList());
        }

        public ReportList GetReportsForClient(Guid ClientID)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Returns only the reports linked to this client.
            return (Query.GetReportsForClientList(ClientID));
        }

        public void SetReportsForClient(Guid ClientID, ReportList reports)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // The query layer decides how the given list replaces or adds to the client's existing
            // reports.
            Query.SetReportsForClient(ClientID, reports);
        }

        public WindowStoreDataList GetWindowStoreOptions(Guid userID)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Returns the window store options for the user unchanged.
            return Query.GetWindowStoreOptions(userID);
        }

        public BusinessSegmentDataList GetBusinessSegmentOptions(Guid userID)
        {
            UserManagementDataAccessGeneral Query = new
                UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString,
                this.m_ConfigObject);

            // Returns the business segment options for the user unchanged.
            return Query.GetBusinessSegmentOptions(userID);
        }

        /// <summary>
        /// This is the interface method which is responsible to fetch
        /// the Supported Users for a particular user identified by its
        /// unique ID
        /// </summary>
        /// <param name="userID">Unique user identifier</param>
        /// <param name="manufacturer">This will be removed on Phase 2.</param>
        /// <returns>The corresponding user list</returns>
        public UserDataMgtList GetSupportedUsersForUser(Guid userID, bool manufacturer)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // The manufacturer flag is still forwarded to the query layer.
            return Query.GetSupportedUsersForUser(userID, manufacturer);
        }
        /// <summary>
        /// Assign a user a supported user based on a unique id.
        /// </summary>
        /// <param name="supportedUsers">A list of users to be assigned to the user.</param>
        /// <param name="userID">UserID that grant and have the assigned users.</param>
        public void SaveSupportedUsersForUser(List<Guid> supportedUsers, Guid userID)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);

            // The list of supported user IDs is passed as given. Duplicates or an empty list are
            // left for the query layer to handle.
            Query.SaveSupportedUsersForUser(supportedUsers, userID);
        }

        public int GetEULAAcceptedVersion(Guid userID)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // The 0 only satisfies the compiler. The out argument below is always assigned by the
            // callee, so the value returned is whatever the query layer writes.
            int acceptedVersion = 0;

            Query.GetEULAAcceptedVersion(userID, out acceptedVersion);

            return acceptedVersion;
        }

        public QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID, bool IncludeAssignedHeader)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // IncludeAssignedHeader is passed through, and the query layer decides whether the
            // user's assigned header is part of the result.
            return Query.GetQuotePrintHeaders(UserID, IncludeAssignedHeader);
        }

        public void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // The whole list is saved in one call.
            Query.SaveQuotePrintHeaders(QuotePrintHeaders);
        }

        public bool IsQuotePrintHeaderExist(string HeaderName)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // The header name is passed untrimmed, so the query layer's comparison decides how
            // spacing and case are treated.
            return Query.IsQuotePrintHeaderExist(HeaderName);
        }

        public void UpdateEULAVersion(Guid userID, int acceptedVersion)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Writes the version number as given, with no comparison against the version stored
            // now.
            Query.UpdateEULAVersion(userID, acceptedVersion);

        }

        public Int32 AddPricingProfile(PricingProfile pricingProfile)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Returns the Int32 produced by the query layer for the new profile unchanged.
            return Query.AddPricingProfile(pricingProfile);
        }

        public Boolean UpdatePricingProfile(PricingProfile pricingProfile)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Returns the query layer's success flag unchanged.
            return Query.UpdatePricingProfile(pricingProfile);
        }

        public Boolean DeletePricingProfile(Int32 ProfileID)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Deletes by profile ID only, with no check of which user owns the profile.
            return Query.DeletePricingProfile(ProfileID);
        }

        public PricingProfiles GetUserPricingProfiles(Guid userID, Boolean activeOnly)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // activeOnly is forwarded so the query layer can leave out profiles that are not
            // active.
            return Query.GetUserPricingProfiles(userID, activeOnly);
        }

        public PricingProfile GetPricingProfile(Int32 ProfileID)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Returns the single profile for the ID unchanged.
            return Query.GetPricingProfile(ProfileID);
        }


        public bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault)
        {
            var Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // setDefault is forwarded, so whether the link becomes the default is decided in the
            // query layer.
            return Query.SaveUserTwoStepCompany(userId, twoStepCompanyId, setDefault);
        }

        public Guid GetDefaultTwoStepCompanyID(Guid userId, Guid clientId)
        {
            var Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Returns the Guid from the query layer unchanged. This method does not substitute any
            // value of its own.
            var id = Query.GetDefaultTwoStepCompanyID(userId, clientId);
            return id;
        }

        public bool UserEmailAddressIsUnique(Guid userId, string userEmail)
        {
            var Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // userId is passed with the address, so the query layer can leave the user's own
            // record out of the uniqueness check.
            return Query.UserEmailAddressIsUnique(userId, userEmail);
        }

        public Boolean UserIntegrationIdIsUnique(Guid userId, String userIntegrationId)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // As with the email check, userId lets the query layer leave the user's own record out
            // when testing the integration ID.
            return Query.UserIntegrationIdIsUnique(userId, userIntegrationId);
        }

        public UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // clientId is nullable and passed through as is. A null value leaves any client
            // filtering to the query layer.
            return Query.GetTwoStepCompaniesForUser(userId, clientId);
        }


        public bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Returns the query layer's flag for the removal unchanged.
            return Query.RemoveTwoStepCompanyForUser(userId, twoStepCompanyId);
        }

        public Boolean GetClientLock(Guid ClientID, Guid UserID, out String LockedByUserName, out DateTime LockedTime)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // The lock holder's name and lock time come back through the out parameters, which the
            // query layer assigns.
            return Query.GetClientLock(ClientID, UserID, out LockedByUserName, out LockedTime);
        }

        public Boolean ReleaseClientLock(Guid ClientID, Guid UserID)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Both the client and the user are passed, so the query layer can match the release to
            // the lock taken in GetClientLock.
            return Query.ReleaseClientLock(ClientID, UserID);
        }

        public Boolean CheckClientLock(Guid ClientID, Guid UserID)
        {
            UserManagementDataAccessGeneral Query = new UserManagementDataAccessGeneral(this.m_ConfigObject.SQLServerConnectionString, this.m_ConfigObject);
            // Returns the query layer's answer for this client and user pair unchanged. It does
            // not take or release a lock itself.
            return Query.CheckClientLock(ClientID, UserID);
        }

        #endregion
    }
}
