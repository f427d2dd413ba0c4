/*
 * Calls to two remote web-service proxies, QuoteService and SecureServices, for sign-off
 * disclaimers, sales territories, child quote flags, reorder lines, quote status, messages, posted
 * orders, translated preferences, global settings, templates, filtering rules and pricing
 * profiles. Most public methods call a private method with the same name ending in P and, when it
 * returns BadUserNameOrPassword, call LoginUser and repeat that call once. Each P method first
 * asks GetSecureServices or GetQuoteService for a proxy, the service version and a return code.
 * Many P methods refuse with IncompatibleVersion below a minimum version between 2 and 7. Payloads
 * go through CompressData, DecompressData and the GetSerialization and LoadSerialization helpers.
 * Several message methods lock the instance, and a group of change-log members throw
 * NotImplementedException.
 */
using System;
using System.Web;
using System.Xml;
using System.Collections.Generic;
using System.Web.Services.Protocols;

using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;

using Ionic.Zip;

using ZALDETIA.CommonLibrary;

using ZALDETIA.User;

namespace ZALDETIA.RemoteDataAccess
{
	public partial class RemoteDataAccess : IRemoteDataAccess
	{
        /// <summary>
        /// Only runs while m_bServerAccessDisabled is false. Each server entry in arrServers gets
        /// its own try, so a failure on one entry is swallowed and the loop goes on to the next.
        /// The proxy URL is the entry's text with sServiceType appended and no separator, so
        /// entries s1 and s2 with type T yield s1T and then s2T. m_oSecureServices is overwritten
        /// on each pass and ends with the proxy built for the last non-empty entry reached.
        /// </summary>
        public void InstantiateWebServices(string sServiceType)
        {
            if (this.m_bServerAccessDisabled == false)
            {
                for (int i = 0; i < this.arrServers.Count; i++)
                {
                    try
                    {
                        // Empty entries are skipped. A null entry throws on ToString, which the
                        // empty catch absorbs.
                        if (arrServers[i].ToString().Length > 0)
                        {
                            m_oSecureServices = new sQuote.QuoteService();
                            m_oSecureServices.Url = arrServers[i].ToString() + sServiceType;

                            // These two proxies are built and disposed in the same pass, and no
                            // reference to them is kept. Only m_oSecureServices carries anything
                            // out of the loop.
                            sAutoloader.AutoloaderServices oAutoloaderServices = new sAutoloader.AutoloaderServices();

                            sParadigmPlus.SecureServices oSecureServices = new sParadigmPlus.SecureServices();

                            oAutoloaderServices.Dispose();
                            oSecureServices.Dispose();
                        }
                    }
                    catch
                    {
                    }
                }
            }
        }

        /// <summary>
        /// On BadUserNameOrPassword this logs in again and retries exactly once. If the login fails, its
        /// code is returned and the call is not repeated.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetAttributeSignOffDisclaimer(out string signOffDisclaimer)
        {
            signOffDisclaimer = string.Empty;
            ReturnCodes nRet = GetAttributeSignOffDisclaimerP(out signOffDisclaimer);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = GetAttributeSignOffDisclaimerP(out signOffDisclaimer);
                }
            }
            return nRet;
        }

        /// <summary>
        /// Actual service call to get attribute sign-off disclaimer
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetAttributeSignOffDisclaimerP(out string signOffDisclaimer)
        {
            signOffDisclaimer = string.Empty;
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices;
            int? serviceVersion;
            // If no secure service is available, the code filled in by GetSecureServices is
            // replaced with FAILURE. The caller then sees FAILURE, never BadUserNameOrPassword, so no
            // re-login is tried.
            if (GetSecureServices(out secureServices, out serviceVersion, out nRet))
            {
                string data;
                nRet = secureServices.GetAttributeSignOffDisclaimer(out data);
                // The reply is decompressed whatever code the service returned. The template
                // methods below decompress only on Success.
                signOffDisclaimer = DecompressData(data);
            }
            else
            {
                nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            }

            return nRet;
        }

        /// <summary>
        /// Same single re-login retry as the getter. The disclaimer is compressed again on each
        /// attempt because the P method does the compression.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes SaveAttributeSignOffDisclaimer(string signOffDisclaimer)
        {
            WeltaRia.WebCommon.ReturnCodes nRet = SaveAttributeSignOffDisclaimerP(signOffDisclaimer);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = SaveAttributeSignOffDisclaimerP(signOffDisclaimer);
                }
            }
            return nRet;
        }

        /// <summary>
        /// Actual service call to save attribute sign-off disclaimer
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes SaveAttributeSignOffDisclaimerP(string signOffDisclaimer)
        {
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices;
            int? serviceVersion;
            if (GetSecureServices(out secureServices, out serviceVersion, out nRet))
            {
                // The text is compressed before sending, the reverse of the decompression in
                // GetAttributeSignOffDisclaimerP. The serviceVersion reported by GetSecureServices
                // is handed to CompressData along with the service type.
                string data = CompressData(signOffDisclaimer, ServiceType.SecureService, serviceVersion);
                nRet = secureServices.SaveAttributeSignOffDisclaimer(data);
            }
            else
            {
                nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            }

            return nRet;
        }

        /// <summary>
        /// No payload is sent. An unavailable service is reported as FAILURE, as in the other
        /// disclaimer methods.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes DeleteAttributeSignOffDisclaimer()
        {
            ReturnCodes nRet = DeleteAttributeSignOffDisclaimerP();
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = DeleteAttributeSignOffDisclaimerP();
                }
            }
            return nRet;
        }

        /// <summary>
        /// Actual service call to delete attribute sign-off disclaimer
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes DeleteAttributeSignOffDisclaimerP()
        {
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices;
            int? serviceVersion;
            if (GetSecureServices(out secureServices, out serviceVersion, out nRet))
            {
                nRet = secureServices.DeleteAttributeSignOffDisclaimer();
            }
            else
            {
                nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            }

            return nRet;
        }

		/// <summary>
		/// Retries once after a fresh login, like the disclaimer methods. The out list comes from
		/// whichever attempt ran last.
		/// </summary>
		public WeltaRia.WebCommon.ReturnCodes GetSalesTerritoriesForUser(Guid userID, bool isManufacturer, out CommonLibrary.SalesTerritoryList salesTerritories)
        {
            WeltaRia.WebCommon.ReturnCodes nRet = GetSalesTerritoriesForUserP(userID, isManufacturer, out salesTerritories);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = GetSalesTerritoriesForUserP(userID, isManufacturer, out salesTerritories);
                }
            }
            return nRet;
        }

        private WeltaRia.WebCommon.ReturnCodes GetSalesTerritoriesForUserP(Guid userID, bool isManufacturer, out CommonLibrary.SalesTerritoryList salesTerritories)
        {
            // Each attempt creates a new list, so the caller gets an empty list rather than null
            // when no service is available.
            salesTerritories = new SalesTerritoryList();
           
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices;
            int? serviceVersion;
            if (GetSecureServices(out secureServices, out serviceVersion, out nRet))
            {
                string data = string.Empty;
                nRet = secureServices.GetSalesTerritoriesForUser(userID, isManufacturer, out data);
                // The list is loaded from the decompressed reply without checking nRet first.
                salesTerritories.LoadSerialization(DecompressData(data));
            }
            else
            {
                nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            }
          
            return nRet;
        }

        /// <summary>
        /// Updates the child quote flag
        /// </summary>
        /// <param name="quotationID">quotationID</param>
        /// <param name="childQuotesCount">No of child quotes</param>
        /// <returns>ReturnCodes</returns>
        public WeltaRia.WebCommon.ReturnCodes UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount)
        {
            WeltaRia.WebCommon.ReturnCodes nRet = UpdateChildQuoteFlagP(quotationID, childQuotesCount);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = UpdateChildQuoteFlagP(quotationID, childQuotesCount);
                }
            }
            return nRet;
        }

        /// <summary>
        /// Actual service call to update the child quote flag
        /// </summary>
        /// <param name="quotationID">quotationID</param>
        /// <param name="childQuotesCount">No of child quotes</param>
        /// <returns>ReturnCodes</returns>
        private WeltaRia.WebCommon.ReturnCodes UpdateChildQuoteFlagP(Guid quotationID, int childQuotesCount)
        {
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            int? serviceVersion;
            // Uses the quote proxy rather than SecureServices. A missing proxy again becomes
            // FAILURE, so this path never triggers the re-login in UpdateChildQuoteFlag.
            if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
            {
                nRet = quoteService.UpdateChildQuoteFlag(quotationID, childQuotesCount);
            }
            else
            {
                nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            }

            return nRet;
        }

        /// <summary>
        /// Gets the reorder lines of all other quotes for the given line item masters.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetAllOtherReorderLinesForLineItemMaster(List<Guid> lineItemMasterIDs, out ZALDETIA.CommonLibrary.Quotation.LineItemMasterReorderLineList previousReorderLines)
        {
            // The FAILURE start value is replaced at once by the P method's result.
            WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            nRet = GetAllOtherReorderLinesForLineItemMasterP(lineItemMasterIDs, out previousReorderLines);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = GetAllOtherReorderLinesForLineItemMasterP(lineItemMasterIDs, out previousReorderLines);
                }
            }
            return nRet;
        }

        /// <summary>
        /// Here, when no quote service is available, the code from GetQuoteService is returned
        /// unchanged and is not forced to FAILURE. That code may itself be BadUserNameOrPassword, which
        /// lets the public wrapper log in again.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetAllOtherReorderLinesForLineItemMasterP(List<Guid> lineItemMasterIDs, out ZALDETIA.CommonLibrary.Quotation.LineItemMasterReorderLineList previousReorderLines)
        {
            WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            previousReorderLines = new CommonLibrary.Quotation.LineItemMasterReorderLineList();
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            int? serviceVersion;

            if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
            {
                // Added checking if the service wsdl updated or not.
                if (serviceVersion == null || serviceVersion < 2)
                {
                    // Versions null or 1 give IncompatibleVersion, and version 2 or higher
                    // proceeds. IncompatibleVersion is not BadUserNameOrPassword, so the wrapper
                    // does not retry.
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                    // The out list is replaced with a new empty one, so the caller still receives
                    // a usable empty list.
                    previousReorderLines = new CommonLibrary.Quotation.LineItemMasterReorderLineList();
                }
                else
                {
                    string xmlData = string.Empty;
                    // The ID list goes out serialized as one string. The reply is decompressed and
                    // loaded only on Success.
                    string lineitemMasterIDSerialization = CommonLibrary.BaseSerializationHelper.GetSerialization(lineItemMasterIDs);
                    nRet = quoteService.GetAllOtherReorderLinesForLineItemMaster(lineitemMasterIDSerialization, out xmlData);
                    if (nRet == ReturnCodes.Success)
                    {
                        previousReorderLines.LoadSerialization(DecompressData(xmlData));
                    }
                }
            }
            return nRet;
        }

		/// <summary>
		/// Unlike its neighbours, the first attempt calls the proxy directly, and only the retry
		/// after LoginUser goes through GetQuoteStatusP. If GetQuoteService fails, its code is
		/// returned unchanged and quoteStatus keeps NotProcessed.
		/// </summary>
		public WeltaRia.WebCommon.ReturnCodes GetQuoteStatus(Guid quoteID, out CommonLibrary.Quotation.QuoteStatus quoteStatus)
        {
            WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            // Default reported when no proxy can be obtained.
            quoteStatus = CommonLibrary.Quotation.QuoteStatus.NotProcessed;

            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            int? serviceVersion;
            if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
            {
                string stringQuoteID = quoteID.ToString();
                int iQuoteStatus = 0;
                nRet = quoteService.GetQuoteStatus(quoteID, out iQuoteStatus);
                if (nRet == ReturnCodes.BadUserNameOrPassword)
                {
                    nRet = LoginUser();
                    if (nRet == ReturnCodes.Success)
                    {
                        // The retry runs under GetQuoteStatusP's lock and gets a fresh proxy from
                        // GetQuoteService.
                        nRet = GetQuoteStatusP(quoteID, out iQuoteStatus);
                    }
                    
                }
                // A plain cast with no range check. The service's integer is mapped by the enum's
                // numeric values, and an unknown number still becomes that numeric enum value.
                // This runs whatever nRet is, so after a failed retry the status comes from
                // whatever iQuoteStatus holds.
                quoteStatus = (CommonLibrary.Quotation.QuoteStatus)iQuoteStatus;
            }
            return nRet;
        }

        /// <summary>
        /// Holds the instance lock for the proxy lookup and the call. iQuoteStatus is zeroed first
        /// so it is set even when no proxy is available, and in that case GetQuoteService's code is
        /// returned as is.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetQuoteStatusP(Guid quoteID, out int iQuoteStatus)
        {
            lock (this)
            {
                //Local variables
                string stringQuoteID;
                WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;

                iQuoteStatus = 0;

                ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
                int? serviceVersion;
                if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
                {
                    stringQuoteID = quoteID.ToString();
                    nRet = quoteService.GetQuoteStatus(quoteID, out iQuoteStatus);
                }
                //Return data
                return nRet;
            }
        } 

        /// <summary>
        /// Delete Message with messageID
        /// </summary>
        /// <param name="messageID">messageID</param>
        /// <returns>ReturnCodes</returns>
        public WeltaRia.WebCommon.ReturnCodes DeleteMessage(Guid messageID)
        {
            // The lock covers both attempts and the LoginUser between them, so no other locked
            // call on this instance can interleave. DeleteMessageP takes the same lock again,
            // which works because a thread may re-enter a monitor it already holds.
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes nRet = DeleteMessageP(messageID);
                if (nRet == ReturnCodes.BadUserNameOrPassword)
                {
                    nRet = LoginUser();
                    if (nRet == ReturnCodes.Success)
                    {
                        nRet = DeleteMessageP(messageID);
                    }
                }
                return nRet;
            }
        }

        /// <summary>
        /// When we retrieve message from GetData service, it is removed from XMLLog table and 
        /// MessageStatus is down to 1. If for some reason, local
        /// system did not check the response as a fail, message will be gone forever and
        /// can be sent again. Because first try returned 1 and XMLLog table is empty,
        /// Proxy considered it as a success. To overcome this problem, this function is called 
        /// when response from GetData is a failed one.
        /// </summary>
        /// <param name="messageID">messageID</param>
        /// <returns>ReturnCodes</returns>
        private WeltaRia.WebCommon.ReturnCodes DeleteMessageP(Guid messageID)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;

                ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
                int? serviceVersion;

                // When no proxy is available, the code from GetQuoteService is returned without
                // being forced to FAILURE. If that code is BadUserNameOrPassword, DeleteMessage
                // will log in and retry.
                if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
                {
                    nRet = quoteService.DeleteMessage(messageID);
                }
                return nRet;
            }
        }

        /// <summary>
        /// This is called from UI when customer sends an order from cart. Message is constructed as a XML
        /// and first try to send it to service.  If any error occurs data is saved to local XMLLOG table
        /// and an error popup is displayed. After manual order is created by proxy, cart is cleared.
        /// Next time user logs in, Proxy will try to send all messages until response is success for each.
        /// </summary>
        /// <param name="xmlData">Xml string to be sent to service</param>
        /// <returns>Success for successful response</returns>
        public WeltaRia.WebCommon.ReturnCodes PostData(string xmlData)
        {
            // Same locking pattern as DeleteMessage: the lock spans the first post, any re-login
            // and the second post.
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes nRet = PostDataP(xmlData);
                if (nRet == ReturnCodes.BadUserNameOrPassword)
                {
                    nRet = LoginUser();
                    if (nRet == ReturnCodes.Success)
                    {
                        nRet = PostDataP(xmlData);
                    }
                }
                return nRet;
            }
        }

        /// <summary>
        /// This is called from UI when customer sends an order from cart. Message is constructed as a XML
        /// and first try to send it to service.  If any error occurs data is saved to local XMLLOG table
        /// and an error popup is displayed. After manual order is created by proxy, cart is cleared.
        /// Next time user logs in, Proxy will try to send all messages until response is success for each.
        /// </summary>
        /// <param name="xmlData">Xml string to be sent to service</param>
        /// <returns>Success for successful response</returns>
        private WeltaRia.WebCommon.ReturnCodes PostDataP(string xmlData)
        {
            lock (this)
            {
                // Null or empty input counts as sent. Success comes back without contacting the
                // server, so an empty message never sits waiting to be resent.
                if (string.IsNullOrEmpty(xmlData))
                {
                    return WeltaRia.WebCommon.ReturnCodes.Success;
                }

                WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;

                ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
                int? serviceVersion;

                if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
                {
                    // A 5000 timeout is set on the proxy just before posting. No other call in
                    // this file sets Timeout.
                    quoteService.Timeout = 5000;
                    // The compressed XML is sent together with the UserID and MachineID of oUser.
                    // The version from GetQuoteService is passed to CompressData.
                    nRet = quoteService.PostData(oUser.UserID, oUser.MachineID, CompressData(xmlData, ServiceType.QuoteService, serviceVersion));
                }
                return nRet;
            }
        }

        #region CSLA GetTranslatedPrefsGlobalChanges
        /// <summary>
        /// Public entry with the usual single re-login retry. The out XML comes from whichever
        /// attempt ran last and is empty on failure.
        /// </summary>
        public ReturnCodes GetTranslatedPrefsGlobalChanges(Guid configID, int lCID, bool getPrefXML, out string xML)
        {
            ReturnCodes nRet = GetTranslatedPrefsGlobalChangesP(configID, lCID, getPrefXML, out xML);
            if (nRet == WeltaRia.WebCommon.ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    nRet = GetTranslatedPrefsGlobalChangesP(configID, lCID, getPrefXML, out xML);
                }
            }

            return nRet;
        }

        private ReturnCodes GetTranslatedPrefsGlobalChangesP(Guid configID, int LCID, bool getPrefXML, out string XML)
        {
            XML = string.Empty;

            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            WeltaRia.WebCommon.ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            int? serviceVersion;

            if (GetSecureServices(out oSecureServices, out serviceVersion, out nRet))
            {
                // Needs SecureServices version 3 or higher. Null or a lower version returns
                // IncompatibleVersion and leaves XML empty.
                if (serviceVersion == null || serviceVersion < 3)
                {
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    // The three inputs travel as one serialized parameter object rather than as
                    // separate service arguments.
                    GetTranslatedPrefsGlobalChangesInParams lGlobalChangesTranslateInParam = new GetTranslatedPrefsGlobalChangesInParams(configID, LCID, getPrefXML);

                    string lSerializationIn = null;
                    lSerializationIn = lGlobalChangesTranslateInParam.GetSerialization();

                    string lSerializationOut = null;
                    nRet = oSecureServices.GetTranslatedPrefsGlobalChanges(lSerializationIn, out lSerializationOut);
                    // An empty payload on Success leaves XML as an empty string and is not treated
                    // as an error.
                    if (nRet == ReturnCodes.Success && !string.IsNullOrEmpty(lSerializationOut))
                    {
                        GetTranslatedPrefsGlobalChangesOutParams outParam = new GetTranslatedPrefsGlobalChangesOutParams();
                        outParam.LoadSerialization(lSerializationOut);
                        // Here only the XML property inside the deserialized envelope is
                        // compressed. The envelope is loaded first and the property is
                        // decompressed afterwards.
                        XML = DecompressData(outParam.XML);
                    }
                }
            }

            return nRet;
        }
        #endregion

        #region CSLA ResourceSchedulingClassLibrary GetGlobalSettings

        /// <summary>
        /// lSettings must be a non-null object when Success is reached, since FillGlobalSettingsP
        /// calls LoadSerialization on it. The same object is filled in place.
        /// </summary>
        public ReturnCodes FillGlobalSettings(ref GlobalSettings lSettings)
        {
            ReturnCodes nRet = FillGlobalSettingsP(ref lSettings);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = FillGlobalSettingsP(ref lSettings);
                }
            }
            return nRet;
        }

        private ReturnCodes FillGlobalSettingsP(ref GlobalSettings lSettings)
        {
            // Create Input params
            string sData = "";

            // Execute the command
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            int? serviceVersion;
            if (GetSecureServices(out oSecureServices, out serviceVersion, out nRet))
            {
                // Added checking if the service wsdl updated or not.
                if (serviceVersion == null || serviceVersion < 6)
                {
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    nRet = oSecureServices.GetGlobalSettings(out sData);

                    if (nRet == ReturnCodes.Success)
                    {
                        // Get the data
                        sData = DecompressData(sData);
                        // Settings are loaded only on Success. On any other code the caller's
                        // object is left untouched.
                        lSettings.LoadSerialization(sData);
                    }
                }
            }

            return nRet;
        }

        #endregion

        #region CSLA SaveTemplate

        /// <summary>
        /// bSuccess reports the server's own result for the save. It can be false while nRet is
        /// Success.
        /// </summary>
        public ReturnCodes SaveTemplate(clsTemplate oTemplate, out bool bSuccess)
        {
            // The Success start value is replaced at once by the P method's result.
            ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.Success;
            nRet = SaveTemplateP(oTemplate, out bSuccess);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                // Try once more if the session has expired.
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = SaveTemplateP(oTemplate, out bSuccess);
                }
            }

            return nRet;
        }

        private ReturnCodes SaveTemplateP(clsTemplate oTemplate, out bool bSuccess)
        {
            bSuccess = false;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            WeltaRia.WebCommon.ReturnCodes nRet;
            int? serviceVersion;

            if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
            {
                // Template calls need QuoteService version 7 or higher.
                if (serviceVersion == null || serviceVersion < 7)
                {
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    string inParamSerialization = new SaveTemplateInputParams(oTemplate).GetSerialization();
                    string outParamSerialization = string.Empty;

                    // The request is compressed, but the reply is loaded below without
                    // DecompressData.
                    nRet = quoteService.SaveTemplate(CompressData(inParamSerialization, ServiceType.QuoteService, serviceVersion), out outParamSerialization);
                    if (nRet == WeltaRia.WebCommon.ReturnCodes.Success)
                    {
                        SaveTemplateOutputParams outParam = new SaveTemplateOutputParams();
                        outParam.LoadSerialization(outParamSerialization);
                        bSuccess = outParam.Success;
                        // The template's ID changes only when the call returns Success, the server
                        // reports success and NewTemplateID has a value. For example, a
                        // NewTemplateID of 42 sets oTemplate.ID to 42 on the caller's own object.
                        if (bSuccess)
                        {
                            int? iNewTemplateID = outParam.NewTemplateID;
                            if (iNewTemplateID != null)
                            {
                                oTemplate.ID = (int)outParam.NewTemplateID;
                            }
                        }

                    }
                }
            }

            return nRet;
        }

        #endregion

        #region CSLA GetTemplateByID

        /// <summary>
        /// Single re-login retry. oTemplate is null unless the last attempt succeeded.
        /// </summary>
        public ReturnCodes GetTemplateByID(int iTemplateID, out clsTemplate oTemplate)
        {
            ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.Success;
            nRet = GetTemplateByIDP(iTemplateID, out oTemplate);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                // Try once more if the session has expired.
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = GetTemplateByIDP(iTemplateID, out oTemplate);
                }
            }

            return nRet;
        }

        private ReturnCodes GetTemplateByIDP(int iTemplateID, out clsTemplate oTemplate)
        {
            // Starts as null, so callers get null on any failure, IncompatibleVersion included.
            oTemplate = null;

            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            WeltaRia.WebCommon.ReturnCodes nRet;
            int? serviceVersion;

            if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
            {
                if (serviceVersion == null || serviceVersion < 7)
                {
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    string inParamSerialization = new GetTemplateByIDInputParams(iTemplateID).GetSerialization();
                    string outParamSerialization = string.Empty;

                    // The request goes out uncompressed, and only the Success reply is
                    // decompressed before deserializing.
                    nRet = quoteService.GetTemplateByID(inParamSerialization, out outParamSerialization);
                    if (nRet == WeltaRia.WebCommon.ReturnCodes.Success)
                    {
                        GetTemplateByIDOutputParams outParam = new GetTemplateByIDOutputParams();
                        outParam.LoadSerialization(DecompressData(outParamSerialization));
                        oTemplate = outParam.Template;
                    }
                }
            }

            return nRet;
        }

        #endregion

        #region CSLA GetTemplateByQuoteID

        /// <summary>
        /// Mirrors GetTemplateByID but looks up by quote. templateData is null on any non-Success
        /// outcome.
        /// </summary>
        public ReturnCodes GetTemplateByQuoteID(Guid quoteId, out CommonLibrary.clsTemplate templateData)
        {
            ReturnCodes nRet = WeltaRia.WebCommon.ReturnCodes.Success;
            nRet = GetTemplateByQuoteIDP(quoteId, out templateData);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                // Try once more if the session has expired.
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = GetTemplateByQuoteIDP(quoteId, out templateData);
                }
            }

            return nRet;
        }

        private ReturnCodes GetTemplateByQuoteIDP(Guid quoteID, out CommonLibrary.clsTemplate templateData)
        {
            // Null unless the service returns Success with a template.
            templateData = null;

            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            WeltaRia.WebCommon.ReturnCodes nRet;
            int? serviceVersion;

            if (GetQuoteService(out quoteService, out serviceVersion, out nRet))
            {
                if (serviceVersion == null || serviceVersion < 7)
                {
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    string inParamSerialization = new GetTemplateByQuoteIDInputParams(quoteID).GetSerialization();
                    string outParamSerialization;
                    // Same version 7 minimum and the same rule of decompressing only on Success as
                    // GetTemplateByIDP.
                    nRet = quoteService.GetTemplateByQuoteID(inParamSerialization, out outParamSerialization);
                    if (nRet == WeltaRia.WebCommon.ReturnCodes.Success)
                    {
                        GetTemplateByQuoteIDOutputParams outParam = new GetTemplateByQuoteIDOutputParams();
                        outParam.LoadSerialization(DecompressData(outParamSerialization));
                        templateData = outParam.Template;
                    }
                }
            }

            return nRet;
        }
        #endregion

        #region CSLA GetBrandVersionFilteringRules
        /// <summary>
        /// Turns the client list into an array of ClientIDs in list order and asks for rules with
        /// no rule type. For example, three clients give a three-element array. An empty list gives
        /// an empty array, while a null list passes null on.
        /// </summary>
        public ReturnCodes FillBrandVersionFilteringRules(ClientsList oClients, ref BrandVersionFilteringRuleList oBrandVersionFilteringRuleList)
        {
            Guid[] arClientIDs = null;

            if (oClients != null)
            {
                arClientIDs = new Guid[oClients.Count];

                for (int iCnt = 0; iCnt < oClients.Count; iCnt++)
                {
                    arClientIDs[iCnt] = oClients[iCnt].ClientID;
                }
            }

            return this.FillBrandVersionFilteringRules(arClientIDs, ref oBrandVersionFilteringRuleList, null);
        }

        /// <summary>
        /// Single re-login retry around the P method. RuleType null means no type is sent to the
        /// service.
        /// </summary>
        public ReturnCodes FillBrandVersionFilteringRules(Guid[] arClientIDs, ref BrandVersionFilteringRuleList oBrandVersionFilteringRuleList, VersionType? RuleType)
        {
            ReturnCodes nRet = FillBrandVersionFilteringRulesP(arClientIDs, ref oBrandVersionFilteringRuleList, RuleType);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = FillBrandVersionFilteringRulesP(arClientIDs, ref oBrandVersionFilteringRuleList, RuleType);
                }
            }
            return nRet;
        }

        private ReturnCodes FillBrandVersionFilteringRulesP(Guid[] arClientIDs, ref BrandVersionFilteringRuleList oBrandVersionFilteringRuleList, VersionType? RuleType)
        {
            // Create Input params
            string sData = string.Empty;
            // The caller's ref list is replaced by a new empty instance at the start of every
            // attempt. Even a failed call leaves the caller holding an empty list, not its
            // previous object.
            oBrandVersionFilteringRuleList = new BrandVersionFilteringRuleList();

            // Execute the command
            WeltaRia.WebCommon.ReturnCodes nRet;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            int? serviceVersion;
            if (GetSecureServices(out oSecureServices, out serviceVersion, out nRet))
            {
                // Added checking if the service wsdl updated or not.
                if (serviceVersion == null || serviceVersion < 4)
                {
                    // Returns IncompatibleVersion straight away when the version is null or below
                    // 4. The list stays empty.
                    return WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }

                // sData goes by ref and receives the reply. The nullable enum is converted to a
                // nullable int, so a null RuleType stays null and any value becomes its numeric
                // form.
                nRet = oSecureServices.GetBrandVersionFilteringRules(ref sData, arClientIDs, RuleType == null ? (int?)null : (int)RuleType);
                // A Success with empty data leaves the list empty instead of loading it.
                if (nRet == WeltaRia.WebCommon.ReturnCodes.Success && !string.IsNullOrEmpty(sData))
                {
                    oBrandVersionFilteringRuleList.LoadSerialization(DecompressData(sData));
                }
            }
            return nRet;
        }
        #endregion

        #region CSLA GetCentralizedProductFilterRuleVersions
        /// <summary>
        /// Single re-login retry. oRuleVersions is always a dictionary, possibly empty, never null.
        /// </summary>
        public ReturnCodes GetCentralizedProductFilterRuleVersions(Guid UserID, out Dictionary<int, int> oRuleVersions)
        {
            ReturnCodes nRet = GetCentralizedProductFilterRuleVersionsP(UserID, out oRuleVersions);
            if (nRet == ReturnCodes.BadUserNameOrPassword)
            {
                nRet = LoginUser();
                if (nRet == ReturnCodes.Success)
                {
                    nRet = GetCentralizedProductFilterRuleVersionsP(UserID, out oRuleVersions);
                }
            }
            return nRet;
        }

        private ReturnCodes GetCentralizedProductFilterRuleVersionsP(Guid UserID, out Dictionary<int, int> oRuleVersions)
        {
            ReturnCodes nRet;
            string sData = string.Empty;
            oRuleVersions = new Dictionary<int, int>();

            // Execute the command
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            int? serviceVersion;
            if (GetSecureServices(out oSecureServices, out serviceVersion, out nRet))
            {
                // Added checking if the service wsdl updated or not.
                if (serviceVersion == null || serviceVersion < 5)
                {
                    // Needs version 5 or higher. Below that the method returns IncompatibleVersion
                    // with an empty dictionary.
                    return WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;
                }

                nRet = oSecureServices.GetCentralizedProductFilterRuleVersions(UserID, out sData);
                if (nRet == WeltaRia.WebCommon.ReturnCodes.Success && !string.IsNullOrEmpty(sData))
                {
                    int iBrandID = 0;
                    int iMaxVersion = 0;

                    // The decompressed reply is parsed as XML, and each child of the root adds one
                    // entry keyed by its BrandID text with its MaxVersion text as the value. For
                    // example, a child with BrandID 3 and MaxVersion 7 adds key 3 with value 7.
                    XmlDocument oDocument = new XmlDocument();
                    oDocument.LoadXml(DecompressData(sData));
                    foreach (XmlNode oNode in oDocument.DocumentElement.ChildNodes)
                    {
                        // iBrandID and iMaxVersion live outside the loop, so a child missing
                        // either element reuses the value read from the previous child, or 0 for
                        // the first child.
                        XmlNode oIDNode = oNode.SelectSingleNode("BrandID");
                        if (oIDNode != null)
                        {
                            iBrandID = Convert.ToInt32(oIDNode.InnerText);
                        }

                        oIDNode = oNode.SelectSingleNode("MaxVersion");
                        if (oIDNode != null)
                        {
                            iMaxVersion = Convert.ToInt32(oIDNode.InnerText);
                        }

                        // Dictionary.Add throws ArgumentException when a BrandID repeats, and
                        // Convert.ToInt32 throws on non-numeric text. Neither exception is caught
                        // in this method.
                        oRuleVersions.Add(iBrandID, iMaxVersion);
                    }

                    nRet = ReturnCodes.Success;
                }
            }

            return nRet;
        }
        #endregion

        #region CSLA UserHasNewRecordsToView
        public bool UserHasNewRecordsToView(Guid gUserID, out int iLastChngRecordViewed, out int iTotalNumberOfChanges, out int LatestChange)
        {
            // No implementation exists in this class. Every call throws NotImplementedException
            // with a message telling the caller to log in as a manufacturer user.
            throw new NotImplementedException("UserHasNewRecordsToView has not been implemented for external users. Log in as a manufacturer user.");
        }
        #endregion

        #region CSLA GetClientGroupingHistoryData
        public List<ClientGroupingChangeLog> GetClientGroupingHistoryData(int iFromRow, int iToRow)
        {
            // Always throws NotImplementedException, like UserHasNewRecordsToView. No rows are
            // read for any range.
            throw new NotImplementedException("GetClientGroupingHistoryData has not been implemented for external users. Log in as a manufacturer user.");
        }
        #endregion

        #region CSLA UpdateGroupChangedLogViewed
        public void UpdateGroupChangedLogViewed(int GrpChangeNumber, Guid gUserID)
        {
            // Always throws NotImplementedException. Nothing is marked as viewed.
            throw new NotImplementedException("UpdateGroupChangedLogViewed has not been implemented for external users. Log in as a manufacturer user.");
        }
        #endregion

        #region CSLA SaveClientGroupingChangeLog

        public bool SaveClientGroupingChangeLog(ClientGroupingChangeLog oChangeLog, ChangeActionBy oChangeActionBy)
        {
            // Always throws NotImplementedException, so callers get no bool result from this
            // class.
            throw new NotImplementedException("SaveClientGroupingHierarchy has not been implemented for external users. Log in as a manufacturer user.");
        }

        #endregion

        /// <summary>
        /// This method has no re-login retry, so BadUserNameOrPassword is returned to the caller as is.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetAllPricingProfiles(Guid userID, out CommonLibrary.Preferences.PricingProfiles pricingProfiles)
        {
            ReturnCodes nRet;
            sParadigmPlus.SecureServices secureServices;
            int? serviceVersion;            
            GetAllPricingProfilesInputParams oGetAllPricingProfilesInputParams = new GetAllPricingProfilesInputParams();
            GetAllPricingProfilesOutputParams getAllPricingProfilesOutputParams = new GetAllPricingProfilesOutputParams();
            string data;
            // Starts as an empty object, so the caller gets an empty PricingProfiles on
            // IncompatibleVersion, an unavailable service or a failed call.
            pricingProfiles = new CommonLibrary.Preferences.PricingProfiles();
            if (GetSecureServices(out secureServices, out serviceVersion, out nRet))
            {
                // Needs SecureServices version 7 or higher. Only the user ID is serialized into
                // the request.
                if (serviceVersion == null || serviceVersion < 7)
                {
                    nRet = WeltaRia.WebCommon.ReturnCodes.IncompatibleVersion;

                }
                else
                {
                    oGetAllPricingProfilesInputParams.UserId = userID;
                    data = string.Empty;
                    nRet = secureServices.GetAllPricingProfiles(oGetAllPricingProfilesInputParams.GetSerialization(), out data);
                    if (nRet == ReturnCodes.Success)
                    {                        
                        // The reply is deserialized directly without DecompressData, and only on
                        // Success.
                        getAllPricingProfilesOutputParams.LoadSerialization(data);
                        pricingProfiles = getAllPricingProfilesOutputParams.PricingProfiles;
                    }
                }
            }
            return nRet;
        }
    }
}
