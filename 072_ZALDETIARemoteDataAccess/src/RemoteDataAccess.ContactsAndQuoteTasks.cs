namespace ZALDETIA.RemoteDataAccess
{
    #region Using Directives

    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System;

    using System.IO;

    using ZALDETIA.CommonLibrary.NameValue;

    using ZALDETIA.Versioning;

    using ZALDETIA.RemoteDataAccess.sQuote;
    using ZALDETIA.RemoteDataAccess.sParadigmPlus;

    using ZALDETIA.IDataAccess;
    using System.Data;
    using System.Collections.Generic;

    using ResourceSchedulingClassLibrary;

    #endregion

    public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
    {
        #region Contact Record Management
        /// <summary>
        /// Convenience overload that asks for every match in one call. Page and page size are
        /// passed as 0, with no ordering and ascending set to true. maxPage starts at 1 and is
        /// discarded after the call.
        /// </summary>
        private ReturnCodes PerformContactSearchP(ZALDETIA.CommonLibrary.NameValue.SqlSearchList search, out ZALDETIA.CommonLibrary.ClientsStructSearchResultList results)
        {
            int defaultMaxPage = 1;
            return PerformContactSearchP(search, 0, 0, null, true, ref defaultMaxPage, out results);
        }
        /// <summary>
        /// Searches contacts on the quote service, then fetches one package per returned ID. The
        /// packages are joined into a single stream and decompressed once. maxPage is passed by
        /// ref, so the service can report the page count back to the caller.
        /// </summary>
        private ReturnCodes PerformContactSearchP(ZALDETIA.CommonLibrary.NameValue.SqlSearchList search, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage, out ZALDETIA.CommonLibrary.ClientsStructSearchResultList results)
        {
            // results is assigned up front, so the caller gets an empty list on every failure path
            // rather than null.
            results = new ZALDETIA.CommonLibrary.ClientsStructSearchResultList();
            string cleanXml;
            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            // When no compatible quote service is found, result already holds the reason from
            // GetQuoteService and is returned unchanged.
            if (GetQuoteService(out query, out quoteProviderVersion, out result))
            {
                Guid[] ids = null;
                MemoryStream stream = new MemoryStream();
                // The search criteria are compressed according to the provider version that
                // GetQuoteService reported, so the payload format matches the server that was
                // picked.
                result = query.PerformContactSearch2(CompressData(search.GetSerialization(), ServiceType.QuoteService, quoteProviderVersion), oUser.UserID, oUser.MachineID, currentPage, contactsPerPage, orderBy, ascending, ref maxPage, out ids);

                // A successful search with no IDs, or with null IDs, leaves results empty and
                // still returns Success.
                if (result == ReturnCodes.Success && ids != null && ids.Length > 0)
                {
                    String quote = "";
                    // Each package is Base64 text. Its decoded bytes are appended in ID order,
                    // because the chunks are decompressed together afterwards as one buffer.
                    for (int i = 0; i < ids.Length; i++)
                    {
                        // quote is reset before each call because it is passed by ref. Otherwise a
                        // call that leaves it untouched would hand back the previous package
                        // again.
                        quote = "";
                        result = query.GetCompressedQuotePackage(ids[i], oUser.UserID, oUser.MachineID, System.Guid.Empty, ref quote);

                        // The first failed fetch stops the loop. Nothing is loaded in that case,
                        // and the caller receives that failing code.
                        if (result != ReturnCodes.Success)
                            break;

                        Byte[] tempBytes = Convert.FromBase64String(quote);
                        // Save it off to our stream
                        stream.Write(tempBytes, 0, tempBytes.Length);

                    }

                    // Decompression runs only after every package has arrived. A partial stream is
                    // never parsed.
                    if (result == ReturnCodes.Success)
                    {
                        // Decompress it
                        Byte[] fullByteStream = stream.ToArray();
                        // The concatenated bytes are decompressed as a single block. For example,
                        // three packages of 100, 200 and 50 bytes form one buffer of 350 bytes.
                        cleanXml = this.DecompressData(fullByteStream);
                        results.LoadSerialization(cleanXml);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Using the contact ID, get a contact passed from the server as an XML serialization.
        /// </summary>
        public ReturnCodes GetContact(Guid contactID, out ClientsStruct contact)
        {
            // Every public method below follows the same pattern. It tries once, and on
            // InvalidSessionID it logs in once and retries a single time. A failed login returns the
            // login's code instead of InvalidSessionID.
            ReturnCodes result = GetContactP(contactID, out contact);
            if (result == ReturnCodes.InvalidSessionID)
            {
                result = LoginUser();
                if (result == ReturnCodes.Success)
                {
                    result = GetContactP(contactID, out contact);
                }
            }
            return result;
        }

        /// <summary>
        /// contact is always assigned. When the call fails or the payload is empty, the caller gets
        /// a default ClientsStruct.
        /// </summary>
        private ReturnCodes GetContactP(Guid contactID, out ClientsStruct contact)
        {
            contact = new ClientsStruct();
            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            if (GetQuoteService(out query, out quoteProviderVersion, out result))
            {
                String o = String.Empty;
                result = query.GetContact(contactID, out o);

                // An empty or null payload still returns the service's code, which can be Success,
                // with no data loaded.
                if (result == ReturnCodes.Success && (o != null) && (o.Length > 0))
                    contact.LoadSerialization(DecompressData(o));
            }
            return result;
        }

        /// <summary>
        /// Given a User ID and ClientsStruct, add it to the database.
        /// </summary>
        public ReturnCodes AddContact(ClientsStruct oCD, Guid userID)
        {
            ReturnCodes result = AddContactP(oCD, userID);
            if (result == ReturnCodes.InvalidSessionID)
            {
                result = LoginUser();
                if (result == ReturnCodes.Success)
                {
                    result = AddContactP(oCD, userID);
                }
            }
            return result;
        }

        private ReturnCodes AddContactP(ClientsStruct oCD, Guid userID)
        {
            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            if (GetQuoteService(out query, out quoteProviderVersion, out result))
            {
                // The contact is compressed for the negotiated quote provider version. userID is
                // the passed argument here, not the logged-in user.
                result = query.AddContact(CompressData(oCD.GetSerialization(), ServiceType.QuoteService, quoteProviderVersion), userID);
            }
            return result;
        }

        /// <summary>
        /// Given a Contact ID, mark it for deletion.
        /// </summary>
        public ReturnCodes DeleteContact(Guid contactID)
        {
            ReturnCodes result = DeleteContactP(contactID);
            if (result == ReturnCodes.InvalidSessionID)
            {
                result = LoginUser();
                if (result == ReturnCodes.Success)
                {
                    result = DeleteContactP(contactID);
                }
            }
            return result;
        }

        private ReturnCodes DeleteContactP(Guid contactID)
        {
            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            if (GetQuoteService(out query, out quoteProviderVersion, out result))
            {
                // Only the logged-in user's ID is sent along with the contact ID. No machine ID is
                // passed on this call.
                result = query.DeleteContact(contactID, oUser.UserID);
            }
            return result;
        }

        /// <summary>
        /// Get the last updated date for a specified contact.
        /// </summary>
        public ReturnCodes GetContactLastUpdated(Guid contactID, out DateTime lastUpdated)
        {
            ReturnCodes result = GetContactLastUpdatedP(contactID, out lastUpdated);
            if (result == ReturnCodes.InvalidSessionID)
            {
                result = LoginUser();
                if (result == ReturnCodes.Success)
                {
                    result = GetContactLastUpdatedP(contactID, out lastUpdated);
                }
            }
            return result;
        }

        private ReturnCodes GetContactLastUpdatedP(Guid contactID, out DateTime lastUpdated)
        {
            // lastUpdated stays at DateTime.MinValue when no compatible service is found.
            lastUpdated = DateTime.MinValue;
            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            if (GetQuoteService(out query, out quoteProviderVersion, out result))
            {
                result = query.GetContactLastUpdated(contactID, out lastUpdated);
            }
            return result;
        }
        #endregion

        #region Security Management
        /// <summary>
        /// The flags and the vendor decide which categories the server reports. The result arrives
        /// as a bit set.
        /// </summary>
        public ReturnCodes GetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, PKVendor vendor, out LoginSynchronizationCategories CategoriesToSynchronize)
        {
            ReturnCodes result = GetLoginSynchronizationCategoriesP(IsExternalUser, IsClientSync, IsOnlyClientSync, vendor, out CategoriesToSynchronize);
            if (result == ReturnCodes.InvalidSessionID)
            {
                result = LoginUser();
                if (result == ReturnCodes.Success)
                {
                    result = GetLoginSynchronizationCategoriesP(IsExternalUser, IsClientSync, IsOnlyClientSync, vendor, out CategoriesToSynchronize);
                }
            }
            return result;
        }

        private ReturnCodes GetLoginSynchronizationCategoriesP(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, PKVendor vendor, out LoginSynchronizationCategories CategoriesToSynchronize)
        {
            // None is returned unless the secure service is reached.
            CategoriesToSynchronize = LoginSynchronizationCategories.None;
            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices query;
            long lCategories;
            int? SecureProviderVersion;

            if (GetSecureServices(out query, out SecureProviderVersion, out result))
            {
                // If vendor reference is null, pass 0 for vendor ID
                int iVendorId = (vendor == null ? 0 : vendor.ID);

                result = query.GetLoginSynchronizationCategories2(IsExternalUser, IsClientSync, IsOnlyClientSync, iVendorId, out lCategories);
                // The long from the service is cast straight to the flags enum. This assumes both
                // sides use the same bit values for each category.
                CategoriesToSynchronize = (LoginSynchronizationCategories)lCategories;
            }
            return result;
        }

        /// <summary>
        /// Returns the margin percentage and amount limits as min/max pairs.
        /// </summary>
        public ReturnCodes GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
        {
            ReturnCodes result = GetSystemMarginSettingsP(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);
            if (result == ReturnCodes.InvalidSessionID)
            {
                result = LoginUser();
                if (result == ReturnCodes.Success)
                {
                    result = GetSystemMarginSettingsP(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);
                }
            }
            return result;
        }

        private ReturnCodes GetSystemMarginSettingsP(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
        {
            // Until the service answers, the limits are wide open, running from MinValue to
            // MaxValue. A caller that ignores a failed code therefore sees no limit at all.
            dMinPct = Double.MinValue;
            dMaxPct = Double.MaxValue;
            dMinAmt = Double.MinValue;
            dMaxAmt = Double.MaxValue;

            ReturnCodes result;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices query;
            int? SecureProviderVersion;

            if (GetSecureServices(out query, out SecureProviderVersion, out result))
            {
                result = query.GetSystemMarginSettings(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);
            }
            return result;
        }
        #endregion

        #region FENMERO

        #region Set Quote Status - FENMERO
        public ReturnCodes SetQuoteStatus(Guid gQuote, Quotation.QuoteStatus eStatus)
        {
            // First attempt to call SetQuoteStatus. If the caller has an invalid session, log in and 
            // retry.
            ReturnCodes retCode = this.SetQuoteStatusP(gQuote, eStatus);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();

                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.SetQuoteStatusP(gQuote, eStatus);
                }
            }

            return retCode;
        }

        private ReturnCodes SetQuoteStatusP(Guid gQuote, Quotation.QuoteStatus eStatus)
        {
            ReturnCodes retCode;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService oQuery;
            int? quoteProviderVersion;

            if (GetQuoteService(out oQuery, out quoteProviderVersion, out retCode))
            {
                retCode = oQuery.SetQuoteStatus(gQuote, eStatus);
            }
            return retCode;
        }
        #endregion

        #region RestoreArchivedQuotes
        /// <summary>
        /// quoteInfoList is passed by ref and only appended to, so a caller that passes null must
        /// not rely on it being created here. On retry, any items added by the first attempt remain
        /// in the list.
        /// </summary>
        public ReturnCodes AddToRestoreQuoteQueue(List<Guid> quoteIDs, Guid userID, Guid machineID, ref QuoteInfoList quoteInfoList, ref string errorMessage)
        {
            // First attempt our call. If the caller has an invalid session, log in and 
            // retry.
            ReturnCodes returnCode = this.AddToRestoreQuoteQueueP(quoteIDs, userID, machineID, ref quoteInfoList, ref errorMessage);
            if (returnCode == ReturnCodes.InvalidSessionID)
            {
                returnCode = this.LoginUser();

                if (returnCode == ReturnCodes.Success)
                {
                    returnCode = this.AddToRestoreQuoteQueueP(quoteIDs, userID, machineID, ref quoteInfoList, ref errorMessage);
                }
            }

            return returnCode;
        }

        private ReturnCodes AddToRestoreQuoteQueueP(List<Guid> quoteIDs, Guid userID, Guid machineID, ref QuoteInfoList quoteInfoList, ref string errorMessage)
        {
            ReturnCodes returnCode;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            if (GetQuoteService(out query, out quoteProviderVersion, out returnCode))
            {
                // Process the specified quotes
                ZALDETIA.IDataAccess.QuoteInfo[] quoteInfoArray = new ZALDETIA.IDataAccess.QuoteInfo[0];
                returnCode = query.AddToRestoreQuoteQueue(quoteIDs.ToArray(), userID, machineID, ref quoteInfoArray, ref errorMessage);

                // Convert to a list of our own QuoteInfo objects (to eliminate dependencies on the service object) and then return to the caller
                foreach (ZALDETIA.IDataAccess.QuoteInfo quoteInfoItem in quoteInfoArray)
                {
                    ZALDETIA.IDataAccess.QuoteInfo quoteInfo = new ZALDETIA.IDataAccess.QuoteInfo();
                    quoteInfo.QuoteID = quoteInfoItem.QuoteID;
                    quoteInfo.QuoteNumber = quoteInfoItem.QuoteNumber;
                    quoteInfoList.Add(quoteInfo);
                }
            }

            return returnCode;
        }
        #endregion
        #region Get Archived Quote Number
        public ReturnCodes GetArchivedQuoteNumber(Guid quoteID, ref string quoteNumber, ref string errorMessage)
        {
            // First attempt to get archived quote number, if the caller has an invalid session, log in and 
            // retry.
            ReturnCodes returnCode = this.GetArchivedQuoteNumberP(quoteID, ref quoteNumber, ref errorMessage);
            if (returnCode == ReturnCodes.InvalidSessionID)
            {
                returnCode = this.LoginUser();

                if (returnCode == ReturnCodes.Success)
                {
                    returnCode = this.GetArchivedQuoteNumberP(quoteID, ref quoteNumber, ref errorMessage);
                }
            }

            return returnCode;
        }

        private ReturnCodes GetArchivedQuoteNumberP(Guid quoteID, ref string quoteNumber, ref string errorMessage)
        {
            ReturnCodes returnCode;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService query;
            int? quoteProviderVersion;

            if (GetQuoteService(out query, out quoteProviderVersion, out returnCode))
            {
                returnCode = query.GetArchivedQuoteNumber(quoteID, ref quoteNumber, ref errorMessage);
            }
            return returnCode;
        }
        #endregion

        #region SaveLineLevelInstallationCharges - FENMERO
        public ReturnCodes SaveLineLevelInstallationCharges(Guid lineItemID, ChargeList installationCharges, bool updateLIMHashCode, Guid lineItemMasterID, string hashCode, Guid quoteID)
        {
            // First attempt to save our data. If the caller has an invalid session, log in and 
            // retry.
            ReturnCodes retCode = this.SaveLineLevelInstallationChargesP(lineItemID, installationCharges, updateLIMHashCode, 
                lineItemMasterID, hashCode, quoteID);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();

                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.SaveLineLevelInstallationChargesP(lineItemID, installationCharges, updateLIMHashCode,
                        lineItemMasterID, hashCode, quoteID);
                }
            }

            return retCode;

        }

        private ReturnCodes SaveLineLevelInstallationChargesP(Guid LineItemID, ChargeList InstallationCharges, bool UpdateLIMHashCode, Guid LineItemMasterID, string HashCode, Guid QuoteID)
        {
            // This initial value is overwritten by GetQuoteService's out parameter before it is
            // ever read.
            ReturnCodes ReturnCode = ReturnCodes.SystemError;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService QueryService;
            int? QuoteProviderVersion;

            if (GetQuoteService(out QueryService, out QuoteProviderVersion, out ReturnCode))
            {
                string sLineItems = InstallationCharges.GetSerialization();
                sLineItems = CompressData(sLineItems, ServiceType.QuoteService, QuoteProviderVersion);
                ReturnCode = QueryService.SaveLineLevelInstallationCharges(LineItemID, sLineItems, UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID);

                // Dirty flags are cleared only after the server confirms the save. A failed save
                // keeps the charges marked for another attempt.
                if (ReturnCode == ReturnCodes.Success)
                {
                    InstallationCharges.RemoveDirtyFlags();
                }
            }

            return ReturnCode;
        }
        #endregion

        #endregion

        #region Secure Service

        #region GetLocalizations - FENMERO
        /// <summary>
        /// Both GetLocalizations overloads hold a lock on this instance across the whole call,
        /// including the re-login and retry.
        /// </summary>
        public ReturnCodes GetLocalizations(ref List<int> alAvailableLanguages)
        {
            lock (this)
            {
                // First attempt to contact service. If the caller has an invalid session, log in and 
                // retry.
                ReturnCodes retCode = this.GetLocalizationsP(ref alAvailableLanguages);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();

                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = this.GetLocalizationsP(ref alAvailableLanguages);
                    }
                }

                return retCode;
            }
        }

        public ReturnCodes GetLocalizations(out FENMEROCultureList alAvailableLanguages)
        {
            lock (this)
            {
                // First attempt to contact service. If the caller has an invalid session, log in and 
                // retry.
                ReturnCodes retCode = this.GetLocalizationsP(out alAvailableLanguages);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();

                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = this.GetLocalizationsP(out alAvailableLanguages);
                    }
                }

                return retCode;
            }
        }

        /// <summary>
        /// alAvailableLanguages is replaced only on success. On any failure the caller's list is
        /// left as it was.
        /// </summary>
        private ReturnCodes GetLocalizationsP(ref List<int> alAvailableLanguages)
        {
            ReturnCodes ReturnCode = ReturnCodes.SystemError;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SecureQuery;
            string serializedData = string.Empty;

            int? SecureProviderVersion;

            if (GetSecureServices(out SecureQuery, out SecureProviderVersion, out ReturnCode))
            {
                ReturnCode = SecureQuery.GetLocalizations(out serializedData);

                if (ReturnCode == ReturnCodes.Success)
                {
                    // This payload is parsed without decompression, unlike the FENMEROCultureList
                    // overload that follows.
                    alAvailableLanguages = BaseSerializationHelper.LoadListIntSerialization(serializedData);
                }
            }

            return ReturnCode;
        }

        private ReturnCodes GetLocalizationsP(out FENMEROCultureList alAvailableLanguages)
        {
            ReturnCodes ReturnCode = ReturnCodes.SystemError;
            // A new empty list is assigned first, so callers always get a non-null FENMEROCultureList
            // even on failure.
            alAvailableLanguages = new FENMEROCultureList();
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SecureQuery;
            string serializedData = string.Empty;

            int? SecureProviderVersion;

            if (GetSecureServices(out SecureQuery, out SecureProviderVersion, out ReturnCode))
            {
                ReturnCode = SecureQuery.GetAllLocalizations(out serializedData);

                if (ReturnCode == ReturnCodes.Success)
                {
                    alAvailableLanguages.LoadSerialization(DecompressData(serializedData));
                }
            }

            return ReturnCode;
        }
        #endregion

        #region GetQuoteTaskSearchResults
        /// <summary>
        /// Returns null if the search fails, or if re-login fails. Error codes other than
        /// InvalidSessionID are not surfaced, so callers only ever see null.
        /// </summary>
        public System.Data.DataTable GetQuoteTaskSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters)
        {
            lock (this)
            {
                System.Data.DataTable searchResults = null;
                // First attempt to contact service. If the caller has an invalid session, log in and 
                // retry.
                if (GetQuoteTaskSearchResultsP(SearchParameters, ref searchResults) == ReturnCodes.InvalidSessionID)
                {
                    if (LoginUser() == ReturnCodes.Success)
                        GetQuoteTaskSearchResultsP(SearchParameters, ref searchResults);
                }

                return searchResults;
            }
        }

        private ReturnCodes GetQuoteTaskSearchResultsP(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters, ref System.Data.DataTable searchResults)
        {
            ReturnCodes resultCode = ReturnCodes.SystemError;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SecureQuery;
            string serializedData = String.Empty;

            int? SecureProviderVersion;

            if (GetSecureServices(out SecureQuery, out SecureProviderVersion, out resultCode))
            {
                // The filter is sent as a plain serialization without compression, while the reply
                // is compressed.
                resultCode = SecureQuery.GetQuoteTaskSearchResults(SearchParameters.GetSerialization(), ref serializedData);

                if (resultCode == ReturnCodes.Success)
                {
                    serializedData = DecompressData(serializedData);
                    searchResults = new System.Data.DataTable();
                    // The decompressed XML is written into a memory stream and rewound, so that
                    // DataTable.ReadXml can read it from the start.
                    System.IO.MemoryStream memStream = new System.IO.MemoryStream();
                    System.IO.StreamWriter streamWriter = new System.IO.StreamWriter(memStream);
                    streamWriter.Write(serializedData);
                    streamWriter.Flush();

                    try
                    {
                        memStream.Position = 0;
                        searchResults.ReadXml(memStream);
                        // AcceptChanges marks the loaded rows as unchanged, so they do not show up
                        // as pending additions.
                        searchResults.AcceptChanges();
                    }
                    finally
                    {
                        memStream.Close();
                    }
                }
            }
            return resultCode;
        }
        #endregion

        #region GetQuoteTaskDispatchSearchResults
        /// <summary>
        /// Returns null on failure. Like the search above, it hides the specific return code.
        /// </summary>
        public DataTable GetClientsForScheduledQuoteTasks()
        {
            lock (this)
            {
                System.Data.DataTable oClients = null;
                // First attempt to contact service. If the caller has an invalid session, log in and 
                // retry.
                if (GetClientsForScheduledQuoteTasksP(ref oClients) == ReturnCodes.InvalidSessionID)
                {
                    if (LoginUser() == ReturnCodes.Success)
                        GetClientsForScheduledQuoteTasksP(ref oClients);
                }

                return oClients;
            }
        }

        private ReturnCodes GetClientsForScheduledQuoteTasksP(ref System.Data.DataTable oClients)
        {
            ReturnCodes ReturnCode = ReturnCodes.SystemError;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SecureQuery;
            string serializedData = string.Empty;

            int? SecureProviderVersion;

            if (GetSecureServices(out SecureQuery, out SecureProviderVersion, out ReturnCode))
            {
                ReturnCode = SecureQuery.GetClientsForScheduledQuoteTasks(ref serializedData);

                if (ReturnCode == ReturnCodes.Success)
                {
                    serializedData = DecompressData(serializedData);
                    oClients = new System.Data.DataTable();
                    System.IO.MemoryStream memStream = new System.IO.MemoryStream();
                    System.IO.StreamWriter streamWriter = new System.IO.StreamWriter(memStream);
                    streamWriter.Write(serializedData);
                    streamWriter.Flush();

                    try
                    {
                        memStream.Position = 0;
                        oClients.ReadXml(memStream);
                        oClients.AcceptChanges();
                    }
                    finally
                    {
                        memStream.Close();
                    }
                }
            }
            return ReturnCode;
        }
        #endregion       
        #region GetScheduledTaskQuoteDetails
        /// <summary>
        /// Returns null unless the details were loaded successfully.
        /// </summary>
        public ResourceSchedulingClassLibrary.ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext)
        {
            lock (this)
            {
                ResourceSchedulingClassLibrary.ServiceInformation serviceInfo = null;
                // First attempt to contact service. If the caller has an invalid session, log in and 
                // retry.
                if (GetScheduledTaskQuoteDetailsP(quoteWFTaskID, userContext, ref serviceInfo) == ReturnCodes.InvalidSessionID)
                {
                    if (LoginUser() == ReturnCodes.Success)
                        GetScheduledTaskQuoteDetailsP(quoteWFTaskID, userContext, ref serviceInfo);
                }

                return serviceInfo;
            }
        }

        private ReturnCodes GetScheduledTaskQuoteDetailsP(int quoteWFTaskID, int userContext, ref ResourceSchedulingClassLibrary.ServiceInformation serviceInfo)
        {
            ReturnCodes ReturnCode = ReturnCodes.SystemError;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SecureQuery;
            string serializedData = string.Empty;

            int? SecureProviderVersion;

            if (GetSecureServices(out SecureQuery, out SecureProviderVersion, out ReturnCode))
            {
                ReturnCode = SecureQuery.GetScheduledTaskQuoteDetails(quoteWFTaskID, userContext, ref serializedData);

                if (ReturnCode == ReturnCodes.Success)
                {
                    serializedData = DecompressData(serializedData);
                    serviceInfo = new ResourceSchedulingClassLibrary.ServiceInformation();
                    serviceInfo.LoadSerialization(serializedData);
                }
            }
            return ReturnCode;
        }
        #endregion

        #region Save Client To Sales Rep - FENMERO
        public ReturnCodes SaveClientToSalesRep(Guid ClientID, NameGUIDList alData)
        {
            // First attempt to save our data. If the caller has an invalid session, log in and 
            // retry.
            ReturnCodes retCode = this.SaveClientToSalesRepP(ClientID, alData);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();

                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.SaveClientToSalesRepP(ClientID, alData);
                }
            }

            return retCode;

        }

        private ReturnCodes SaveClientToSalesRepP(Guid ClientID, NameGUIDList alData)
        {
            ReturnCodes ReturnCode;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oQuery;
            int? SecureProviderVersion;

            if (GetSecureServices(out oQuery, out SecureProviderVersion, out ReturnCode))
            {
                string sPeopleList = alData.GetSerialization();
                sPeopleList = CompressData(sPeopleList, ServiceType.SecureService, SecureProviderVersion);
                ReturnCode = oQuery.SaveClientToSalesRep(ClientID, sPeopleList);
            }
            return ReturnCode;
        }

        #endregion

        #region QuoteScheduling - FENMERO

        #region QuoteTaskHasAppointments
        /// <summary>
        /// Returns false both when the task has no appointments and when the secure service cannot
        /// be reached. Callers cannot tell these two cases apart.
        /// </summary>
        public bool QuoteTaskHasAppointments(int taskID)
        {
            lock (this)
            {
                bool ReturnCode = false;
                ReturnCodes ReturnStatus = ReturnCodes.SystemError;
                ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SecureQuery;

                int? SecureProviderVersion;

                if (GetSecureServices(out SecureQuery, out SecureProviderVersion, out ReturnStatus))
                {
                    ReturnCode = SecureQuery.QuoteTaskHasAppointments(taskID);
                }
                return ReturnCode;
            }
        }
        #endregion
        #endregion

        #region InitializeVersioning - CreateProxy
        /// <summary>
        /// Attempts to retrieve the current secure services, using the best available proxy.
        /// </summary>
        /// <param name="secureServices">Outputs an instance of the secure services proxy</param>
        /// <param name="serviceVersion">Outputs the secure services versioning value of the service instantiated</param>
        /// <param name="returnCode">Outputs the result of the find operation</param>
        /// <returns>True if a compatible secure services was found, or False if not</returns>
        private bool GetSecureServices(out ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices, out int? serviceVersion, out ReturnCodes returnCode)
        {
            // Runs without progress reporting, and the service call is never skipped.
            return GetSecureServices(out secureServices, out serviceVersion, out returnCode, null, false);
        }

        /// <summary>
        /// Attempts to retrieve the current secure services, using the best available proxy.
        /// </summary>
        /// <param name="secureServices">Outputs an instance of the secure services proxy</param>
        /// <param name="serviceVersion">Outputs the secure services versioning value of the service instantiated</param>
        /// <param name="returnCode">Outputs the result of the find operation</param>
        /// <param name="progress">Provides progress tracking on the process</param>
        /// <returns>True if a compatible secure services was found, or False if not</returns>
        private bool GetSecureServices(out ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices, out int? serviceVersion, out ReturnCodes returnCode, IASIProgressCallback2 progress)
        {
            return GetSecureServices(out secureServices, out serviceVersion, out returnCode, progress, false);
        }

        /// <summary>
        /// Attempts to retrieve the current secure services, using the best available proxy.
        /// </summary>
        /// <param name="secureServices">Outputs an instance of the secure services proxy</param>
        /// <param name="serviceVersion">Outputs the secure services versioning value of the service instantiated</param>
        /// <param name="returnCode">Outputs the result of the find operation</param>
        /// <param name="progress">Provides progress tracking on the process</param>
        /// <param name="skipIfOnlyOneServer">Indicates if a service call should be skipped if there is only one available server</param>
        /// <returns>True if a compatible secure services was found, or False if not</returns>
        private bool GetSecureServices(out ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices, out int? serviceVersion, out ReturnCodes returnCode, IASIProgressCallback2 progress, bool skipIfOnlyOneServer)
        {
            secureServices = null;
            returnCode = ReturnCodes.SystemError;
            serviceVersion = null;
            bool bRetVal = false;

            // A negative index means no usable server was found. In that case the proxy stays null
            // and the result remains SystemError.
            int best = FindBestServer(ServiceType.SecureService, progress, skipIfOnlyOneServer);

            if (best > -1)
            {
                secureServices = new ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices();
                secureServices.Url = arrServers[best].ToString() + sSecureService;
                secureServices.ZALDETIASoapHeaderValue = new ZALDETIA.RemoteDataAccess.sParadigmPlus.ZALDETIASoapHeader();

                // Session details are attached only when a user has a session cookie. Without one,
                // the call goes out without a session, and the server can answer InvalidSessionID,
                // which triggers the callers' re-login.
                if (oUser != null && oUser.SessionCookie != null)
                {
                    secureServices.ZALDETIASoapHeaderValue.SessionID = oUser.SessionCookie.SessionID;
                    secureServices.SetSessionCookie(oUser.SessionCookie.ObtainSessionToken(), oUser.SessionCookie.SessionID);
                }

                // The proxy is passed in so that versioning checks run against this very server.
                bRetVal = InitializeVersioning(out returnCode, secureServices, progress);
                // The version is read after versioning has been initialized, so the CompressData
                // calls use the negotiated value.
                serviceVersion = VersioningHelper.GetServiceVersion(ServiceType.SecureService);
            }

            return bRetVal;
        }

        /// <summary>
        /// Attempts to retrieve the current quote service, using the best available proxy.
        /// </summary>
        /// <param name="quoteService">Outputs an instance of the quote service proxy</param>
        /// <param name="serviceVersion">Outputs the quote service versioning value of the service instantiated</param>
        /// <param name="returnCode">Outputs the result of the find operation</param>
        /// <returns>True if a compatible quote service was found, or False if not</returns>
        private bool GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService, out int? serviceVersion, out ReturnCodes returnCode)
        {
            return GetQuoteService(out quoteService, out serviceVersion, out returnCode, null);
        }

        /// <summary>
        /// Attempts to retrieve the current quote service, using the best available proxy.
        /// </summary>
        /// <param name="QuoteService">Outputs an instance of the quote service proxy</param>
        /// <param name="serviceVersion">Outputs the quote service versioning value of the service instantiated</param>
        /// <param name="ReturnCode">Outputs the result of the find operation</param>
        /// <param name="progress">Provides progress tracking on the process</param>
        /// <returns>True if a compatible quote service was found, or False if not</returns>
        private bool GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QuoteService, out int? serviceVersion, out ReturnCodes ReturnCode, IASIProgressCallback2 progress)
        {
            QuoteService = null;
            serviceVersion = null;
            ReturnCode = ReturnCodes.SystemError;
            bool bRetVal = false;

            int best = FindBestServer(ServiceType.QuoteService, progress);

            if (best > -1)
            {
                QuoteService = new ZALDETIA.RemoteDataAccess.sQuote.QuoteService();
                QuoteService.Url = arrServers[best].ToString() + sQuoteService;
                QuoteService.ZALDETIASoapHeaderValue = new ZALDETIA.RemoteDataAccess.sQuote.ZALDETIASoapHeader();

                if (oUser != null && oUser.SessionCookie != null)
                {
                    QuoteService.ZALDETIASoapHeaderValue.SessionID = oUser.SessionCookie.SessionID;
                    QuoteService.SetSessionCookie(oUser.SessionCookie.ObtainSessionToken(), oUser.SessionCookie.SessionID);
                }

                // Unlike the secure path, versioning here is initialized without the proxy that
                // was just created.
                bRetVal = InitializeVersioning(out ReturnCode, progress);
                serviceVersion = VersioningHelper.GetServiceVersion(ServiceType.QuoteService);
            }

            return bRetVal;
        }
        #endregion

        #endregion
    }
}
