/*
 * Exchanges user, client, company, report, lock and pricing-profile data with a remote
 * user-management web service. Every operation first calls GetUserManagementService. That method
 * probes the configured servers through FindBestServer, moves the first live one to the front of
 * the shared list, builds a proxy carrying the session header and cookie, makes sure versioning is
 * initialized, and reads the service version. The version selects the wire format: below 5,
 * payloads are serialized, zipped and Base64-encoded; from 5 up, they are encrypted with the
 * session key, using code page 1252 at version 5 and UTF-8 from 6. Many operations pair a public
 * wrapper with a Do or P worker; when the worker returns UnexpectedError, the wrapper calls
 * LoginUser and runs the worker once more.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.IO;
using System.Linq;
using System.Text;
using System.ComponentModel.Design;
using System.Security.Cryptography;

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.UserManagement.sUserManagementServices;
using ZALDETIA.Versioning;
using ZALDETIA.User;
using ReturnCodes = WeltaRia.WebCommon.ReturnCodes;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    ///  Code we use to exchange information with the UserManagement Web Service.
    /// </summary>
    public partial class UserManagementDataAccess : ZALDETIA.UserManagement.IUserManagementDataAccess
    {
        /// <summary>
        /// Server base URLs, kept in RemoteServer1 to RemoteServer4 order with empty entries left
        /// out. FindBestServer moves the first server that answers to index 0, so the order changes
        /// between calls and the last live server is probed first the next time.
        /// </summary>
        ArrayList arrServers;
        string sUMService;
        private const string CompressionLicense = "YOUR-COMPRESSION-LICENSE-KEY";

        // Session Stuff
        ZALDETIA.User.clsUser m_User;
        /// <summary>
        /// Configuration passed in at construction. It supplies the server list, the service path,
        /// and the web authentication key that LoginUser sends on every re-authentication.
        /// </summary>
        ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_ConfigObject;

        /// <summary>
        /// Stores the configuration and the session user before building the server list, because
        /// InitServerPaths reads m_ConfigObject. Construction throws RemoteDataAccessException when
        /// no remote server is configured, so every instance holds at least one candidate server.
        /// </summary>
        public UserManagementDataAccess(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration configObject, ZALDETIA.User.clsUser User)
        {
            m_ConfigObject = configObject;
            m_User = User;
            InitServerPaths();
        }

        /// <summary>
        /// Build the list of remote servers from the configuration
        /// </summary>
        private void InitServerPaths()
        {
            // The service path and the list are rebuilt together; the list is a fresh instance, so
            // no entries from an earlier build survive.
            sUMService = m_ConfigObject.UserManagement;
            arrServers = new ArrayList();

            // Only non-empty entries are added. For example, with servers 1 and 3 set, the list
            // becomes [server1, server3], so list indexes do not match the configuration numbers.
            if (m_ConfigObject.RemoteServer1.Length > 0)
            {
                arrServers.Add(m_ConfigObject.RemoteServer1);
            }
            if (m_ConfigObject.RemoteServer2.Length > 0)
            {
                arrServers.Add(m_ConfigObject.RemoteServer2);
            }
            if (m_ConfigObject.RemoteServer3.Length > 0)
            {
                arrServers.Add(m_ConfigObject.RemoteServer3);
            }
            if (m_ConfigObject.RemoteServer4.Length > 0)
            {
                arrServers.Add(m_ConfigObject.RemoteServer4);
            }

            // With an empty list, no later call could reach the service, so the failure is raised
            // here at construction instead of on the first operation.
            if (arrServers.Count == 0)
            {
                throw new RemoteDataAccessException();
            }
        }

        /// <summary>
        /// Get the special security userManagementService that requires a session cookie
        /// </summary>
        /// <param name="userManagementService">the security userManagementService to use</param>
        /// <param name="serviceVersion"></param>
        /// <param name="returnCode"></param>
        /// <returns></returns>
        private bool GetUserManagementService(out UserManagementServices userManagementService, out int? serviceVersion, out ReturnCodes returnCode)
        {
            // The outputs start as a null proxy, a null version and InvalidOperation. returnCode
            // changes only when versioning has to be initialized here. On the usual path, callers
            // therefore receive InvalidOperation unless they assign a code of their own from the
            // service call.
            userManagementService = null;
            serviceVersion = null;
            returnCode = ReturnCodes.InvalidOperation;
            bool retVal = false;
            int bevServer = -1;

            // FindBestServer returns 0 when some server answered IsAlive (after moving it to the
            // front) and -1 when none did. No progress callback is passed here.
            bevServer = FindBestServer(sUMService, null);

            // When no server answers, the method returns false with a null proxy. Callers test
            // that boolean, skip the service call and return their default values.
            if (bevServer > -1)
            {
                userManagementService = new ZALDETIA.UserManagement.sUserManagementServices.UserManagementServices();

                // bevServer is always 0 at this point, so the URL is built from the server
                // FindBestServer just placed at the front of arrServers.
                userManagementService.Url = arrServers[bevServer].ToString() + sUMService;
                // Each proxy gets a new header. The session ID and cookie are filled in only when
                // a user with a session cookie exists; otherwise the header stays empty and no
                // cookie is set.
                userManagementService.ZALDETIASoapHeaderValue = new UserManagement.sUserManagementServices.ZALDETIASoapHeader();
                if (m_User != null && m_User.SessionCookie != null)
                {
                    userManagementService.ZALDETIASoapHeaderValue.SessionID = m_User.SessionCookie.SessionID;
                    // The cookie is set from the token that the session cookie's
                    // ObtainSessionToken produces, paired with the same session ID placed in the
                    // header.
                    userManagementService.SetSessionCookie(m_User.SessionCookie.ObtainSessionToken(), m_User.SessionCookie.SessionID);
                }
                retVal = true;

                // check if versioning initialized
                if (!ApplicationVersioning.Initialized)
                {
                    // Versioning is initialized only while ApplicationVersioning reports it is not
                    // yet initialized. If initialization fails, retVal becomes false and
                    // returnCode carries its code, but serviceVersion is still read below.
                    RemoteDataAccess.RemoteDataAccess rda = new RemoteDataAccess.RemoteDataAccess(m_ConfigObject, m_User);
                    retVal = rda.InitializeVersioning(out returnCode, null);
                }

                // get the user management version
                serviceVersion = VersioningHelper.GetServiceVersion(ServiceType.UserManagementServices);
            }
            // serviceVersion is an int?. When it is null, every "serviceVersion < n" test in the
            // callers is false under C# lifted comparison, so callers take their newest protocol
            // branch; for example, a null version encrypts with UTF-8.
            return retVal;
        }

        /// <summary>
        /// Re-authenticates through a new RemoteDataAccess using the configured web authentication
        /// key and returns its code. Each wrapper calls it only after UnexpectedError and repeats
        /// the operation only when it returns Success. A proxy built before the login is not
        /// rebuilt by this method.
        /// </summary>
        private ReturnCodes LoginUser()
        {
            // login user to get the session token
            ReturnCodes retCode = ReturnCodes.UnexpectedError;
            RemoteDataAccess.RemoteDataAccess rda = new RemoteDataAccess.RemoteDataAccess(m_ConfigObject, m_User);
            retCode = rda.AuthenticateUser(null, m_ConfigObject.WebAuthenticationKey);
            return retCode;
        }

        /// <summary>
        /// Returns SystemError without contacting any server.
        /// </summary>
        public ReturnCodes UpdateUserRemotingOptions(System.Guid UserID, int RemoteServerID)
        {
            // Application Remoting is deprecated
            return ReturnCodes.SystemError;
        }

        /// <summary>
        /// Sends the client ID and turns the reply into a ClientDataList by Base64-decoding,
        /// unzipping and deserializing it. When no server is reachable, the empty list created
        /// first is returned.
        /// </summary>
        public ClientDataList GetClientInfo(System.Guid ClientID)
        {
            ClientDataList clientDataList = new ClientDataList();
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                var clientData = new ClientData();
                clientData.ClientID = ClientID;
                var clientListInput = new ArrayList();
                clientListInput.Add(clientData);
                var encodedClientdata = userManagementService.GetClientInfo(ClientID);
                // The decoding order is the reverse of the wire encoding: Base64 text to bytes,
                // bytes unzipped to a serialization string, string deserialized through a
                // ClientData helper.
                clientDataList = clientData.LoadSerialization(Zip.UnZipData(Convert.FromBase64String(encodedClientdata)));
            }
            return clientDataList;
        }

        /// <summary>
        /// Picks the protocol from the service version. Below 5, it uses the zipped Base64
        /// exchange; from 5 up, it uses DoGetUserInfo with one retry after re-login. For example,
        /// version 4 takes the first branch, and versions 5, 9 or null take the second. An empty
        /// list is returned when no server answers.
        /// </summary>
        public UserDataMgtList GetUserInfo(Guid userID)
        {
            // Output variables
            UserDataMgtList userList = new UserDataMgtList();

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // A null version makes this comparison false, so it falls to the versioned branch.
                if (serviceVersion < 5)
                {
                    UserDataMgt user = new UserDataMgt();
                    user.UserID = userID;

                    UserDataMgtList users = new UserDataMgtList();
                    users.Add(user);

                    // The request is a one-element UserDataMgtList whose only set field is UserID;
                    // it is serialized, zipped and Base64-encoded.
                    var encodedUserInfo = userManagementService.GetUserInfo(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users))));
                    // A null or empty reply leaves userList as the empty list created at the top,
                    // instead of attempting to decode it.
                    if (string.IsNullOrEmpty(encodedUserInfo) == false)
                        userList = user.LoadSerialization(Zip.UnZipData(Convert.FromBase64String(encodedUserInfo)));
                }
                else
                {
                    // The retry after a successful login reuses the same proxy object, built
                    // before LoginUser ran.
                    if (DoGetUserInfo(userID, userManagementService, out userList) == ReturnCodes.UnexpectedError)
                    {
                        if (LoginUser() == ReturnCodes.Success)
                        {
                            DoGetUserInfo(userID, userManagementService, out userList);
                        }
                    }
                }
            }

            return userList;
        }

        /// <summary>
        /// Sends the input parameters as a plain serialization; only the reply is encrypted. The
        /// reply passes through Base64, Rijndael decryption with the session key, UTF-8 text, a
        /// second Base64 layer, then unzip and deserialization. Any non-Success code leaves
        /// userList empty and is returned so that the caller can test for UnexpectedError.
        /// </summary>
        private ReturnCodes DoGetUserInfo(Guid userID, UserManagementServices umService, out UserDataMgtList userList)
        {
            // Input parameters
            UserSimpleInputParams inputParams = new UserSimpleInputParams();
            inputParams.UserID = userID;

            // Web service method for getting the user info
            string outputOfGetUserInfo = "";

            userList = new UserDataMgtList();

            // validate response
            var returnCode = umService.GetUserInfoVersioned(inputParams.GetSerialization(), out outputOfGetUserInfo);
            if (returnCode == sUserManagementServices.ReturnCodes.Success)
            {
                // decrypt result
                var symmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                // The key comes from m_User.SessionCookie, so this path needs a session user with
                // a cookie.
                var data = new Data(m_User.SessionCookie.EncryptionKey);
                byte[] encryptedBase64 = Convert.FromBase64String(outputOfGetUserInfo);
                // Reading the decrypted bytes as UTF-8 text yields a second Base64 string, which
                // is decoded again before unzipping; dropping either layer would hand the unzipper
                // the wrong bytes.
                var decryptedUserInfo = Zip.UnZipData(Convert.FromBase64String(symmetric.Decrypt(new Data(encryptedBase64), data).GetText(Encoding.UTF8)));

                var user = new UserDataMgt();
                userList = user.LoadSerialization(decryptedUserInfo);
            }

            // The cast converts the proxy's enum into this code's ReturnCodes by underlying
            // numeric value.
            return (ReturnCodes)returnCode;
        }

        /// <summary>
        /// Asks for the machines linked to the user and deserializes the Base64, zipped reply
        /// through a clsMachine helper. When no server is reachable, the empty clsMachineList
        /// created first is returned.
        /// </summary>
        public ZALDETIA.AutoloaderLib.Shared.clsMachineList GetMachinesCorrespondingTo(System.Guid userID)
        {
            // Deserializing utility object
            ZALDETIA.AutoloaderLib.Shared.clsMachine workObj = new ZALDETIA.AutoloaderLib.Shared.clsMachine();

            // Output variables
            ReturnCodes returnCode;
            ZALDETIA.AutoloaderLib.Shared.clsMachineList retObj = new ZALDETIA.AutoloaderLib.Shared.clsMachineList(); ;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Web service method for getting machine list that corresponds with the user
                string outputOfGetMachinesAssociatedWith;

                // Call webservice method
                outputOfGetMachinesAssociatedWith = userManagementService.GetMachinesAssociatedWith(userID);

                // Deserialize results into Machine List object
                retObj = workObj.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(outputOfGetMachinesAssociatedWith)));
            }
            return retObj;
        }

        /// <summary>
        /// Inserts the user, then writes the user-to-client relation on the same proxy. The
        /// returned code is the insert's code; the relation call's result is not part of the return
        /// value.
        /// </summary>
        private ReturnCodes DoInsertNewUser(WeltaRia.WebCommon.UserDataMgt user, UserClientDataList ClientList)
        {
            // Output variables
            ReturnCodes returnCode;
            // Webservice
            UserManagementServices userManagementService;
            // Protocol used to communicate with webservice
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 5)
                {
                    UserDataMgtList userList = new UserDataMgtList();
                    userList.Add(user);
                    string sUserData = Convert.ToBase64String(Zip.ZipData(user.GetSerialization(userList)));
                    // Below version 5, the one-user list is sent zipped and Base64-encoded, and
                    // the service's integer reply is cast to ReturnCodes.
                    returnCode = (ReturnCodes)userManagementService.InsertUser(sUserData);
                }
                else
                {
                    Encoding encoding;
                    // Sets the text encoding for the encrypted payload. Version 5 uses code page
                    // 1252; version 6 and above, and a null version, use UTF-8. For example, a
                    // version-5 server receives the serialization as 1252 bytes before encryption.
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    string insertUserOutput = "";
                    string serializedUser = user.GetSerialization(new UserDataMgtList() { user });
                    var symmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                    var key = new Data(m_User.SessionCookie.EncryptionKey);
                    // The serialized one-user list is encrypted with Rijndael under the session
                    // key, and the ciphertext's Base64 form is what InsertUserVersioned receives.
                    var encryptedUserIP = symmetric.Encrypt(new Data(serializedUser, encoding), key);
                    returnCode = (ReturnCodes)userManagementService.InsertUserVersioned(encryptedUserIP.Base64, out insertUserOutput);
                }

                // Insert a new user needs to have at least one corresponding client
                if (user.Manufacturer == false || user.ManufacturerRestrictedClients)
                {
                    // The relation is written for non-manufacturers and for manufacturers
                    // restricted to clients; an unrestricted manufacturer gets no relation write.
                    // The list is zipped and Base64-encoded under every version. The call is made
                    // whatever code the insert returned.
                    string s = new UserClientData().GetSerialization(ClientList);
                    userManagementService.UpdateUserToClientRelation(Convert.ToBase64String(Zip.ZipData(s)));
                }
            }
            return returnCode;
        }

        /// <summary>
        /// Insert a new user to the database
        /// </summary>
        /// <param name="user"></param>
        /// <param name="ClientList"></param>
        public void InsertNewUser(UserDataMgt user, UserClientDataList ClientList)
        {
            // This is where we complexify the insertion process to make it more reliable
            // We first try to insert the user and if it fail we re-authenticate and
            // we do it again
            if (this.DoInsertNewUser(user, ClientList) == ReturnCodes.UnexpectedError)
            {
                // Only UnexpectedError leads to a login and one more attempt. Because the method
                // returns void, other codes and the second attempt's code do not reach the caller.
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.DoInsertNewUser(user, ClientList);
                }
            }
        }

        /// <summary>
        /// Deletes the client, and on UnexpectedError logs in and deletes once more. No code is
        /// returned to the caller.
        /// </summary>
        public void DeleteClient(System.Guid ClientID)
        {
            if (this.DoDeleteClient(ClientID) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.DoDeleteClient(ClientID);
                }
            }
        }

        /// <summary>
        /// When no server answers, the code left by GetUserManagementService is returned; it
        /// triggers DeleteClient's retry only if it equals UnexpectedError.
        /// </summary>
        private ReturnCodes DoDeleteClient(System.Guid ClientID)
        {
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call webservice method

                returnCode = (ReturnCodes)userManagementService.DeleteClient(ClientID);
            }

            return returnCode;
        }

        /// <summary>
        /// Sends a one-element user list carrying only the UserID, zipped and Base64-encoded, under
        /// every service version; there is no encrypted branch here.
        /// </summary>
        private ReturnCodes DoDeleteUser(Guid userID)
        {
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                UserDataMgt user = new UserDataMgt();
                user.UserID = userID;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);

                string deleteInfo = user.GetSerialization(users);

                // Call webservice method
                returnCode = (ReturnCodes)userManagementService.DeleteUser(Convert.ToBase64String(Zip.ZipData(deleteInfo)));
            }

            return returnCode;
        }

        /// <summary>
        /// Remove the specified user from the database
        /// </summary>
        /// <param name="userID"></param>
        public void DeleteUser(Guid userID)
        {
            // This is where we complexify the deletion process to make it more reliable
            // We first try to delete the user and if it fail we re-authenticate and
            // we do it again
            if (this.DoDeleteUser(userID) == ReturnCodes.UnexpectedError)
            {
                // The second attempt runs only after LoginUser returns Success, and its result is
                // not reported.
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.DoDeleteUser(userID);
                }
            }

        }

        /// <summary>
        /// Wraps the client in a one-element ClientDataList, serializes, zips and Base64-encodes it
        /// for UpdateClient, with no version branching.
        /// </summary>
        private ReturnCodes DoUpdateClient(ClientData client)
        {
            // Webservice
            UserManagementServices umService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            ReturnCodes returnCode;
            if (this.GetUserManagementService(out umService, out serviceVersion, out returnCode))
            {
                ClientDataList clientDataList = new ClientDataList();
                clientDataList.Add(client);

                string clientToUpdate = client.GetSerialization(clientDataList);

                returnCode = (ReturnCodes)umService.UpdateClient(Convert.ToBase64String(Zip.ZipData(clientToUpdate)));
            }

            return returnCode;
        }

        /// <summary>
        /// Update an existing client
        /// </summary>
        /// <param name="client"></param>
        public ReturnCodes UpdateClient(ClientData client)
        {
            // Returns the last code produced: the first attempt's code, LoginUser's code if the
            // login fails, or the retried attempt's code. For example, UnexpectedError followed by
            // a failed login returns the login's code.
            ReturnCodes retCode = this.DoUpdateClient(client);

            // server connect issue
            if (retCode == ReturnCodes.UnexpectedError)
            {
                retCode = this.LoginUser();

                // login successful
                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.DoUpdateClient(client);
                }
            }

            return retCode;
        }
        /// <summary>
        /// Called when we want to update user information that were not modified by the user
        /// (e.g. when he create a new password) and when we want to trace the offense
        /// </summary>
        /// <param name="user"></param>
        /// <param name="oldInfoUser"></param>
        /// <param name="ClientList"></param>
        private ReturnCodes DoUpdateUser(UserDataMgt user, UserDataMgt oldInfoUser, UserClientDataList ClientList)
        {
            // Input variables
            UserDataMgtList UserData = new UserDataMgtList();
            // strUserData is shared by the update branches and RemoveAllUserToClientRelation
            // below. Below version 5 it holds zipped Base64; from 5 up it holds the plain
            // serialization, so the relation-removal call receives a different form depending on
            // the version.
            string strUserData = "";

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices umService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out umService, out serviceVersion, out returnCode))
            {
                UserData = new UserDataMgtList();
                UserData.Add(user);
                // The reply of the legacy UpdateUser call is not stored; the code this method
                // returns comes from the relation step further down.
                if (serviceVersion < 5)
                {
                    strUserData = Convert.ToBase64String(Zip.ZipData(user.GetSerialization(UserData)));
                    umService.UpdateUser(strUserData);
                }
                else
                {
                    Encoding encoding;
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    string updateUserOutput = "";
                    strUserData = user.GetSerialization(new UserDataMgtList() { user });
                    var symmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                    var key = new Data(m_User.SessionCookie.EncryptionKey);
                    var encryptedUpdateUserIP = symmetric.Encrypt(new Data(strUserData, encoding), key);
                    // The encrypted update's code is stored here but is overwritten by the
                    // relation call that follows.
                    returnCode = (ReturnCodes)umService.UpdateUserVersioned(encryptedUpdateUserIP.Base64, out updateUserOutput);
                }

                // Need to update user to client relation since there are some changes in user
                if (user.Manufacturer && !user.ManufacturerRestrictedClients)
                {
                    // This user will have access to all the clients. So delete user to client relation.
                    returnCode = (ReturnCodes)umService.RemoveAllUserToClientRelation(strUserData);
                }
                else
                {
                    // Non-manufacturers and client-restricted manufacturers have their relation
                    // list replaced; unrestricted manufacturers had all relations removed in the
                    // branch above. Either way, this relation call's code is the one returned, so
                    // UpdateUser decides whether to retry from the relation step, not from the
                    // user update.
                    string clientList = Convert.ToBase64String(Zip.ZipData(new UserClientData().GetSerialization(ClientList)));
                    returnCode = (ReturnCodes)umService.UpdateUserToClientRelation(clientList);
                }
            }

            return returnCode;
        }

        public ReturnCodes UpdateUser(UserDataMgt user, UserDataMgt oldInfoUser, UserClientDataList ClientList)
        {
            // A retry after re-login runs the whole DoUpdateUser again, so both the user update
            // and the relation write are sent a second time.
            ReturnCodes retCode = DoUpdateUser(user, oldInfoUser, ClientList);
            if (retCode == ReturnCodes.UnexpectedError)
            {
                retCode = LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = DoUpdateUser(user, oldInfoUser, ClientList);
                }
            }

            return retCode;
        }

        /// <summary>
        /// Called when we want to update user information only and we don't want to modify the relation between users and clients.
        /// </summary>
        /// <param name="user"></param>
        public ReturnCodes UpdateUser(UserDataMgt user)
        {
            // Same single login-and-retry as the three-argument overload, but through the worker
            // that leaves user-to-client relations untouched.
            ReturnCodes retCode = DoUpdateUser(user);
            if (retCode == ReturnCodes.UnexpectedError)
            {
                retCode = LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = DoUpdateUser(user);
                }
            }

            return retCode;
        }

        /// <summary>
        /// Updates only the user record. Below version 5 it sends the zipped Base64 list to
        /// UpdateUser; otherwise it sends the encrypted serialization to UpdateUserVersioned. The
        /// returned code is that call's result.
        /// </summary>
        private ReturnCodes DoUpdateUser(UserDataMgt user)
        {
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices umService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out umService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 5)
                {
                    UserDataMgtList UserData = new UserDataMgtList();
                    UserData.Add(user);

                    string strUserData = Convert.ToBase64String(Zip.ZipData(user.GetSerialization(UserData)));
                    returnCode = (ReturnCodes)umService.UpdateUser(strUserData);
                }
                else
                {
                    Encoding encoding;
                    // Version 5 encodes with code page 1252, later or null versions with UTF-8;
                    // the service must decode with the matching code page for non-ASCII text to
                    // survive.
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    string updateUserOutput = "";
                    string serializedUser = user.GetSerialization(new UserDataMgtList() { user });
                    var symmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                    var key = new Data(m_User.SessionCookie.EncryptionKey);
                    var encryptedUpdateUserIP = symmetric.Encrypt(new Data(serializedUser, encoding), key);
                    returnCode = (ReturnCodes)umService.UpdateUserVersioned(encryptedUpdateUserIP.Base64, out updateUserOutput);
                }
            }
            return returnCode;
        }

        public ReturnCodes UpdateSelf(UserDataMgt user)
        {
            // Same retry shape as UpdateUser(user), but calling the self-update endpoints of the
            // service.
            ReturnCodes retCode = this.DoUpdateSelf(user);
            if (retCode == ReturnCodes.UnexpectedError)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.DoUpdateSelf(user);
                }
            }

            return retCode;
        }

        /// <summary>
        /// Follows the same two-protocol layout as DoUpdateUser(user) and differs only in calling
        /// UpdateSelf or UpdateSelfVersioned.
        /// </summary>
        private ReturnCodes DoUpdateSelf(UserDataMgt user)
        {
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices umService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out umService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 5)
                {
                    UserDataMgtList UserData = new UserDataMgtList();
                    UserData.Add(user);

                    string strUserData = Convert.ToBase64String(Zip.ZipData(user.GetSerialization(UserData)));
                    returnCode = (ReturnCodes)umService.UpdateSelf(strUserData);
                }
                else
                {
                    Encoding encoding;
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    string updateUserOutput = "";
                    string serializedUser = user.GetSerialization(new UserDataMgtList() { user });
                    var symmetric = new Symmetric(Symmetric.Provider.Rijndael, true);
                    var key = new Data(m_User.SessionCookie.EncryptionKey);
                    var encryptedUpdateUserIP = symmetric.Encrypt(new Data(serializedUser, encoding), key);
                    returnCode = (ReturnCodes)umService.UpdateSelfVersioned(encryptedUpdateUserIP.Base64, out updateUserOutput);
                }
            }
            return returnCode;
        }

        /// <summary>
        /// Update the cache options in the database.
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="MachineID"></param>
        /// <param name="CacheOptions"></param>
        /// <returns></returns>
        public ReturnCodes UpdateUserCacheOptions(System.Guid UserID, System.Guid MachineID, DataCacheOptions CacheOptions)
        {
            // Error checking for caller
            ReturnCodes retCode = ReturnCodes.Success;
            // With null options, the method returns Success without contacting the service.
            if (CacheOptions == null)
            {
                return retCode;
            }

            retCode = DoUpdateUserCacheOptions(UserID, MachineID, CacheOptions);
            if (retCode == ReturnCodes.UnexpectedError)
            {
                retCode = LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = DoUpdateUserCacheOptions(UserID, MachineID, CacheOptions);
                }
            }

            return retCode;
        }

        /// <summary>
        /// Sends the user and machine IDs as separate arguments and the options as a zipped,
        /// Base64-encoded serialization.
        /// </summary>
        private ReturnCodes DoUpdateUserCacheOptions(System.Guid UserID, System.Guid MachineID, DataCacheOptions CacheOptions)
        {
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                returnCode = (ReturnCodes)userManagementService.UpdateUserCacheOptions(UserID, MachineID, Convert.ToBase64String(Zip.ZipData(CacheOptions.GetSerialization())));
            }

            return returnCode;
        }

        /// <summary>
        /// Pull the cache options from the database.
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="MachineID"></param>
        /// <returns></returns>
        public ZALDETIA.CommonLibrary.DataCacheOptions GetUserCacheOptions(System.Guid UserID, System.Guid MachineID)
        {
            // Deserializing utility object
            ZALDETIA.CommonLibrary.DataCacheOptions retObj = new ZALDETIA.CommonLibrary.DataCacheOptions();

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Stands for the results of the webservice
                string strOptions;

                // The service answers with a Base64 string of zipped serialized options.
                strOptions = userManagementService.GetUserCacheOptions(UserID, MachineID);

                // A null or empty reply keeps the default DataCacheOptions built at the top.
                // Otherwise LoadSerialization is called on retObj and its return value is not
                // used; retObj itself is returned.
                if (strOptions != null && strOptions.Length > 0)
                {
                    retObj.LoadSerialization(Zip.UnZipData(Convert.FromBase64String(strOptions)));
                }
            }

            return retObj;
        }

        /// <summary>
        /// UserManagement.GetClientListForUser returns a list of clients (ClientData) for a given user (by UserID)
        /// </summary>
        /// <param name="userID"></param>
        /// <returns></returns>
        public UserClientDataList GetClientList(System.Guid userID, bool isManufacturer)
        {
            // Output variables
            UserClientDataList userClientDataList = null;

            // userClientDataList starts null and is assigned only when chunk data arrives. The
            // caller therefore gets null when no server answers, when the service reports no
            // chunks, or when every chunk is empty.
            if (this.GetClientListP(userID, isManufacturer, ref userClientDataList) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.GetClientListP(userID, isManufacturer, ref userClientDataList);
                }
            }

            return userClientDataList;
        }

        /// <summary>
        /// Downloads the client list in chunks. The first call returns a code and fills compData
        /// with chunk IDs. Each ID is then fetched as Base64, the decoded bytes are joined in a
        /// MemoryStream, and the joined bytes are unzipped once and deserialized.
        /// </summary>
        private ReturnCodes GetClientListP(Guid userID, bool isManufacturer, ref UserClientDataList userClientDataList)
        {
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Output variables

                UserDataMgt user = new UserDataMgt();
                user.UserID = userID;
                user.Manufacturer = isManufacturer;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);

                Guid[] compData = null;
                using (MemoryStream ms = new MemoryStream())
                {
                    // The request carries the user ID, m_User.MachineID, and a zipped Base64
                    // one-user list with UserID and the Manufacturer flag set.
                    returnCode = (ReturnCodes)userManagementService.InitializeGetClientListForUser(ref compData, userID, m_User.MachineID, Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users))));
                    if (returnCode == ReturnCodes.Success && compData != null && compData.Length > 0)
                    {
                        string b64Data = "";
                        // Chunks are fetched in array order and appended, so the stream holds the
                        // compressed data in sequence. For example, three IDs lead to three
                        // GetCompressedData calls whose bytes are concatenated before
                        // decompression; reordering them would break the unzip.
                        for (int i = 0; i < compData.Length; i++)
                        {
                            b64Data = userManagementService.GetCompressedData(compData[i]);
                            // Null or empty chunks are skipped, so they add no bytes to the
                            // stream.
                            if (b64Data != null && b64Data.Length > 0)
                            {
                                byte[] blob = Convert.FromBase64String(b64Data);
                                ms.Write(blob, 0, blob.Length);
                            }
                        }
                        if (ms.Length > 0)
                        {
                            // The joined bytes are decompressed as a single archive and then
                            // turned into text by a helper that handles default or UTF-8-with-BOM
                            // data before deserialization.
                            byte[] decomp = Zip.UnZipDataByte(ms.ToArray());
                            var userClientData = new UserClientData();
                            userClientDataList = userClientData.LoadSerialization(Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(decomp));
                        }
                    }
                }
            }

            return returnCode;
        }

        /// <summary>
        /// UserManagement.GetUsersCorrespondingTo returns all the users corresponding to a given userID
        /// </summary>
        /// <param name="userID"></param>
        /// <returns></returns>
        public UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer)
        {
            // Output variables
            UserDataMgtList userList = new UserDataMgtList();

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // Below version 5, the reply is decoded without an empty check. From 5 up,
            // DoGetUsersCorrespondingTo runs with one login retry on UnexpectedError, reusing the
            // proxy built before the login.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service with user that has designated for which the users should be returned
                if (serviceVersion < 5)
                {
                    UserDataMgt user = new UserDataMgt();
                    user.UserID = userID;
                    user.Manufacturer = isManufacturer;

                    UserDataMgtList users = new UserDataMgtList();
                    users.Add(user);

                    // returns the IDataAccess object holding the user info
                    string outputOfGetUsersCorrespondingTo = userManagementService.GetUsersAssociatedWith(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users))));
                    // The Base64 reply is decoded and unzipped, then deserialized through the
                    // request's UserDataMgt helper into a new list.
                    userList = user.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(outputOfGetUsersCorrespondingTo)));
                }
                else
                {
                    if (this.DoGetUsersCorrespondingTo(userID, isManufacturer, userManagementService, out userList) == ReturnCodes.UnexpectedError)
                    {
                        if (this.LoginUser() == ReturnCodes.Success)
                        {
                            DoGetUsersCorrespondingTo(userID, isManufacturer, userManagementService, out userList);
                        }
                    }
                }
            }

            return userList;
        }

        /// <summary>
        /// Encrypts the UserID and manufacturer parameters as UTF-8 under every version, then
        /// decrypts the reply. Unlike DoGetUserInfo, the decrypted bytes are unzipped directly,
        /// with no inner Base64 layer.
        /// </summary>
        private ReturnCodes DoGetUsersCorrespondingTo(Guid userID, bool manufacturer, UserManagementServices userManagementService, out UserDataMgtList userList)
        {
            userList = new UserDataMgtList();

            // Input parameters
            UserSimpleInputParams inputParams = new UserSimpleInputParams(userID, manufacturer);

            // Web service method for getting Users info that corresponds with the specified userID
            string outputUsers = "";

            var aesDataEncrypt = new Symmetric(Symmetric.Provider.Rijndael, true);
            var data = new Data(m_User.SessionCookie.EncryptionKey);
            // The parameters are encrypted with Rijndael under the session key, and the Base64
            // form of the ciphertext is sent.
            string base64 = aesDataEncrypt.Encrypt(new Data(inputParams.GetSerialization(), Encoding.UTF8), data).Base64;

            // validate response
            var returnCode = userManagementService.GetUsersAssociatedWithVersioned(base64, out outputUsers);
            if (returnCode == sUserManagementServices.ReturnCodes.Success)
            {
                byte[] encryptedBase64 = System.Convert.FromBase64String(outputUsers);
                // Decryption yields raw compressed bytes, which UnZipData turns straight into the
                // serialization string.
                string decompUsers = Zip.UnZipData(aesDataEncrypt.Decrypt(new Data(encryptedBase64), data).Bytes);
                // If there's some results than deserialize result
                userList.LoadSerialization(decompUsers);
            }

            return (ReturnCodes)returnCode;
        }

        /// <summary>
        /// Find users based on the names provided
        /// </summary>
        /// <param name="userID"></param>
        /// <param name="isManufacturer"></param>
        /// <param name="UserNamePattern">The username pattern to look for</param>
        /// <param name="FullNamePattern">The full name pattern to look for</param>
        /// <param name="CompanyNamePattern">The company name pattern to look for</param>
        /// <param name="groupID">The group used to filter the users.</param>
        /// <param name="ActiveOnly">Whether to return only active users</param>
        /// <returns></returns>
        public UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, string UserNamePattern, string FullNamePattern, string CompanyNamePattern, Guid groupID, bool ActiveOnly)
        {
            // Wilcard return all data
            if (UserNamePattern == null || UserNamePattern.Trim().Length == 0)
            {
                // A null, empty or whitespace-only pattern becomes "*". For example, "  " becomes
                // "*", while "Sm" is sent unchanged. The same rule is applied to the full-name and
                // company-name patterns below.
                UserNamePattern = "*";
            }

            // Wilcard return all data
            if (FullNamePattern == null || FullNamePattern.Trim().Length == 0)
            {
                FullNamePattern = "*";
            }

            // Wilcard return all data
            if (CompanyNamePattern == null || CompanyNamePattern.Trim().Length == 0)
            {
                CompanyNamePattern = "*";
            }

            // Output variables
            UserDataMgtList userList = new UserDataMgtList();

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // Chooses one of three request formats by version. Below 2, the oldest call takes the
            // patterns as separate arguments. From 2 to 4, plain serialized input parameters are
            // sent. From 5 up, the input parameters are encrypted. For example, version 1, 3 and 6
            // each take a different branch.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                UserDataMgt user = new UserDataMgt();
                user.UserID = userID;
                user.Manufacturer = isManufacturer;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);
                // Call web service with user that has designated for which the users should be returned
                string outputOfGetUsersCorrespondingTo;
                // The oldest form carries the patterns and group ID but has no ActiveOnly
                // argument.
                if (serviceVersion < 2)
                    outputOfGetUsersCorrespondingTo = userManagementService.GetUsersAssociatedWithUser(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users))), UserNamePattern, FullNamePattern, CompanyNamePattern, groupID);
                else if (serviceVersion < 5)
                {
                    GetAssociatedUsersInputParams inputParams = new GetAssociatedUsersInputParams()
                    {
                        UserID = userID,
                        Manufacturer = isManufacturer,
                        UserNamePattern = UserNamePattern,
                        FullNamePattern = FullNamePattern,
                        CompanyNamePattern = CompanyNamePattern,
                        GroupID = groupID,
                        ActiveOnly = ActiveOnly
                    };

                    string outParamsSerialization;
                    // The plain parameter exchange fills outParamsSerialization, which is loaded
                    // into the output parameters without testing returnCode first.
                    returnCode = (ReturnCodes)userManagementService.GetAssociatedUsers(inputParams.GetSerialization(), out outParamsSerialization);
                    var outputParams = new GetAssociatedUsersOutputParams();
                    outputParams.LoadSerialization(outParamsSerialization);
                    outputOfGetUsersCorrespondingTo = outputParams.SerializedUsers;
                }
                else
                {
                    GetAssociatedUsersInputParams inputParams = new GetAssociatedUsersInputParams()
                    {
                        UserID = userID,
                        Manufacturer = isManufacturer,
                        UserNamePattern = UserNamePattern,
                        FullNamePattern = FullNamePattern,
                        CompanyNamePattern = CompanyNamePattern,
                        GroupID = groupID,
                        ActiveOnly = ActiveOnly
                    };

                    var outputParams = new GetAssociatedUsersOutputParams();
                    Encoding encoding;
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    // On UnexpectedError the method logs in again and the same encrypted search
                    // runs once more on the existing proxy; outputParams holds whichever attempt
                    // ran last.
                    if (this.DoGetUsersCorrespondingTo(inputParams, userManagementService, out outputParams, encoding) == ReturnCodes.UnexpectedError)
                    {
                        if (this.LoginUser() == ReturnCodes.Success)
                        {
                            // After the new login the same search is sent again, and its result is
                            // the one read below.
                            DoGetUsersCorrespondingTo(inputParams, userManagementService, out outputParams, encoding);
                        }
                    }
                    outputOfGetUsersCorrespondingTo = outputParams.SerializedUsers;
                }

                // An empty SerializedUsers value returns a fresh empty list at once, skipping the
                // Base64 and unzip steps.
                if (string.IsNullOrEmpty(outputOfGetUsersCorrespondingTo) == true)
                    return new UserDataMgtList();

                // If there's some results than deserialize result
                userList = user.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(outputOfGetUsersCorrespondingTo)));
            }

            return userList;
        }

        /// <summary>
        /// Encrypts the search parameters in the chosen encoding and calls GetAssociatedUsers, the
        /// same method the version 2 to 4 branch uses, with the ciphertext. On Success it decrypts
        /// the reply and loads it, using the same encoding, into outputParams.
        /// </summary>
        private ReturnCodes DoGetUsersCorrespondingTo(GetAssociatedUsersInputParams inputParams, UserManagementServices umService, out GetAssociatedUsersOutputParams outputParams, Encoding encoding)
        {
            string sOutput = "";

            var aesDataEncrypt = new Symmetric(Symmetric.Provider.Rijndael, true);
            var data = new Data(m_User.SessionCookie.EncryptionKey);

            // The encoding picked by the caller from the version decides how the parameter text
            // becomes bytes before encryption.
            string base64 = aesDataEncrypt.Encrypt(new Data(inputParams.GetSerialization(), encoding), data).Base64;

            outputParams = new GetAssociatedUsersOutputParams();

            // validate response
            var returnCode = umService.GetAssociatedUsers(base64, out sOutput);
            if (returnCode == sUserManagementServices.ReturnCodes.Success)
            {
                byte[] aesBytes = System.Convert.FromBase64String(sOutput);
                Data decryptedOutput = aesDataEncrypt.Decrypt(new Data(aesBytes), data);

                // If there's some results than deserialize result
                outputParams.LoadSerialization(decryptedOutput.GetText(encoding));
            }

            return (ReturnCodes)returnCode;
        }


        /// <summary>
        /// Return the sales rep information of the specified client list
        /// </summary>
        /// <param name="clients"></param>
        /// <param name="isManufacturer"></param>
        /// <returns></returns>
        public SalesRepList GetSalesRepCorrespondingTo(List<Guid> clients, bool isManufacturer)
        {
            // Output variable
            SalesRepList retObj = new SalesRepList();

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // Sends the client IDs as an array with the manufacturer flag. The Base64, zipped
            // reply is loaded in place into retObj, which stays empty when no server is reachable.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service method
                string strSalesRep = userManagementService.GetSalesRepCorrespondingTo(clients.ToArray(), isManufacturer);
                retObj.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(strSalesRep)));
            }

            return retObj;
        }

        public TwoStepCompanyDataList GetCompanyCorrespondingTo(Guid ClientID, bool isManufacturer)
        {
            // Output variable
            TwoStepCompanyDataList retObj = new TwoStepCompanyDataList();

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // The reply is Base64-decoded, unzipped and loaded in place into retObj; when no
            // server is reachable, the empty list is returned.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service method
                string strCompanies = userManagementService.GetCompanyCorrespondingTo(ClientID, isManufacturer);
                retObj.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(strCompanies)));
            }

            return retObj;
        }

        /// <summary>
        /// UserManagement.GetClientCorrespondingTo returns all the clients corresponding to a given client
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="skipUserToClientsFiltering">If not true, filter the clients returned by the user to client association.</param>
        public ClientDataList GetClientCorrespondingTo(System.Guid clientID, bool skipUserToClientsFiltering)
        {
            // Output variable
            ClientDataList clientDataList = null;

            // clientDataList starts null, so null is returned unless chunk data is received. On
            // UnexpectedError, the method logs in and runs the chunked download once more.
            if (this.GetClientCorrespondingToP(clientID, skipUserToClientsFiltering, ref clientDataList) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.GetClientCorrespondingToP(clientID, skipUserToClientsFiltering, ref clientDataList);
                }
            }

            return clientDataList;
        }

        /// <summary>
        /// UserManagement.GetClientCorrespondingTo returns all the clients corresponding to a given client
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="skipUserToClientsFiltering"></param>
        /// <param name="clientDataList"></param>
        private ReturnCodes GetClientCorrespondingToP(Guid clientID, bool skipUserToClientsFiltering, ref ClientDataList clientDataList)
        {
            // Unmarshalling results of getClientsCorrespondingTo webservice
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service method
                Guid[] compData = null;
                using (MemoryStream ms = new MemoryStream())
                {
                    // The session user's UserID and MachineID identify the caller, while clientID
                    // and the filter flag select the clients. The chunk loop that follows matches
                    // the one in GetClientListP.
                    returnCode = (ReturnCodes)userManagementService.InitializeGetClientsAssociatedWith(ref compData, m_User.UserID, m_User.MachineID, clientID, skipUserToClientsFiltering);
                    if (returnCode == ReturnCodes.Success && compData != null && compData.Length > 0)
                    {
                        string b64Data = "";
                        for (int i = 0; i < compData.Length; i++)
                        {
                            b64Data = userManagementService.GetCompressedData(compData[i]);
                            if (b64Data != null && b64Data.Length > 0)
                            {
                                byte[] blob = Convert.FromBase64String(b64Data);
                                ms.Write(blob, 0, blob.Length);
                            }
                        }
                        // When every chunk was empty, or none were listed, the stream stays empty
                        // and the ref list keeps its incoming value.
                        if (ms.Length > 0)
                        {
                            byte[] decomp = Zip.UnZipDataByte(ms.ToArray());

                            // Deserializing utility object
                            var workObj2 = new ClientData();
                            clientDataList = workObj2.LoadSerialization(Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(decomp));
                        }
                    }
                }
            }

            return returnCode;
        }

        public ClientDataList GetClientCorrespondingTo(Guid userID, bool skipUserToClientsFiltering, string clientNamePattern, string clientNumberPattern)
        {
            // Returns an empty list without a service call only when both patterns are null or
            // blank. For example, name "  " with number null returns at once; name null with
            // number "12" goes on to the service.
            if ((clientNamePattern == null || clientNamePattern.Trim().Length == 0)
                && (clientNumberPattern == null || clientNumberPattern.Trim().Length == 0))
            {
                // No condition specified, why waste time and resource to connecting to UserInformation database
                return new ClientDataList();
            }
            // Output variable
            ClientDataList clientDataList = new ClientDataList();

            // Unlike the overload without patterns, the list starts empty here, so the caller gets
            // an empty list rather than null when no data arrives.
            if (this.GetClientCorrespondingToP(userID, skipUserToClientsFiltering, clientNamePattern, clientNumberPattern, ref clientDataList) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.GetClientCorrespondingToP(userID, skipUserToClientsFiltering, clientNamePattern, clientNumberPattern, ref clientDataList);
                }
            }

            return clientDataList;
        }

        /// <summary>
        /// UserManagement.GetClientCorrespondingTo returns all the clients corresponding to a given client
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="skipUserToClientsFiltering"></param>
        /// <param name="ClientNamePattern"></param>
        /// <param name="ClientNumberPattern"></param>
        /// <param name="clientDataList"></param>
        private ReturnCodes GetClientCorrespondingToP(Guid UserID, bool skipUserToClientsFiltering, string ClientNamePattern, string ClientNumberPattern, ref ClientDataList clientDataList)
        {
            // Wilcard return all data
            if (ClientNamePattern == null)
            {
                // Null becomes an empty string, not "*" as in the user search. A blank but
                // non-null pattern is passed through unchanged.
                ClientNamePattern = String.Empty;
            }

            // Wilcard return all data
            if (ClientNumberPattern == null)
            {
                ClientNumberPattern = String.Empty;
            }

            // Unmarshalling results of getClientsCorrespondingTo webservice
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service method
                Guid[] compData = null;
                using (MemoryStream ms = new MemoryStream())
                {
                    // userID here is the searched-for user, while m_User.UserID and MachineID
                    // identify the caller; the two patterns are sent as they are.
                    returnCode = (ReturnCodes)userManagementService.InitializeGetClientsAssocWithUser(ref compData, m_User.UserID, m_User.MachineID, UserID, skipUserToClientsFiltering, ClientNamePattern, ClientNumberPattern);
                    if (returnCode == ReturnCodes.Success && compData != null && compData.Length > 0)
                    {
                        string b64Data = "";
                        for (int i = 0; i < compData.Length; i++)
                        {
                            b64Data = userManagementService.GetCompressedData(compData[i]);
                            if (b64Data != null && b64Data.Length > 0)
                            {
                                byte[] blob = Convert.FromBase64String(b64Data);
                                ms.Write(blob, 0, blob.Length);
                            }
                        }
                        // Decompression and parsing run only when at least one chunk contributed
                        // bytes.
                        if (ms.Length > 0)
                        {
                            byte[] decomp = Zip.UnZipDataByte(ms.ToArray());

                            // Deserializing utility object
                            var workObj2 = new ClientData();
                            clientDataList = workObj2.LoadSerialization(Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(decomp));
                        }
                    }
                }
            }
            return returnCode;
        }

        public TwoStepCompanyData GetCompany(Guid companyID)
        {
            // Returns null when no server answers or when the reply is empty. A non-empty reply is
            // loaded directly, without Base64 decoding or unzipping.
            TwoStepCompanyData retObj = null;

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service method
                string strCompanies = userManagementService.GetCompany(companyID);
                if (string.IsNullOrEmpty(strCompanies) == false)
                {
                    retObj = new TwoStepCompanyData();
                    retObj.LoadSerialization(strCompanies);
                }
            }

            return retObj;
        }

        public DiscountInfoList GetDiscountsForClientLimitedInfo(Guid clientID)
        {
            // A non-empty reply is loaded as-is, with no Base64 or zip layer; otherwise the empty
            // list is returned.
            DiscountInfoList retObj = new DiscountInfoList();
            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Call web service method
                string codes = userManagementService.GetDiscountsForClientLimitedInfo(clientID);
                if (string.IsNullOrEmpty(codes) == false)
                {
                    retObj.LoadSerialization(codes);
                }
            }

            return retObj;
        }

        /// <summary>
        /// Retrieve the list of groups that can be assigned based on the specified user
        /// </summary>
        /// <param name="userID"></param>
        /// <returns></returns>
        public GroupDataList GetPossibleGroupsOf(Guid userID)
        {
            // To be returned
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // Sends a one-element list carrying only the UserID. A non-empty reply is
            // Base64-decoded, unzipped and returned straight from the call.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                UserDataMgt user = new UserDataMgt();
                user.UserID = userID;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);

                string sGroup = userManagementService.RetrievePossibleGroupsFor(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users))));

                GroupData gd = new GroupData();

                // An empty reply drops to the fallback list below, just as an unreachable server
                // does.
                if (sGroup.Length > 0)
                {
                    return gd.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(sGroup)));
                }
            }

            // The fallback list holds one group with GroupID new Guid(), empty name, security
            // level 0 and empty security XML; callers receive this single entry whenever no real
            // list came back.
            GroupDataList groupsCanBeAssigned = new GroupDataList();
            GroupData group = new GroupData();
            group.GroupID = new Guid();
            group.groupName = "";
            group.SecurityLevel = 0;
            group.SecurityXML = "";
            groupsCanBeAssigned.Add(group);

            return groupsCanBeAssigned;
        }

        /// <summary>
        /// Check if the specified userName already exist in the database
        /// </summary>
        /// <param name="userName"></param>
        /// <returns></returns>
        public bool IsUserNameExist(string userName)
        {
            // Returns false when no server is reachable; otherwise the service's answer is
            // converted to bool.
            bool isUserNameExist = false;

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Only UserName is set on the request user; the one-element list is serialized,
                // zipped and Base64-encoded.
                UserDataMgt user = new UserDataMgt();
                user.UserName = userName;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);

                // Call web service method that checks if a userName already exist
                isUserNameExist = System.Convert.ToBoolean(userManagementService.CheckForUserName(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users)))));
            }

            return isUserNameExist;
        }

        /// <summary>
        /// Verify if the specified user has a manager (DR) security level. Since the user is already providing his
        /// credential we don't need to worry if the user is not allowed to go in user management.
        /// </summary>
        /// <param name="user"></param>
        /// <returns></returns>
        public bool IsUserManager(UserDataMgt user)
        {
            // To be returned
            bool isUserManager = false;

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // The && operator tests user first, so a null user returns false before any server
            // probe or versioning work runs.
            if (user != null && this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                UserDataMgtList userList = new UserDataMgtList();
                userList.Add(user);

                isUserManager = System.Convert.ToBoolean(userManagementService.CheckForManagerSecurityLevel(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(userList)))));
            }

            return isUserManager;
        }

        /// <summary>
        /// Verify if the specified user has a client manager security level. Since the user is already providing his
        /// credential we don't need to worry if the user is not allowed to go in user management.
        /// </summary>
        /// <param name="user"></param>
        /// <returns></returns>
        public bool IsUserClientManager(UserDataMgt user)
        {
            // To be returned
            bool isUserClientManager = false;

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // As in IsUserManager, a null user short-circuits before server lookup, and the
            // service answer is converted to bool.
            if (user != null && this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                UserDataMgtList userList = new UserDataMgtList();
                userList.Add(user);

                isUserClientManager = System.Convert.ToBoolean(userManagementService.CheckForClientManagerSecurityLevel(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(userList)))));
            }

            return isUserClientManager;
        }

        /// <summary>
        /// Update the password for the specified user.
        /// </summary>
        /// <param name="user"></param>
        /// <param name="iUpdateExpirationDays"></param>
        /// <param name="salt"></param>
        private ReturnCodes DoUpdatePassword(WeltaRia.WebCommon.UserDataMgt user, int iUpdateExpirationDays, out byte[] salt)
        {
            // salt stays null unless the version is 5 or above and the versioned call reports
            // Success.
            salt = null;

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 5)
                {
                    UserDataMgtList UserData = new UserDataMgtList();
                    UserData.Add(user);

                    string data = user.GetSerialization(UserData);

                    // The legacy call's result is not stored; the code this method returns is what
                    // GetUserManagementService left, and salt remains null.
                    userManagementService.UpdatePasswordUser(Convert.ToBase64String(Zip.ZipData(data)), iUpdateExpirationDays);
                }
                else
                {
                    Encoding encoding;
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    string updateUserPasswordOutput="";
                    var aesDataEncrypt = new Symmetric(Symmetric.Provider.Rijndael, true);
                    var data = new Data(m_User.SessionCookie.EncryptionKey);
                    // The input carries UserID, Password and the expiration-day count, and is
                    // encrypted in the version's encoding.
                    string aesParametersForUpdateUserPassword = new UpdatePasswordForUserInput(user.UserID, user.Password, iUpdateExpirationDays).GetSerialization();

                    string base64= aesDataEncrypt.Encrypt(new Data(aesParametersForUpdateUserPassword, encoding), data).Base64;

                    returnCode = (ReturnCodes)userManagementService.UpdatePasswordUserVersioned(base64, out updateUserPasswordOutput);
                    if (returnCode == ReturnCodes.Success)
                    {
                        UpdatePasswordForUserOutput output = new UpdatePasswordForUserOutput();
                        // The reply is parsed with the session encryption key, and the salt comes
                        // from it. For example, a version-6 server reporting Success yields its
                        // salt, while a version-4 server leaves salt null.
                        output.LoadSerialization(updateUserPasswordOutput, m_User.SessionCookie.EncryptionKey);
                        salt = output.Salt;
                    }
                }
            }
            return returnCode;
        }

        public void UpdatePassword(UserDataMgt user, int iUpdateExpirationDays, out byte[] salt)
        {
            // On a retry, the second DoUpdatePassword call resets salt to null before filling it,
            // so the caller sees only the second attempt's salt.
            if (this.DoUpdatePassword(user, iUpdateExpirationDays, out salt) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.DoUpdatePassword(user, iUpdateExpirationDays, out salt);
                }
            }
        }

        public void UpdateUsersToApps(System.Guid UserID, bool CenterPoint, bool CalnoVio,
            bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            // Each application flag is passed to the service as given; one login and retry follow
            // UnexpectedError, and no result reaches the caller.
            if (this.DoUpdateUsersToApps(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                {
                    this.DoUpdateUsersToApps(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
                }
            }
        }

        private ReturnCodes DoUpdateUsersToApps(System.Guid UserID, bool CenterPoint, bool CalnoVio,
            bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // A single call carries all six flags for the user, with no version branching.
                returnCode = (ReturnCodes)userManagementService.UpdateUsersToApps(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
            }

            return returnCode;
        }

        /// <summary>
        /// Get Access Lock over the given user.
        /// </summary>
        /// <param name="user"></param>
        /// <returns></returns>
        public bool GetAccessLock(UserDataMgt user)
        {
            // To be returned
            bool hasAccessLock = false;

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // Returns false when no server is reachable; otherwise the service's lock answer for
            // the serialized user is converted to bool.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                UserDataMgtList originalUser = new UserDataMgtList();
                originalUser.Add(user);

                hasAccessLock = System.Convert.ToBoolean(userManagementService.GetLock(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(originalUser)))));
            }

            return hasAccessLock;
        }

        /// <summary>
        /// Release an access lock on a specified user
        /// </summary>
        /// <param name="user"></param>
        public void ReleaseAccessLock(UserDataMgt user)
        {

            // Output variables
            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            // Protocol used to communicate with webservice
            int? serviceVersion;

            // Sends the serialized, zipped, Base64-encoded user to ReleaseLock; nothing is
            // returned, and an unreachable server means no call is made.
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {

                UserDataMgtList userList = new UserDataMgtList();
                userList.Add(user);

                userManagementService.ReleaseLock(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(userList))));
            }
        }

        /// <summary>
        /// Retrieve possible UM servers
        /// </summary>
        /// <param name="sServiceType"></param>
        /// <param name="progress"></param>
        /// <returns></returns>
        private int FindBestServer(string sServiceType, ZALDETIA.CommonLibrary.IASIProgressCallback2 progress)
        {
            // -1 means no server answered. On success the result is always 0, because the live
            // server is moved to the front before returning.
            int lRetVal = -1;
            string strBestServer = "";
            // One proxy instance is reused for every probe; only its Url changes between servers.
            UserManagementServices snServer = new UserManagementServices();

            ZALDETIA.CommonLibrary.Progress.SetText(progress, "Start looking for best server...");
            for (int i = 0; i < arrServers.Count; i++)
            {
                try
                {
                    if (arrServers[i].ToString().Length > 0)
                    {
                        ZALDETIA.CommonLibrary.Progress.SetText(progress, "Trying " + arrServers[i].ToString() + "...");
                        snServer.Url = arrServers[i].ToString() + sServiceType;
                        // Each probe waits up to 10000 ms, i.e. 10 seconds. If probes time out by
                        // throwing, each failed server also costs the 2-second pause in the catch
                        // block, so four such servers take roughly 4 × 12 = 48 seconds.
                        snServer.Timeout = 10000;
                        if (snServer.IsAlive() == true)
                        {
                            strBestServer = arrServers[i].ToString();
                            // Move-to-front: with servers [A, B, C], where A fails and B answers,
                            // the list becomes [B, A, C] and B is probed first on the next call.
                            // The loop breaks right away, so the shifted indexes are never read
                            // again in this pass.
                            arrServers.RemoveAt(i);
                            arrServers.Insert(0, strBestServer);
                            lRetVal = 0;
                            break;
                        }
                    }
                }
                catch
                {
                    // Any exception from a probe is caught, reported through progress, and
                    // followed by a 2-second pause before the next server.
                    ZALDETIA.CommonLibrary.Progress.SetText(progress, "Exception occurred while finding a server...");
                    System.Threading.Thread.Sleep(2000);
                }
            }

            return lRetVal;
        }

        /// <summary>
        /// Get all the reports in the system
        /// </summary>
        /// <returns></returns>
        public ReportList GetAllReports()
        {
            ReportList list = new ReportList();
            ReturnCodes returnCode;
            UserManagementServices service;
            int? serviceVersion;
            if (this.GetUserManagementService(out service, out serviceVersion, out returnCode))
            {
                // The Base64, zipped reply is deserialized through a Report helper into a new
                // list; when no server answers, the empty list is returned.
                list = new WeltaRia.WebCommon.Report().LoadSerialization(Zip.UnZipData(Convert.FromBase64String(service.GetAllReports())));
            }

            return list;
        }

        /// <summary>
        /// Get all the reports assigned for the specified client
        /// </summary>
        /// <returns></returns>
        public ReportList GetReportsForClient(Guid ClientID)
        {
            ReportList list = new ReportList();
            ReturnCodes returnCode;
            UserManagementServices service;
            int? serviceVersion;
            if (this.GetUserManagementService(out service, out serviceVersion, out returnCode))
            {
                // Same decoding as GetAllReports, for the reports assigned to the given client.
                list = new WeltaRia.WebCommon.Report().LoadSerialization(Zip.UnZipData(Convert.FromBase64String(service.GetReportsForClient(ClientID))));
            }

            return list;
        }

        /// <summary>
        /// Assign the specified reports to the client
        /// </summary>
        public void SetReportsForClient(Guid ClientID, ReportList reports)
        {
            ReturnCodes returnCode;
            UserManagementServices service;
            int? serviceVersion;

            if (this.GetUserManagementService(out service, out serviceVersion, out returnCode))
            {
                // The report list is serialized through a Report helper, zipped and
                // Base64-encoded, then sent with the client ID; nothing is returned.
                string sReports = Convert.ToBase64String(Zip.ZipData(new WeltaRia.WebCommon.Report().GetSerialization(reports)));
                service.SetReportsForClient(ClientID, sReports);
            }
        }

        public WindowStoreDataList GetWindowStoreOptions(Guid userID)
        {
            WindowStoreDataList retObj = new WindowStoreDataList();

            ReturnCodes returnCode;
            UserManagementServices service;
            int? serviceVersion;
            if (this.GetUserManagementService(out service, out serviceVersion, out returnCode))
            {
                UserDataMgt user = new UserDataMgt();
                user.UserID = userID;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);

                // The request is a one-element user list with UserID only, zipped and
                // Base64-encoded. The reply is decoded and unzipped, then parsed by the static
                // WindowStoreData.LoadSerialization.
                retObj = WindowStoreData.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(service.GetWindowStoreOptions(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users)))))));
            }

            return retObj;
        }

        public WeltaRia.WebCommon.BusinessSegmentDataList GetBusinessSegmentOptions(Guid userID)
        {
            BusinessSegmentDataList retObj = new BusinessSegmentDataList();

            ReturnCodes returnCode;
            UserManagementServices service;
            int? serviceVersion;
            if (this.GetUserManagementService(out service, out serviceVersion, out returnCode))
            {
                UserDataMgt user = new UserDataMgt();
                user.UserID = userID;

                UserDataMgtList users = new UserDataMgtList();
                users.Add(user);

                // Same request and decoding shape as GetWindowStoreOptions, parsed by
                // BusinessSegmentData instead.
                retObj = BusinessSegmentData.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(service.GetBusinessSegmentOptions(Convert.ToBase64String(Zip.ZipData(user.GetSerialization(users)))))));
            }

            return retObj;
        }

        public UserDataMgtList GetSupportedUsersForUser(Guid userID, bool manufacturer)
        {
            // Step1: Retrieve serialized supported users
            UserDataMgtList retList = new UserDataMgtList();
            string szSupportedUsers;

            ReturnCodes returnCode;

            // Webservice
            UserManagementServices userManagementService;

            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Below version 2 the list stays empty. The code set here is not returned, because
                // the method returns only the list.
                if (serviceVersion < 2)
                {
                    returnCode = ReturnCodes.NotImplemented;
                }
                else if (serviceVersion < 5)
                {
                    // Versions 2 to 4 receive the supported users through an out string holding
                    // zipped Base64.
                    userManagementService.GetSupportedUsersForUser(userID, manufacturer, out szSupportedUsers);
                    retList.LoadSerialization(Zip.UnZipData(System.Convert.FromBase64String(szSupportedUsers)));
                }
                else
                {
                    // Input parameters
                    UserSimpleInputParams inputParams = new UserSimpleInputParams(userID, manufacturer);

                    // Output variables
                    Encoding encoding;
                    if (serviceVersion < 6)
                        // support old servers where marshaling used antiquated code pages
                        encoding = Data.CODE_PAGE_1252;
                    else
                        // sends and receives bytes using UTF-8 encoding
                        encoding = Encoding.UTF8;

                    // From version 5 up, the encrypted exchange runs with one login retry on
                    // UnexpectedError, on the proxy built before the login.
                    returnCode = this.DoGetSupportedUsersForUser(inputParams, userManagementService, out retList, encoding);
                    if (returnCode == ReturnCodes.UnexpectedError)
                    {
                        returnCode = LoginUser();
                        if (returnCode == ReturnCodes.Success)
                        {
                            returnCode = this.DoGetSupportedUsersForUser(inputParams, userManagementService, out retList, encoding);
                        }
                    }
                }
            }
            return retList;
        }

        /// <summary>
        /// Encrypts the parameters in the given encoding and decrypts the reply. The decrypted
        /// text, read in the same encoding, is Base64 that is decoded again and unzipped before
        /// loading. A non-Success code leaves userList empty.
        /// </summary>
        private ReturnCodes DoGetSupportedUsersForUser(UserSimpleInputParams inputParams, UserManagementServices userManagementService, out UserDataMgtList userList, Encoding encoding)
        {
            userList = new UserDataMgtList();

            // Output variables
            string supportedUsers = "";

            var aesDataEncrypt = new Symmetric(Symmetric.Provider.Rijndael, true);
            var data = new Data(m_User.SessionCookie.EncryptionKey);
            string base64 = aesDataEncrypt.Encrypt(new Data(inputParams.GetSerialization(), encoding), data).Base64;

            // validate response
            var returnCode = userManagementService.GetSupportedUsersForUserVersioned(base64, out supportedUsers);
            if (returnCode == sUserManagementServices.ReturnCodes.Success)
            {
                byte[] encodedBase64 = Convert.FromBase64String(supportedUsers);
                // The decrypted bytes are read as text in the request's encoding, and that text is
                // itself Base64 around zipped data.
                string decryptedSupportedUsers = Zip.UnZipData(Convert.FromBase64String(aesDataEncrypt.Decrypt(new Data(encodedBase64), data).GetText(encoding)));
                userList.LoadSerialization(decryptedSupportedUsers);
            }
            return (ReturnCodes)returnCode;
        }

        public void SaveSupportedUsersForUser(System.Collections.Generic.List<Guid> supportedUsers, Guid userID)
        {
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // Below version 2, the method returns without sending anything.
                if (serviceVersion < 2)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return;
                }

                // The GUID list is serialized by BaseSerializationHelper, zipped and
                // Base64-encoded, then sent with the owning user ID.
                string serializedSupportedUsers = Convert.ToBase64String(Zip.ZipData(BaseSerializationHelper.GetSerialization(supportedUsers)));

                userManagementService.SaveSupportedUsersForUser(serializedSupportedUsers, userID);
            }
        }

        public int GetEULAAcceptedVersion(Guid userID)
        {
            int acceptedVersion = 0;

            // acceptedVersion is 0 unless the service writes a value. One login retry follows an
            // UnexpectedError from the worker.
            if (this.DoGetEULAAcceptedVersion(userID, out acceptedVersion) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                    this.DoGetEULAAcceptedVersion(userID, out acceptedVersion);
            }
            return acceptedVersion;
        }

        private ReturnCodes DoGetEULAAcceptedVersion(Guid userID, out int acceptedVersion )
        {
            acceptedVersion = 0;
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {               
                // The service call's own result is not captured. The returned code is the one
                // GetUserManagementService left, so the caller retries only when that code is
                // UnexpectedError.
                userManagementService.GetEULAAcceptedVersion(userID, out acceptedVersion);
            }

            return returnCode;
        }

        public void UpdateEULAVersion(Guid userID, int acceptedVersion)
        {
            // Sends the accepted version, retrying once after login when the worker returns
            // UnexpectedError.
            if (this.DoUpdateEULAVersion(userID, acceptedVersion) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                    this.DoUpdateEULAVersion(userID, acceptedVersion);
            }
        }

        private ReturnCodes DoUpdateEULAVersion(Guid userID, int acceptedVersion)
        {
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                // As in DoGetEULAAcceptedVersion, the code returned comes from
                // GetUserManagementService, not from this call.
                userManagementService.UpdateEULAVersion(userID, acceptedVersion);
            }

            return returnCode;
        }

        public QuotePrintHeaderList GetQuotePrintHeaders(System.Guid UserID, bool IncludeAssignedHeader)
        {
            QuotePrintHeaderList Headers = new QuotePrintHeaderList();
            // Headers starts empty and is replaced by the worker's out list, which is empty unless
            // data arrives.
            if (this.DoGetQuotePrintHeaders(UserID, IncludeAssignedHeader, out Headers) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                    DoGetQuotePrintHeaders(UserID, IncludeAssignedHeader, out Headers);
            }
            return Headers;
        }

        private ReturnCodes DoGetQuotePrintHeaders(System.Guid UserID, bool IncludeAssignedHeader, out QuotePrintHeaderList Headers)
        {
            Headers = new QuotePrintHeaderList();
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                string sHeader;
                // Below version 2 the worker returns NotImplemented; since that is not
                // UnexpectedError, the wrapper does not retry.
                if(serviceVersion<2)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return returnCode;
                }

                userManagementService.GetQuotePrintHeaders(UserID, IncludeAssignedHeader, out sHeader);
                // A null or empty reply leaves Headers empty; otherwise it is Base64-decoded and
                // unzipped before loading.
                if (!String.IsNullOrEmpty(sHeader))
                {
                    Headers.LoadSerialization(Zip.UnZipData(Convert.FromBase64String(sHeader)));
                }
            }
            return returnCode;
        }

        public void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders)
        {
            // A null or empty list returns before any server lookup.
            if (QuotePrintHeaders == null || QuotePrintHeaders.Count == 0)
                return;
            if (this.DoSaveQuotePrintHeaders(QuotePrintHeaders) == ReturnCodes.UnexpectedError)
            {
                if (this.LoginUser() == ReturnCodes.Success)
                    this.DoSaveQuotePrintHeaders(QuotePrintHeaders);
            }
        }

        private ReturnCodes DoSaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders)
        {
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 2)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return returnCode;
                }

                // The whole header list is serialized, zipped and Base64-encoded into a single
                // save call.
                string sHeaders = Convert.ToBase64String(Zip.ZipData(QuotePrintHeaders.GetSerialization()));
                userManagementService.SaveQuotePrintHeaders(sHeaders);
            }
            return returnCode;
        }

        public bool IsQuotePrintHeaderExist(string HeaderName)
        {
            bool Exist = false;
            // DoIsQuotePrintHeaderExist has its own retry, so retries nest. If every attempt
            // reports UnexpectedError and every login succeeds, DoIsQuotePrintHeaderExistP runs
            // four times with three logins.
            if (DoIsQuotePrintHeaderExist(HeaderName, out Exist) == ReturnCodes.UnexpectedError)
            {
                if (LoginUser() == ReturnCodes.Success)
                    DoIsQuotePrintHeaderExist(HeaderName, out Exist);
            }

            return Exist;
        }

        public ReturnCodes DoIsQuotePrintHeaderExist(string HeaderName, out bool Exist)
        {
            // A public worker with its own single login retry around DoIsQuotePrintHeaderExistP;
            // its final code decides whether IsQuotePrintHeaderExist retries.
            ReturnCodes retCode = DoIsQuotePrintHeaderExistP(HeaderName, out Exist);
            if (retCode == ReturnCodes.UnexpectedError)
            {
                retCode = LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = DoIsQuotePrintHeaderExistP(HeaderName, out Exist);
                }
            }

            return retCode;
        }
        private ReturnCodes DoIsQuotePrintHeaderExistP(string HeaderName, out bool Exist)
        {
            Exist = false;
            ReturnCodes returnCode;
            UserManagementServices userManagementService;
            int? serviceVersion;
            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 2)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return returnCode;
                }
                // Exist is written by the service through the out parameter and stays false when
                // no server answers or the version is below 2.
                userManagementService.IsQuotePrintHeaderExist(HeaderName, out Exist);
            }
            return returnCode;
        }

        /// <summary>
        /// Requires version 4 or above; earlier versions return 0 without a call. The profile is
        /// sent as a plain serialization, and the new ID is read from the output only on Success.
        /// There is no login retry. For example, version 3 returns 0 and version 4 with Success
        /// returns the service's ID.
        /// </summary>
        public int AddPricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile)
        {
            int AddedProfileID = 0;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;
            string output = string.Empty;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 4)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return AddedProfileID;
                }
                
                var inputParams = new AddPricingProfileInputParams();
                inputParams.PricingProfile = pricingProfile;
                returnCode = (ReturnCodes)userManagementService.AddPricingProfile(inputParams.GetSerialization(), out output);

                if (returnCode == ReturnCodes.Success)
                {
                    var outputParams = new AddPricingProfileOutputParams();
                    outputParams.LoadSerialization(output);

                    AddedProfileID = outputParams.PricingProfileId;
                }
            }
            return AddedProfileID;
        }

        public bool UpdatePricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile)
        {
            // Returns false for versions below 4, when no server answers, or when the service
            // reports anything but Success; otherwise it returns the UpdateResult from the parsed
            // output.
            bool UpdateResult = false;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;
            var output = string.Empty;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 4)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return UpdateResult;
                }

                var inputParams = new UpdatePricingProfileInputParams();
                inputParams.PricingProfile = pricingProfile;
                returnCode = (ReturnCodes)userManagementService.UpdatePricingProfile(inputParams.GetSerialization(), out output);

                if (returnCode == ReturnCodes.Success)
                {
                    var outputParams = new UpdatePricingProfileOutputParams();
                    outputParams.LoadSerialization(output);

                    UpdateResult = outputParams.UpdateResult;
                }
            }

            return UpdateResult;
        }

        public bool DeletePricingProfile(int ProfileID)
        {
            // Sends the profile ID in serialized input parameters. The result is DeleteResult from
            // the output on Success, and false in every other case.
            bool DeleteResult = false;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;
            var output = string.Empty;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 4)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return DeleteResult;
                }

                var inputParams = new DeletePricingProfileInputParams();
                inputParams.PricingProfileId = ProfileID;
                returnCode = (ReturnCodes)userManagementService.DeletePricingProfile(inputParams.GetSerialization(), out output);

                if (returnCode == ReturnCodes.Success)
                {
                    var outputParams = new DeletePricingProfileOutputParams();
                    outputParams.LoadSerialization(output);

                    DeleteResult = outputParams.DeleteResult;
                }
            }

            return DeleteResult;
        }

        /// <summary>
        /// Returns null for versions below 4, for an unreachable server, or for a non-Success code;
        /// otherwise it returns the profiles parsed from the output, filtered by the activeOnly
        /// flag sent with the user ID.
        /// </summary>
        public ZALDETIA.CommonLibrary.Preferences.PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly)
        {
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;
            var output = string.Empty;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 4)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return null;
                }

                var inputParams = new GetUserPricingProfilesInputParams();
                inputParams.UserID = userID;
                inputParams.ActiveOnly = activeOnly;

                returnCode = (ReturnCodes)userManagementService.GetUserPricingProfiles(inputParams.GetSerialization(), out output);

                if (returnCode == ReturnCodes.Success)
                {
                    var outputParams = new GetUserPricingProfilesOutputParams();
                    outputParams.LoadSerialization(output);

                    return outputParams.PricingProfiles;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns null under the same conditions as GetUserPricingProfiles; otherwise it returns
        /// the single profile parsed from the output for the given ID.
        /// </summary>
        public ZALDETIA.CommonLibrary.Preferences.PricingProfile GetPricingProfile(int ProfileID)
        {
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;
            var output = string.Empty;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 4)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return null;
                }

                var inputParams = new GetPricingProfileInputParams();
                inputParams.PricingProfileId = ProfileID;

                returnCode = (ReturnCodes)userManagementService.GetPricingProfile(inputParams.GetSerialization(), out output);

                if (returnCode == ReturnCodes.Success)
                {
                    var outputParams = new GetPricingProfileOutputParams();
                    outputParams.LoadSerialization(output);

                    return outputParams.PricingProfile;
                }
            }

            return null;
        }

        /// <summary>
        /// Requires version 7 or above. Returns true only when the service reports Success, and
        /// false when no server answers.
        /// </summary>
        public bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault)
        {
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 7)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.SaveUserTwoStepCompany(userId, twoStepCompanyId, setDefault);
            }

            return returnCode == ReturnCodes.Success;
        }

        /// <summary>
        /// Gets the default two step company ID for a specific client and user
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="clientId"></param>
        /// <returns></returns>
        public Guid GetDefaultTwoStepCompanyID(Guid userId, Guid clientId)
        {
            // Guid.Empty is returned for versions below 7 or when no server answers. Otherwise the
            // value the service writes to the out parameter is returned, and returnCode is not
            // consulted.
            Guid defaultCompanyId = Guid.Empty;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 7)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return defaultCompanyId;
                }

                returnCode = (ReturnCodes)userManagementService.GetDefaultTwoStepCompanyID(userId, clientId, out defaultCompanyId);
            }

            return defaultCompanyId;
        }

        /// <summary>
        /// Checks to see if a user's email address is unique
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="userEmail"></param>
        /// <returns></returns>
        public bool UserEmailAddressIsUnique(Guid userId, string userEmail)
        {
            // Requires version 10 or above. isUnique comes from the service's out parameter and is
            // false in all early-exit cases.
            bool isUnique = false;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 10)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.UserEmailAddressIsUnique(userId, userEmail, out isUnique);
            }

            return isUnique;
        }

        /// <summary>
        /// Checks to see if a user's ERP ID is unique
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="userIntegrationId"></param>
        /// <returns></returns>
        public bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId)
        {
            // Same version gate and out-parameter pattern as UserEmailAddressIsUnique, applied to
            // the integration ID.
            bool isUnique = false;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 10)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.UserIntegrationIdIsUnique(userId, userIntegrationId, out isUnique);
            }

            return isUnique;
        }

        /// <summary>
        /// Gets the Two Step Companies assigned to the user
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="clientId"></param>
        /// <returns></returns>
        public UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null)
        {
            // Requires version 8 or above; earlier versions return the empty list. clientId may be
            // null and is passed through as it is. The output is loaded into the list without
            // first testing returnCode.
            UserToTwoStepCompanyList list = new UserToTwoStepCompanyList();
            string output = string.Empty;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 8)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return list;
                }

                returnCode = (ReturnCodes)userManagementService.GetTwoStepCompaniesForUser(userId, clientId, out output);

                list.LoadSerialization(output);
            }

            return list;
        }

        /// <summary>
        /// Removes the association between the user's two step company. If the caller
        /// specifies on to remove, the one set as the user's default will be removed instead.
        /// </summary>
        /// <param name="userId"></param>
        /// <param name="twoStepCompanyId"></param>
        /// <returns></returns>
        public bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId)
        {
            // Requires version 8 or above. Returns true only when the removal call reports
            // Success.
            bool succeeded = false;
            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 8)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.RemoveTwoStepCompanyForUser(userId, twoStepCompanyId);

                succeeded = returnCode == ReturnCodes.Success;
            }

            return succeeded;
        }

        /// <summary>
        /// Gets lock on Client's ID
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="UserID"></param>
        public bool GetClientLock(Guid ClientID, Guid UserID, out string LockedByUserName, out DateTime LockedTime)
        {
            // Requires version 9 or above. LockedByUserName starts empty and LockedTime starts at
            // DateTime.MinValue, so callers get those values whenever the service is not called.
            // Otherwise all three out values come from the service.
            bool bRetVal = false;

            LockedByUserName = String.Empty;
            LockedTime = DateTime.MinValue;

            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 9)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.GetClientLock(ClientID, UserID, out LockedByUserName, out LockedTime, out bRetVal);
            }

            return bRetVal;
        }

        /// <summary>
        /// Releases lock on Client's ID
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="UserID"></param>
        public bool ReleaseClientLock(Guid ClientID, Guid UserID)
        {
            // Version 9 or above is required; the boolean result is whatever the service writes to
            // its out parameter, and false otherwise.
            bool bRetVal = false;

            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 9)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.ReleaseClientLock(ClientID, UserID, out bRetVal);
            }

            return bRetVal;
        }

        /// <summary>
        /// Checks lock on Client's ID
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="UserID"></param>
        public bool CheckClientLock(Guid ClientID, Guid UserID)
        {
            // Same version gate and out-parameter pattern as ReleaseClientLock, used to check the
            // lock state without taking or releasing it.
            bool bRetVal = false;

            ReturnCodes returnCode = ReturnCodes.SystemError;
            UserManagementServices userManagementService;
            int? serviceVersion;

            if (this.GetUserManagementService(out userManagementService, out serviceVersion, out returnCode))
            {
                if (serviceVersion < 9)
                {
                    returnCode = ReturnCodes.NotImplemented;
                    return false;
                }

                returnCode = (ReturnCodes)userManagementService.CheckClientLock(ClientID, UserID, out bRetVal);
            }

            return bRetVal;
        }
    }
}
