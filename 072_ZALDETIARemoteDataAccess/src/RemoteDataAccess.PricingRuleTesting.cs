/*
 * Wraps remote service calls for several areas: accessory management, quote lock status, the
 * import queue, nomenclature test results, PK test groups and tests, and reason codes. Most public
 * methods call a private helper ending in P. The helper gets a service proxy through
 * GetQuoteService, or GetSecureServices for accessories. If the helper returns InvalidSessionID,
 * the public method calls LoginUser once and, on Success, runs the helper again. Reads get
 * compressed text, pass it through DecompressData and fill an object with LoadSerialization;
 * writes send GetSerialization output through CompressData along with the server version. List
 * reads fetch an array of package IDs, then fetch and join every package before one decompression.
 * A few entry points lock on the instance, most do not, and many PK test operations only throw
 * NotImplementedException.
 */
#region Using Directives

using System;
using System.IO;
using System.Xml;
using System.Collections;
using System.Collections.Generic;

using ZALDETIA.User;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess.sQuote;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using ZALDETIA.CommonLibrary.Preferences;
#endregion 

namespace ZALDETIA.RemoteDataAccess
{
    public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
        #region Accessory Management
        /// <summary>
        /// Public entry point. The lock covers the first attempt, the re-login and the retry, so
        /// other locked calls on this instance cannot run in between. The retry happens at most
        /// once. A second InvalidSessionID, or any other code, goes straight back to the caller.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillAccessoryManagement(ref List<ZALDETIA.CommonLibrary.AccessoryManagementInformation> oManagedAccessory)
        {
            lock (this)
            {
                // Only InvalidSessionID triggers a new login. FAILURE and every other code are
                // returned as they are.
                ReturnCodes rc = FillAccessoryManagementP(ref oManagedAccessory);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = FillAccessoryManagementP(ref oManagedAccessory);
                    }
                }

                return rc;
            }
        }

        /// <summary>
        /// Gets the accessory data through the secure service, decompresses it and parses it as
        /// XML. Each child of the root element becomes one entry appended to the caller's list.
        /// Entries already in the list are kept, so a reused list ends up holding old and new
        /// entries together. The code returned comes from GetSecureServices when no service is
        /// obtained, otherwise from GetAccessoryManagement.
        /// </summary>
        private ReturnCodes FillAccessoryManagementP(ref List<ZALDETIA.CommonLibrary.AccessoryManagementInformation> oManagedAccessory)
        {
            // A null list is replaced here, so the ref argument always comes back non-null, even
            // when the service cannot be reached or the call fails.
            if (oManagedAccessory == null)
            {
                oManagedAccessory = new List<ZALDETIA.CommonLibrary.AccessoryManagementInformation>();
            }
            XmlNode node;
            // Starts empty and is passed by ref. On success the service fills it with compressed
            // text, which is then decompressed in place.
            string Serialize = "";
            ZALDETIA.CommonLibrary.AccessoryManagementInformation oNewAccessory;
            ReturnCodes rc;
            SecureServices oSecureServices;
            int? iServerVersion;

            // If no service is obtained, rc already holds the code set by GetSecureServices and is
            // returned unchanged. The server version is fetched but not used in this method.
            if (GetSecureServices(out oSecureServices, out iServerVersion, out rc))
            {
                // This is the only call here that goes through GetSecureServices instead of
                // GetQuoteService. The retry in FillAccessoryManagement calls this helper again,
                // so a fresh service is requested after the login.
                rc = oSecureServices.GetAccessoryManagement(ref Serialize);
                if (rc == ReturnCodes.Success)
                {
                    Serialize = DecompressData(Serialize);

                    XmlDocument xd = new XmlDocument();
                    // LoadXml throws XmlException on malformed text and nothing catches it here.
                    // It reaches the caller of FillAccessoryManagement, and the lock statement
                    // releases the lock as the exception leaves it.
                    xd.LoadXml(Serialize);

                    // Every child node of the root counts as one accessory, whatever its element
                    // name. Example: a root holding three child elements appends three new
                    // entries, in document order.
                    foreach (XmlNode xnAccessory in xd.DocumentElement)
                    {
                        // A new object for each node. A field whose element is missing keeps the
                        // type's default value.
                        oNewAccessory = new ZALDETIA.CommonLibrary.AccessoryManagementInformation();

                        node = xnAccessory.SelectSingleNode("AccessoryManagementID");
                        if (node != null)
                        {
                            // Convert.ToInt32 throws FormatException for non-numeric text,
                            // including an empty element, and OverflowException for values outside
                            // the Int32 range. So a present but blank element fails rather than
                            // leaving the default.
                            oNewAccessory.AccessoryManagementID = Convert.ToInt32(node.InnerText);
                        }

                        node = xnAccessory.SelectSingleNode("Code");
                        if (node != null)
                        {
                            oNewAccessory.Code = node.InnerText;
                        }

                        node = xnAccessory.SelectSingleNode("Description");
                        if (node != null)
                        {
                            oNewAccessory.Description = node.InnerText;
                        }

                        node = xnAccessory.SelectSingleNode("Security");
                        if (node != null)
                        {
                            oNewAccessory.Security = node.InnerText;
                        }

                        node = xnAccessory.SelectSingleNode("Deleted");
                        if (node != null)
                        {
                            // Deleted is read as an integer, so the text must parse as a number;
                            // text such as true throws FormatException.
                            oNewAccessory.Deleted = Convert.ToInt32(node.InnerText);
                        }

                        node = xnAccessory.SelectSingleNode("OrderBy");
                        if (node != null)
                        {
                            oNewAccessory.OrderBy = Convert.ToInt32(node.InnerText);
                        }

                        node = xnAccessory.SelectSingleNode("LastUpdated");
                        if (node != null)
                        {
                            // Convert.ToDateTime parses with the current culture. The same text
                            // can give different dates, or throw, under different regional
                            // settings.
                            oNewAccessory.LastUpdated = Convert.ToDateTime(node.InnerText);
                        }

                        // The entry is added only after all its fields are read. If one element
                        // throws, the entries before it stay in the list and the failing one is
                        // not added.
                        oManagedAccessory.Add(oNewAccessory);
                    }
                }
            }

            return rc;
        }
        #endregion
        #region QuoteLocking
        /// <summary>
        /// The retry logic sits inline instead of in a P helper. After LoginUser it reuses the
        /// QuoteService instance obtained before the login rather than calling GetQuoteService
        /// again. LockedStatus holds whatever the service wrote; when no service is obtained, it
        /// keeps the caller's value.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes IsQuoteLocked(Guid QuoteID, ref int LockedStatus)
        {
            lock (this)
            {
                ReturnCodes returnCode;
                QuoteService oQuoteService;
                int? iServerVersion;

                // If GetQuoteService fails, its code is returned directly and no login or retry
                // takes place.
                if (GetQuoteService(out oQuoteService, out iServerVersion, out returnCode))
                {
                    returnCode = oQuoteService.IsQuoteLocked(QuoteID, ref LockedStatus);
                    if (returnCode == ReturnCodes.InvalidSessionID)// session has timed out, grab new session
                    {
                        returnCode = LoginUser();
                        if (returnCode == ReturnCodes.Success)
                        {
                            // A second InvalidSessionID from this call is returned as it is, with
                            // no further attempt.
                            returnCode = oQuoteService.IsQuoteLocked(QuoteID, ref LockedStatus);
                        }
                    }
                }
                return returnCode;
            }
        }
        #endregion
        #region ImportToolMethods
        /// <summary>
        /// This method adds information outside of the IMS to the Import Queue
        /// </summary>
        /// <param name="sIntegrationID">ID used by external systems as a reference</param>
        /// <param name="sReturnMessage">Messages returned from the operation</param>
        /// <returns>Returns information on whether the import Queue Session Active or Not: 0 = No 1 = Yes</returns>
        public int AddToImportQueue(string sIntegrationID, ref string sReturnMessage)
        {
            lock (this)
            {
                // 0 is returned when GetQuoteService fails, and that method's ReturnCodes value is
                // discarded. A failure to reach the service therefore looks the same as the
                // service answering 0. There is no re-login here: an expired session shows up only
                // through the service's own answer and sReturnMessage.
                int iReturnValue = 0;

                ReturnCodes returnCode;
                QuoteService oQuoteService;
                int? iServerVersion;

                if (GetQuoteService(out oQuoteService, out iServerVersion, out returnCode))
                {
                    iReturnValue = oQuoteService.AddToImportQueue(sIntegrationID, ref sReturnMessage);
                }

                return iReturnValue;
            }
        }
        /// <summary>
        /// This method imports the information into IMS that was added to the Import Queue
        /// </summary>
        /// <param name="lIMSerialization">LineItem Serialization</param>
        /// <param name="eImportLineType">Reserved for future use in case more than apparel imports need to be handled</param>
        /// <param name="sImportCriteria">Contains the criteria the server should use to import the information.</param>
        /// <param name="sReturnMessage">Messages returned from the operation</param>
        /// <returns>The return code of the import operation</returns>
        public WeltaRia.WebCommon.ReturnCodes ImportLineItem(ref string lIMSerialization, ImportLineTypes eImportLineType, string sImportCriteria, ref string sReturnMessage)
        {
            // Both ref strings carry into the retry. The second attempt sees whatever the first
            // attempt may have written into lIMSerialization and sReturnMessage.
            lock (this)
            {
                ReturnCodes rc = ImportLineItemP(ref lIMSerialization, eImportLineType, sImportCriteria, ref sReturnMessage);
                if (rc == ReturnCodes.InvalidSessionID)// invalid session,get new session
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = ImportLineItemP(ref lIMSerialization, eImportLineType, sImportCriteria, ref sReturnMessage);
                    }
                }

                return rc;
            }
        }
        /// <summary>
        /// A thin pass-through with no compression or decompression. The serialization goes to the
        /// service and comes back in whatever form the caller and server use.
        /// </summary>
        private ReturnCodes ImportLineItemP(ref string LIMSerialization, ImportLineTypes eImportLineType, string sImportCriteria, ref string sReturnMessage)
        {
            ReturnCodes returnCode;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out returnCode))
            {
                returnCode = oQuoteService.ImportLineItem(ref LIMSerialization, eImportLineType, sImportCriteria, ref sReturnMessage);
            }

            return returnCode;
        }
        #endregion
        #region PreliminaryPRicingMethods
        /// <summary>
        /// This method retrieves the nomenclature test result data for the specified setup id. 
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public NomenclaturePKTestResultData GetNomenclatureTestResultData(int id)
        {
            // Takes no lock, unlike FillAccessoryManagement. The return code is not passed out: on
            // any failure, or on a server older than version 3, the caller receives this empty
            // object.
            NomenclaturePKTestResultData nomenclaturedata = new NomenclaturePKTestResultData();

            ReturnCodes rc = GetNomenclatureTestResultDataP(id, ref nomenclaturedata);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetNomenclatureTestResultDataP(id, ref nomenclaturedata);
                }
            }

            return nomenclaturedata;
        }

        private ReturnCodes GetNomenclatureTestResultDataP(int id, ref NomenclaturePKTestResultData nomenclaturedata)
        {
            ReturnCodes returnCode;
            QuoteService oQuoteService;
            int? iServerVersion;
            string value = string.Empty;

            // The call is made only to a server reporting version 3 or later. With an older or
            // unknown version, the method returns the code from GetQuoteService (which can be
            // Success) and leaves the data empty.
            if (GetQuoteService(out oQuoteService, out iServerVersion, out returnCode) && 
                iServerVersion.HasValue && iServerVersion.Value >= 3)
            {
                returnCode = oQuoteService.GetNomenclatureTestResultData(id, out value);
                if (returnCode == ReturnCodes.Success)
                {
                    // The payload arrives compressed through an out parameter. It is decompressed,
                    // then loaded into the object passed in by ref, so the caller's instance is
                    // filled rather than replaced.
                    value = DecompressData(value);
                    nomenclaturedata.LoadSerialization(value);
                }
            }
            return returnCode;
        }
        #endregion
        #region PricingRuleTestMethods
        /// <summary>
        /// This method gets a package level hierarchy in the form of a Parent PKTestGroup list that contains the Child Nodes of Groups and Test Definitions.
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="BusSegID"></param>
        /// <param name="marketSegID"></param>
        /// <returns></returns>
        public PKTestGroupList GetAllPKTestGroups(Guid clientID, int BusSegID, string marketSegID)
        {
            // The return code is dropped after the retry. A failure yields this empty list, which
            // the caller cannot tell apart from a hierarchy with no groups.
            PKTestGroupList pkTestGroupList = new PKTestGroupList();

            ReturnCodes rc = GetAllPKTestGroupsP(clientID, BusSegID, marketSegID, ref pkTestGroupList);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllPKTestGroupsP(clientID, BusSegID, marketSegID, ref pkTestGroupList);
                }
            }

            return pkTestGroupList;
        }

        /// <summary>
        /// This method gets a package level hierarchy in the form of a Parent PKTestGroup list that contains the Child Nodes of Groups and Test Definitions.
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="busSegID"></param>
        /// <param name="marketSegID"></param>
        /// <param name="alList"></param>
        /// <returns></returns>
        private ReturnCodes GetAllPKTestGroupsP(Guid clientID, int busSegID, string marketSegID, ref PKTestGroupList alList)
        {
            string Serialization;
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;


            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                Guid[] quotePackageIDs = null;
                // Holds the raw bytes of every package. Together the packages form one compressed
                // stream, decompressed only after the last one arrives. Example: IDs [A, B] give
                // two base64 strings decoding to 100 and 40 bytes; these are appended into a
                // 140-byte buffer and passed to DecompressData once.
                System.IO.MemoryStream dataStream = new System.IO.MemoryStream();

                // note that the original serialization will return only a list of IDs.
                rc = oQuoteService.GetAllPKTestGroups(ref quotePackageIDs, oUser.UserID, oUser.MachineID, clientID, busSegID, marketSegID);
                // Success with a null or empty ID array leaves alList untouched and returns
                // Success.
                if (rc == ReturnCodes.Success && quotePackageIDs != null && quotePackageIDs.Length > 0)
                {
                    // The output parameter must always be set to something, even if it's empty.
                    string CompressedQuoteDataPackage = "";
                    // Stops at the first package call that does not return Success. That code is
                    // returned, and the bytes already written are dropped along with the stream.
                    for (int quoteindex = 0; quoteindex < quotePackageIDs.Length; quoteindex++)
                    {
                        // The output parameter must always be set to something, even if it's empty.
                        CompressedQuoteDataPackage = "";
                        // Each call sends the user and machine IDs from oUser, so oUser must be
                        // set before this runs. Guid.Empty is passed as the fourth argument on
                        // every call.
                        rc = oQuoteService.GetCompressedQuotePackage(quotePackageIDs[quoteindex], oUser.UserID, oUser.MachineID, Guid.Empty, ref CompressedQuoteDataPackage);
                        if (rc != ReturnCodes.Success)
                            break;
                        // FromBase64String throws FormatException for text that isn't valid
                        // base64. The exception is not caught here and reaches the public caller.
                        byte[] buffer = System.Convert.FromBase64String(CompressedQuoteDataPackage);
                        dataStream.Write(buffer, 0, buffer.Length);
                    }
                    // Server-side calls succeeded, so get the collection of bytes.
                    if (rc == ReturnCodes.Success)
                    {
                        // ToArray returns the whole buffer regardless of the stream's current
                        // position, so no rewind is needed after the writes.
                        byte[] imageData = dataStream.ToArray();
                        Serialization = DecompressData(imageData);
                        // alList is replaced with a new object rather than filled in place. The
                        // instance the caller passed in is left untouched, and the ref parameter
                        // now points to the new list.
                        alList = new PKTestGroupList();
                        alList.LoadSerialization(Serialization);
                    }
                }
            }

            return rc;
        }

        /// <summary>
        /// Provided for interface compatibility, but unused when executing with 
        /// a session approach.
        /// </summary>
        ///	<param name="clientID">Required pkTestGroup attribute.</param>
        ///	<param name="busSegID">Required pkTestGroup attribute.</param>
        ///	<param name="marketSegID">Required pkTestGroup attribute.</param>
        public PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID)
        {
            // The userID argument is ignored. The three-argument overload uses the user held in
            // oUser for the ID query and the package fetches.
            return this.GetAllPKTestGroups(clientID, busSegID, marketSegID);
        }

        public PKTestGroup GetPKTestGroup(string Name, Guid clientID)
        {
            // Looks a group up by name within one client. On failure the empty PKTestGroup created
            // here is returned, since the code does not leave this method.
            PKTestGroup pkTestGroup = new PKTestGroup();

            ReturnCodes rc = GetPKTestGroupP(Name, clientID, ref pkTestGroup);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetPKTestGroupP(Name, clientID, ref pkTestGroup);
                }
            }

            return pkTestGroup;
        }

        private ReturnCodes GetPKTestGroupP(string Name, Guid clientID, ref PKTestGroup pkTestGroup)
        {
            string Serialization = "";
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                // The serialized group comes back compressed. It is decompressed and loaded into
                // the caller's object in place, so the instance created by the public method is
                // the one returned.
                rc = oQuoteService.GetPKTestGroupByName(Name, clientID, ref Serialization);
                if (rc == ReturnCodes.Success)
                {
                    Serialization = DecompressData(Serialization);
                    pkTestGroup.LoadSerialization(Serialization);
                }
            }

            return rc;
        }

        public PKTestGroup GetPKTestGroup(int ID)
        {
            // Same pattern as the name lookup, keyed on the numeric group ID. A failed fetch
            // returns an empty PKTestGroup.
            PKTestGroup pkTestGroup = new PKTestGroup();

            ReturnCodes rc = GetPKTestGroupP(ID, ref pkTestGroup);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetPKTestGroupP(ID, ref pkTestGroup);
                }
            }

            return pkTestGroup;
        }

        private ReturnCodes GetPKTestGroupP(int ID, ref PKTestGroup pkTestGroup)
        {
            string Serialization = "";
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                // On any code other than Success, pkTestGroup is left as created and Serialization
                // is not decoded.
                rc = oQuoteService.GetPKTestGroup(ID, ref Serialization);
                if (rc == ReturnCodes.Success)
                {
                    Serialization = DecompressData(Serialization);
                    pkTestGroup.LoadSerialization(Serialization);
                }
            }
            return rc;
        }

        public bool PKGroupExists(int PKTestGroupID)
        {
            // false is both the "not found" answer and the result of any failure. The code is
            // dropped after the retry, so the two cases look alike to the caller.
            bool pkGroupExists = false;

            ReturnCodes returnCode = PKGroupExistsP(PKTestGroupID, ref pkGroupExists);
            if (returnCode == ReturnCodes.InvalidSessionID)
            {
                returnCode = LoginUser();
                if (returnCode == ReturnCodes.Success)
                {
                    returnCode = PKGroupExistsP(PKTestGroupID, ref pkGroupExists);
                }
            }

            return pkGroupExists;
        }

        private ReturnCodes PKGroupExistsP(int PKTestGroupID, ref bool pkGroupExists)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                // The service writes the answer through the ref bool. If the service is not
                // reached, the caller's false stays.
                rc = oQuoteService.PKGroupExists(PKTestGroupID, ref pkGroupExists);
            }

            return rc;
        }

        public bool PKGroupExists(string name, Guid clientID)
        {
            // Checks by name within a client. As with the ID overload, false covers both absence
            // and failure.
            bool pkGroupExists = false;

            ReturnCodes rc = PKGroupExistsP(name, clientID, ref pkGroupExists);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = PKGroupExistsP(name, clientID, ref pkGroupExists);
                }
            }

            return pkGroupExists;
        }

        private ReturnCodes PKGroupExistsP(string name, Guid clientID, ref bool pkGroupExists)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.PKGroupExistsByName(name, clientID, ref pkGroupExists);
            }

            return rc;
        }

        public bool PKTestExists(int PKTestID)
        {
            // false is returned when the test is absent, when no service is obtained, and when the
            // retry fails.
            bool pkTestExists = false;

            ReturnCodes rc = PKTestExistsP(PKTestID, ref pkTestExists);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = PKTestExistsP(PKTestID, ref pkTestExists);
                }
            }

            return pkTestExists;
        }

        private ReturnCodes PKTestExistsP(int PKTestID, ref bool pkTestExists)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.PKTestExists(PKTestID, ref pkTestExists);
            }

            return rc;
        }

        /// <summary>
        /// Retrieve a PKTest group's client ID.
        /// </summary>
        ///	<param name="PKTestGroupID">The key used to access information about this PKTest group.</param>
        /// <returns>The client ID for the PKTest group.</returns>
        public Guid GetClientIDFromPKGroup(int PKTestGroupID)
        {
            // Guid.Empty is the result when no service is obtained or the retry fails. The service
            // writes clientID by ref only when it is reached.
            Guid clientID = Guid.Empty;

            ReturnCodes rc = GetClientIDFromPKGroupP(PKTestGroupID, ref clientID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetClientIDFromPKGroupP(PKTestGroupID, ref clientID);
                }
            }

            return clientID;
        }

        private ReturnCodes GetClientIDFromPKGroupP(int pKTestGroupID, ref Guid clientID)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.GetClientIDFromPKGroup(pKTestGroupID, ref clientID);
            }

            return rc;
        }

        public bool PKTestExists(string Name, Guid clientID)
        {
            // This overload calls the service directly, with no P helper and no re-login. An
            // InvalidSessionID from PKTestExistsByName simply yields false, and the code is
            // discarded.
            bool pkTestExists = false;
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.PKTestExistsByName(Name, clientID, ref pkTestExists);
            }

            return pkTestExists;
        }

        public int AddPKTestGroup(PKTestGroup Group)
        {
            // 0 remains the result when GetQuoteService fails. Otherwise the value is whatever the
            // service returns through its ref parameter.
            int pkTestGroupID = 0;

            ReturnCodes rc = AddPKTestGroupP(Group, out pkTestGroupID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = AddPKTestGroupP(Group, out pkTestGroupID);
                }
            }

            return pkTestGroupID;
        }

        private ReturnCodes AddPKTestGroupP(PKTestGroup Group, out int pkTestGroupID)
        {
            pkTestGroupID = 0;

            string Serialization = "";
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                // The group is serialized, then compressed by CompressData. CompressData is given
                // the service type and the server version reported by GetQuoteService.
                Serialization = Group.GetSerialization();
                rc = oQuoteService.AddPKTestGroup(CompressData(Serialization, ServiceType.QuoteService, iServerVersion), ref pkTestGroupID);
            }

            return rc;
        }

        public void DeletePKTestGroup(int ID)
        {
            // The code from the last attempt stays inside this method. The caller gets no result
            // to confirm the delete.
            ReturnCodes rc = DeletePKTestGroupP(ID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = DeletePKTestGroupP(ID);
                }
            }
        }

        private ReturnCodes DeletePKTestGroupP(int id)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.DeletePKTestGroup(id);
            }

            return rc;
        }

        public PKTestList GetAllPKTestsLimitedInfo(int PKTestGroupID, bool includePriceMods)
        {
            // includePriceMods is forwarded only to the ID query. The package fetches that follow
            // are the same as for the full test list.
            PKTestList pkTestList = new PKTestList();

            ReturnCodes rc = GetAllPKTestsLimitedInfoP(PKTestGroupID, includePriceMods, ref pkTestList);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllPKTestsLimitedInfoP(PKTestGroupID, includePriceMods, ref pkTestList);
                }
            }

            return pkTestList;
        }

        /// <summary>
        /// Same two-stage fetch as GetAllPKTestGroupsP: first the IDs, then every compressed
        /// package appended into one buffer. The buffer is decompressed once and parsed into a new
        /// PKTestList.
        /// </summary>
        private ReturnCodes GetAllPKTestsLimitedInfoP(int PKTestGroupID, bool includePriceMods, ref PKTestList alList)
        {
            string Serialization;
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                Guid[] quotePackageIDs = null;
                System.IO.MemoryStream dataStream = new System.IO.MemoryStream();

                // note that the original serialization will return only a list of IDs.
                rc = oQuoteService.GetAllPKTestsLimitedInfo(ref quotePackageIDs, oUser.UserID, oUser.MachineID, PKTestGroupID, includePriceMods);
                // Success with a null or empty ID array leaves alList as the empty list the public
                // method created, and returns Success.
                if (rc == ReturnCodes.Success && quotePackageIDs != null && quotePackageIDs.Length > 0)
                {
                    // The output parameter must always be set to something, even if it's empty.
                    string CompressedQuoteDataPackage = "";
                    for (int quoteindex = 0; quoteindex < quotePackageIDs.Length; quoteindex++)
                    {
                        // The output parameter must always be set to something, even if it's empty.
                        CompressedQuoteDataPackage = "";
                        rc = oQuoteService.GetCompressedQuotePackage(quotePackageIDs[quoteindex], oUser.UserID, oUser.MachineID, Guid.Empty, ref CompressedQuoteDataPackage);
                        if (rc != ReturnCodes.Success)
                            break;
                        byte[] buffer = System.Convert.FromBase64String(CompressedQuoteDataPackage);
                        dataStream.Write(buffer, 0, buffer.Length);
                    }
                    // Server-side calls succeeded, so get the collection of bytes.
                    if (rc == ReturnCodes.Success)
                    {
                        byte[] imageData = dataStream.ToArray();
                        Serialization = DecompressData(imageData);
                        alList = new PKTestList();
                        // A new list replaces the ref argument, so the caller's original instance
                        // is not modified.
                        alList.LoadSerialization(Serialization);
                    }
                }
            }

            return rc;
        }

        public PKTestList GetAllPKTests(int ID)
        {
            PKTestList pkTestList = new PKTestList();

            ReturnCodes rc = GetAllPKTestsP(ID, ref pkTestList);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllPKTestsP(ID, ref pkTestList);
                }
            }

            return pkTestList;
        }

        /// <summary>
        /// Uses the same ID-then-packages sequence, with the query keyed on ID alone.
        /// </summary>
        private ReturnCodes GetAllPKTestsP(int ID, ref PKTestList alList)
        {
            string Serialization;
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                Guid[] quotePackageIDs = null;
                System.IO.MemoryStream dataStream = new System.IO.MemoryStream();

                // note that the original serialization will return only a list of IDs.
                rc = oQuoteService.GetAllPKTests(ref quotePackageIDs, oUser.UserID, oUser.MachineID, ID);
                if (rc == ReturnCodes.Success && quotePackageIDs != null && quotePackageIDs.Length > 0)
                {
                    // The output parameter must always be set to something, even if it's empty.
                    string CompressedQuoteDataPackage = "";
                    for (int quoteindex = 0; quoteindex < quotePackageIDs.Length; quoteindex++)
                    {
                        // The output parameter must always be set to something, even if it's empty.
                        CompressedQuoteDataPackage = "";
                        rc = oQuoteService.GetCompressedQuotePackage(quotePackageIDs[quoteindex], oUser.UserID, oUser.MachineID, Guid.Empty, ref CompressedQuoteDataPackage);
                        if (rc != ReturnCodes.Success)
                            break;
                        byte[] buffer = System.Convert.FromBase64String(CompressedQuoteDataPackage);
                        dataStream.Write(buffer, 0, buffer.Length);
                    }
                    // Server-side calls succeeded, so get the collection of bytes.
                    if (rc == ReturnCodes.Success)
                    {
                        byte[] imageData = dataStream.ToArray();
                        Serialization = DecompressData(imageData);
                        alList = new PKTestList();
                        // Loaded only when every package call succeeded. A partial download never
                        // reaches LoadSerialization.
                        alList.LoadSerialization(Serialization);
                    }
                }
            }

            return rc;
        }

        public PKTest GetPKTest(string Name, int GroupID)
        {
            // Looks a test up by name within a group. An empty PKTest is returned when the lookup
            // fails.
            PKTest pkTest = new PKTest();

            ReturnCodes rc = GetPKTestP(Name, GroupID, ref pkTest);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetPKTestP(Name, GroupID, ref pkTest);
                }
            }

            return pkTest;
        }

        private ReturnCodes GetPKTestP(string Name, int GroupID, ref PKTest pkTest)
        {
            string Serialization = "";
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.GetPKTestByName(Name, GroupID, ref Serialization);
                if (rc == ReturnCodes.Success)
                {
                    Serialization = DecompressData(Serialization);
                    // Decompressed text is loaded into the caller's instance in place.
                    pkTest.LoadSerialization(Serialization);
                }
            }

            return rc;
        }

        public PKTest GetPKTest(int ID)
        {
            // Same as the name lookup, keyed on the numeric test ID. An empty PKTest comes back on
            // failure.
            PKTest pkTest = new PKTest();

            ReturnCodes rc = GetPKTestP(ID, ref pkTest);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetPKTestP(ID, ref pkTest);
                }
            }

            return pkTest;
        }

        private ReturnCodes GetPKTestP(int ID, ref PKTest pkTest)
        {
            string Serialization = "";
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.GetPKTest(ID, ref Serialization);
                if (rc == ReturnCodes.Success)
                {
                    Serialization = DecompressData(Serialization);
                    pkTest.LoadSerialization(Serialization);
                }
            }

            return rc;
        }

        public void DeletePKTest(int ID)
        {
            // As with DeletePKTestGroup, the final code is not passed back to the caller.
            ReturnCodes rc = DeletePKTestP(ID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = DeletePKTestP(ID);
                }
            }
        }

        private ReturnCodes DeletePKTestP(int id)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.DeletePKTest(id);
            }

            return rc;
        }

        public void MovePKTest(int PKTestID, int GroupID)
        {
            // Asks the server to place the test PKTestID under GroupID. The last code stays local,
            // as in the delete methods.
            ReturnCodes rc = MovePKTestP(PKTestID, GroupID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = MovePKTestP(PKTestID, GroupID);
                }
            }
        }

        private ReturnCodes MovePKTestP(int PKTestID, int GroupID)
        {
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                rc = oQuoteService.MovePKTest(PKTestID, GroupID);
            }

            return rc;
        }

        public int AddPKTest(PKTest Test)
        {
            int iPKTestID = -1; // default value is -1

            // -1 remains if GetQuoteService fails, because AddPKTestP resets the value before
            // trying. On the retry path, the value from the second attempt is the one returned.
            ReturnCodes rc = AddPKTestP(Test, out iPKTestID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = AddPKTestP(Test, out iPKTestID);
                }
            }

            return iPKTestID;
        }

        /// <summary>
        /// The default differs from AddPKTestGroupP: -1 here, 0 there. A caller checking for
        /// failure must use the value that matches the method it called.
        /// </summary>
        private ReturnCodes AddPKTestP(PKTest Test, out int iPKTestID)
        {
            string Serialization = "";
            iPKTestID = -1;  // default value is -1
            ReturnCodes rc;
            QuoteService oQuoteService;
            int? iServerVersion;

            if (GetQuoteService(out oQuoteService, out iServerVersion, out rc))
            {
                Serialization = Test.GetSerialization();
                // The new test's ID comes back through an out parameter of the service call,
                // overwriting the -1 set above.
                rc = oQuoteService.AddPKTest(CompressData(Serialization, ServiceType.QuoteService, iServerVersion), out iPKTestID);
            }

            return rc;
        }

        public void AddEditPKTestGroupAttributes(int groupID, ZALDETIA.CommonLibrary.Preferences.clsPreferencesList attributes)
        {
            // Throws NotImplementedException on every call without reading its arguments. The same
            // holds for each method from here to the end of the region, each with its own message.
            throw new NotImplementedException("Sizing grid type PK test groups have not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SavePKTestSessionTestCases(int PKTestSessionID, int?[] PKTestCaseID)
        {
            throw new NotImplementedException("Saving PK Test Session data has not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SavePKTestSessionTestCases(ZALDETIA.CommonLibrary.SavePKTestSessionTestCaseInputParam inputParam)
        {
            throw new NotImplementedException("Saving PK Test Session data has not been implemented for external users. Log in as a manufacturer user.");
        }

        public int SavePKTestSessionInformation(PKTestRunSessionInformation session)
        {
            throw new NotImplementedException("Saving PK Test Data has not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SavePKTestResultInformation(ZALDETIA.CommonLibrary.PKTestCaseResultsList results)
        {
            throw new NotImplementedException("Saving PK Test Data has not been implemented for external users. Log in as a manufacturer user.");
        }

        public ZALDETIA.CommonLibrary.PKTestTemplate GetPKTestTemplate(int templateID)
        {
            throw new NotImplementedException("Getting PK Test Templates has not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SavePKTestTemplate(ZALDETIA.CommonLibrary.PKTestTemplate template)
        {
            throw new NotImplementedException("Saving PK Test Templates has not been implemented for external users. Log in as a manufacturer user.");
        }

        public ZALDETIA.CommonLibrary.PKTestTemplateList GetAllPKTestTemplates(ZALDETIA.CommonLibrary.PKAutomationTemplateTypeEnum type, bool limitedInfo)
        {
            throw new NotImplementedException("Getting PK Test Templates has not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SavePKTestTemplateActiveStatus(Dictionary<int, bool> yemplatesToUpdate)
        {
            throw new NotImplementedException("Saving PK Test Templates has not been implemented for external users. Log in as a manufacturer user.");
        }

        public bool PKTestTemplateNameUnique(string name, int id, ZALDETIA.CommonLibrary.PKAutomationTemplateTypeEnum type)
        {
            throw new NotImplementedException("Checking whether or not PK Test Template names are unique has not been implemented for external users. Log in as a manufacturer user.");
        }

        public void DeletePKTestTemplate(ZALDETIA.CommonLibrary.PKTestTemplate template)
        {
            throw new NotImplementedException("Deleting PK Test Templates has not been implemented for external users. Log in as a manufacturer user.");
        }

        public ZALDETIA.User.clsUserList GetLimitedUserInfoBySecurity(string security)
        {
            throw new NotImplementedException("Getting limited user information has not been implemented for external users. Log in as a manufacturer user.");
        }

        public ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetPKTestGroupAttributes(int groupID)
        {
            throw new NotImplementedException("Sizing grid type PK test groups have not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SavePKTestSessionClientResults(ZALDETIA.CommonLibrary.PKTestSessionClientResultList results)
        {
            throw new NotImplementedException("Saving PK test results has not been implemented for external users. Log in as a manufacturer user.");
        }

        public ZALDETIA.CommonLibrary.BaseLineDataList GetBaseLineSessionInfo()
        {
            throw new NotImplementedException("Baseline Session has not been implemented for external users. Log in as a manufacturer user.");
        }

        public Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs)
        {
            throw new NotImplementedException("GetTestCaseCount for Baseline Session has not been implemented for external users. Log in as a manufacturer user.");
        }

        public void SetBaseLineSessionInfo(int iSessionID, string[] sIDs)
        {
            throw new NotImplementedException("SetBaseLineSessionInfo for Baseline Session has not been implemented for external users. Log in as a manufacturer user.");
        }

        public bool TestSessionClientResultsHasData()
        {
            throw new NotImplementedException("TestSessionClientResultsHasData has not been implemented for external users. Log in as a manufacturer user.");
        }

        #endregion


        #region ReasonCodes
        /// <summary>
        /// Retrieve list of reason codes
        /// </summary>
        ///	<param name="rcl">The list of reason codes is returned here.</param>
        /// <returns>     
        /// Specifically:
        /// <br>FAILURE if validation fails/request is invalid.</br>
        /// <br>Success if search finds no results at all OR if data found and 
        /// all is well.</br>
        /// </returns>
        public ReturnCodes FillReasonCodes(ref ReasonCodeList rcl)
        {
            // Not locked. Otherwise it follows the usual pattern of one re-login and one retry on
            // InvalidSessionID.
            ReturnCodes rc = FillReasonCodesP(ref rcl);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                // A failed login code is returned in place of InvalidSessionID.
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    // The same rcl reference is passed again, so the retry works on whatever the
                    // first attempt left in it.
                    rc = FillReasonCodesP(ref rcl);
                }
            }
            return rc;
        }
        #endregion
    }
}
