/*
 * Fetches and updates remote data through two service proxies, a secure-services proxy and a
 * quote-service proxy, and turns their compressed XML replies into local entity objects. Most
 * public methods are thin wrappers around a private method with a P suffix. The wrapper calls it,
 * and on InvalidSessionID calls LoginUser and, if that succeeds, repeats the call once; most
 * wrappers also turn any exception into FAILURE. Each P method first obtains a proxy together with
 * the version the service reported, and rejects versions below its minimum with
 * IncompatibleVersion. It then serializes (and often compresses) its inputs, calls the service,
 * and decompresses and loads the reply into its out value, in most methods only on Success.
 */
using System;
using System.IO;
using System.Net;
using System.Xml;
using System.Collections.Generic;
using System.Security;
using System.Runtime.InteropServices;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.UpdatePKBusinessLogic;
using Library = ZALDETIA.CommonLibrary;
using ZALDETIA.RemoteDataAccess.sQuote;

namespace ZALDETIA.RemoteDataAccess
{
    using System.Runtime.InteropServices.WindowsRuntime;
    using ZALDETIA.CommonLibrary.ABTesting;
    using ZALDETIA.CommonLibrary.NameValue;
    using WeltaRia.WebCommon;
    using ZALDETIA.WCF;
    using Document = System.Xml.XmlDocument;

    public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
        #region IRemoteDataAccess Members

        /// <summary>
        /// Asks the secure service for the product tree overlay image rules, with no version check,
        /// and returns the service's code unchanged. The out list is created before anything else,
        /// so callers get an empty list rather than null when the proxy can't be obtained or the
        /// call fails. There is no session retry here, so InvalidSessionID reaches the caller as
        /// is.
        /// </summary>
        public ReturnCodes GetProductTreeNodeOverlayImages(out ProductTreeOverlayImageRuleEntityList productTreeOverlayImageRuleEntityList)
        {
            productTreeOverlayImageRuleEntityList = new ProductTreeOverlayImageRuleEntityList();

            ReturnCodes returnCode;
            // When no proxy comes back, returnCode already holds the reason from the
            // GetSecureServices lookup, and that code is returned unchanged.
            var secureServices = GetSecureServicesWithOutVersionCheck(out returnCode);
            if (secureServices == null)
            {
                return returnCode;
            }

            string compressedOverlayRulesXml = string.Empty;
            returnCode = secureServices.GetProductTreeNodeOverlayImages(out compressedOverlayRulesXml);
            // An empty payload on Success is treated as no rules, not as an error, so the empty
            // list is kept and Success is returned.
            if (returnCode == ReturnCodes.Success && !string.IsNullOrEmpty(compressedOverlayRulesXml))
            {
                // The reply arrives compressed; DecompressData yields the XML text that
                // LoadSerialization then parses into the list.
                string overlayRulesXml = DecompressData(compressedOverlayRulesXml);
                productTreeOverlayImageRuleEntityList.LoadSerialization(overlayRulesXml);
            }
            return returnCode;
        }

        /// <summary>
        /// Same pattern as the overlay rules: the out list is never null, and it is filled only on
        /// Success with a non-empty compressed payload.
        /// </summary>
        public ReturnCodes GetProductTreeOverlayImageToFilePaths(out ProductTreeOverlayImageToFilePathEntityList  productTreeOverlayImageToFilePathEntityList)
        {
            productTreeOverlayImageToFilePathEntityList = new ProductTreeOverlayImageToFilePathEntityList();

            ReturnCodes returnCode;
            var secureServices = GetSecureServicesWithOutVersionCheck(out returnCode);
            if (secureServices == null)
            {
                return returnCode;
            }

            string compressedFilePathsXml = string.Empty;
            returnCode = secureServices.GetProductTreeOverlayImageToFilePaths(out compressedFilePathsXml);
            if (returnCode == ReturnCodes.Success && !string.IsNullOrEmpty(compressedFilePathsXml))
            {
                string filePathsXml = DecompressData(compressedFilePathsXml);
                productTreeOverlayImageToFilePathEntityList.LoadSerialization(filePathsXml);
            }
            return returnCode;
        }

        /// <summary>
        /// Wraps the three-out-parameter GetSecureServices for callers that need no version. The
        /// reported version is discarded, so a service of any version is accepted, and a null
        /// result stands for failure, with returnCode giving the reason.
        /// </summary>
        private ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices GetSecureServicesWithOutVersionCheck(out ReturnCodes returnCode)
        {
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices;
            int? version;
            if (!GetSecureServices(out secureServices, out version, out returnCode))
            {
                return null;
            }

            return secureServices;
        }

        /// <summary>
        /// Succeeds only when the proxy was obtained, the service reported a version, and that
        /// version is at least versionToCheck. A null version gives false while leaving the
        /// returnCode from GetSecureServices in place, which may still be Success, so callers must
        /// test the bool and not the code alone.
        /// </summary>
        private bool GetSecureServices(SecureServicesVersion versionToCheck, out ReturnCodes returnCode, out ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService)
        {
            bool success = false;
            int? version = null;
            if (GetSecureServices(out secureService, out version, out returnCode) && version != null)
            {
                // The enum value is its minimum version number. For example, a service at version
                // 9 checked against a value of 10 returns IncompatibleVersion.
                if (version < (int)versionToCheck)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    success = true;
                }
            }
            return success;
        }

        #endregion

        #region Company Related Methods

        /// <summary>
        /// Loads the companies visible to a user from the secure service into a name and GUID list,
        /// and requires service version 9. The out list is always assigned and stays empty unless
        /// the call succeeds. The extra null and true arguments select another GetSecureServices
        /// overload than the one most methods here use. There is no session retry.
        /// </summary>
        public ReturnCodes GetClientsForUser(Guid userID, bool manufacturer, bool displayIntegrationID, out NameGUIDList clients)
        {
            // FAILURE is only a starting value; the out parameter of GetSecureServices overwrites
            // it before it is read.
            ReturnCodes returnCode = ReturnCodes.FAILURE;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            NameGUIDList nameGUIDList = new NameGUIDList();
            int? version;
            if (GetSecureServices(out serviceProxy, out version, out returnCode, null, true))
            {
                // version is nullable, and a lifted comparison with null gives false, so a service
                // that reports no version is not rejected here. For example, version 8 gives
                // IncompatibleVersion, while version 9, a higher version or null goes on to the
                // call.
                if (version < 9)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    string s = null;
                    returnCode = serviceProxy.GetClientListForUser(userID, manufacturer, displayIntegrationID, out s);
                    if (returnCode == ReturnCodes.Success)
                    {
                        // The same string variable is reused to hold the decompressed XML that the
                        // list then parses.
                        s = DecompressData(s);
                        nameGUIDList.LoadSerialization(s);
                    }
                }
            }
            clients = nameGUIDList;
            return returnCode;
        }

        #endregion

        #region Quote

        /// <summary>
        /// Sends the dealer integration flag to the quote service in a single attempt, with no
        /// version check. ErrorMessage is passed by ref straight to the service, so whatever the
        /// service writes there reaches the caller.
        /// </summary>
        private ReturnCodes UpdateQuoteDealerIntegrationFlagP(Guid UserID, Guid QuoteID, int DealerIntegrationFlag, ref string ErrorMessage)
        {
            ReturnCodes returnCode;
            sQuote.QuoteService secureService;
            int? version;
            if (GetQuoteService(out secureService, out version, out returnCode))
            {
                returnCode = secureService.UpdateQuoteDealerIntegrationFlag2(UserID, QuoteID, DealerIntegrationFlag, ref ErrorMessage);
            }
            return returnCode;
        }
        /// <summary>
        /// On InvalidSessionID this logs in again through LoginUser and repeats the update once;
        /// when the login fails, the login's code is returned instead. The retry receives
        /// ErrorMessage as the first attempt left it. Any exception, whether from either attempt or
        /// from the login, becomes FAILURE.
        /// </summary>
        public ReturnCodes UpdateQuoteDealerIntegrationFlag(Guid UserID, Guid QuoteID, int DealerIntegrationFlag, ref string ErrorMessage)
        {
            ReturnCodes effectiveReturnCode;
            try
            {
                effectiveReturnCode = UpdateQuoteDealerIntegrationFlagP(UserID, QuoteID, DealerIntegrationFlag, ref ErrorMessage);
                if (effectiveReturnCode == ReturnCodes.InvalidSessionID)
                {
                    // The code from LoginUser replaces the session error, so a failed login
                    // reports its own reason rather than InvalidSessionID.
                    effectiveReturnCode = LoginUser();
                    if (effectiveReturnCode == ReturnCodes.Success)
                    {
                        effectiveReturnCode = UpdateQuoteDealerIntegrationFlagP(UserID, QuoteID, DealerIntegrationFlag, ref ErrorMessage);
                    }
                }
            }
            catch
            {
                effectiveReturnCode = ReturnCodes.FAILURE;
            }
            return effectiveReturnCode;
        }

        /// <summary>
        /// The input is serialized and compressed for the version the quote service reported.
        /// Output stays null unless the call returns Success.
        /// </summary>
        private ReturnCodes GetBaseCampDealerIntegrationStrayInfoP(BaseCampDealerIntegrationStrayInfoInput Input, out BaseCampDealerIntegrationStrayInfoOutput Output)
        {
            Output = null;
            ReturnCodes returnCode;
            sQuote.QuoteService secureService;
            int? version;
            if (GetQuoteService(out secureService, out version, out returnCode))
            {
                string OutputSerialized;
                returnCode = secureService.GetBaseCampDealerIntegrationStrayInfo(CompressData(Input.GetSerialization(),
                    ServiceType.QuoteService, version), out OutputSerialized);
                if (returnCode == ReturnCodes.Success)
                {
                    Output = new BaseCampDealerIntegrationStrayInfoOutput();
                    Output.LoadSerialization(DecompressData(OutputSerialized));
                }
            }
            return returnCode;
        }
        /// <summary>
        /// Output is assigned before the try because the compiler requires an out parameter to be
        /// definitely assigned on the catch path as well. The flow is the same login-and-retry-once
        /// pattern, with exceptions mapped to FAILURE.
        /// </summary>
        public ReturnCodes GetBaseCampDealerIntegrationStrayInfo(BaseCampDealerIntegrationStrayInfoInput Input, out BaseCampDealerIntegrationStrayInfoOutput Output)
        {
            Output = null;
            ReturnCodes effectiveReturnCode;
            try
            {
                effectiveReturnCode = GetBaseCampDealerIntegrationStrayInfoP(Input, out Output);
                if (effectiveReturnCode == ReturnCodes.InvalidSessionID)
                {
                    effectiveReturnCode = LoginUser();
                    if (effectiveReturnCode == ReturnCodes.Success)
                    {
                        effectiveReturnCode = GetBaseCampDealerIntegrationStrayInfoP(Input, out Output);
                    }
                }
            }
            catch
            {
                effectiveReturnCode = ReturnCodes.FAILURE;
            }
            return effectiveReturnCode;
        }

        /// <summary>
        /// Exchanges a database info object with the quote service for one brand and PK version.
        /// The data object is both input and output: on Success the reply is loaded back through
        /// it. brandPKVersionInfo is passed by ref on both attempts. The wrapper retries once after
        /// LoginUser and maps exceptions to FAILURE.
        /// </summary>
        public ReturnCodes RetrievePPDBBackendInfo(
            int brandID,
            int pkVersion,
            WeltaRia.WebCommon.BrandParadigmPlusVersionDatabaseInfo data,
            ref string[] brandPKVersionInfo)
        {
            ReturnCodes effectiveReturnCode;
            try
            {
                effectiveReturnCode = RetrievePPDBBackendInfoP(
                    brandID,
                    pkVersion,
                    data,
                    ref brandPKVersionInfo);
                if (effectiveReturnCode == ReturnCodes.InvalidSessionID)
                {
                    effectiveReturnCode = LoginUser();
                    if (effectiveReturnCode == ReturnCodes.Success)
                    {
                        effectiveReturnCode = RetrievePPDBBackendInfoP(
                            brandID,
                            pkVersion,
                            data,
                            ref brandPKVersionInfo);
                    }
                }
            }
            catch
            {
                effectiveReturnCode = ReturnCodes.FAILURE;
            }
            return effectiveReturnCode;
        }

        /// <summary>
        /// Needs a quote service proxy but checks no minimum version.
        /// </summary>
        private ReturnCodes RetrievePPDBBackendInfoP(
            int brandID,
            int pkVersion,
            WeltaRia.WebCommon.BrandParadigmPlusVersionDatabaseInfo data,
            ref string[] brandPKVersionInfo)
        {
            ReturnCodes returnCode;
            sQuote.QuoteService serviceProxy;
            int? version;
            if (GetQuoteService(out serviceProxy, out version, out returnCode))
            {
                // data is serialized with the false argument to GetSerialization, then compressed
                // for the quote service at its reported version. The same string variable carries
                // the service's reply back, because it is passed by ref.
                string dataSerialized =
                    CompressData(data.GetSerialization(false),
                                 ServiceType.QuoteService,
                                 version);

                // brandPKVersionInfo is passed by ref straight to the service, so it may be
                // replaced even when the return code is not Success.
                returnCode = serviceProxy.RetrievePPDBBackendInfo(
                    brandID,
                    pkVersion,
                    ref dataSerialized,
                    ref brandPKVersionInfo);
                if (returnCode == ReturnCodes.Success)
                {
                    // The static LoadSerialization receives the decompressed reply together with
                    // data, the same object the caller passed in. On any other code data is not
                    // handed to it.
                    BrandParadigmPlusVersionDatabaseInfo.LoadSerialization(DecompressData(dataSerialized), data);
                }
            }
            return returnCode;
        }

        /// <summary>
        /// Reads all A/B test definitions from the quote service, which must report version 10 or
        /// later. The request parameters come from GetAllABTestsParameters.Create(10) and are
        /// compressed for the reported version. The reply is decompressed and parsed by the static
        /// LoadSerialization, so tests stays null on every code but Success.
        /// </summary>
        private ReturnCodes GetAllABTestsP(out ABTestDefinitionCollection tests)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            tests = null;
            sQuote.QuoteService serviceProxy;
            int? serviceVersion;
            if (GetQuoteService(out serviceProxy, out serviceVersion, out ret))
            {
                // As in the other checks here, a null serviceVersion passes this test, because the
                // lifted less-than operator yields false.
                if (serviceVersion < 10)
                {
                    ret = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    string serializedTestsList;
                    string parametersCompressed = CompressData(GetAllABTestsParameters.Create(10), ServiceType.QuoteService, serviceVersion);
                    ret = serviceProxy.GetAllABTests(parametersCompressed, out serializedTestsList);
                    if (ret == ReturnCodes.Success)
                    {
                        tests = ABTestDefinitionCollection.LoadSerialization(DecompressData(serializedTestsList));
                    }
                }
            }
            return ret;
        }
        /// <summary>
        /// tests is set to null before the try so that the out parameter is definitely assigned if
        /// the catch runs. Only the code from the last attempt is returned.
        /// </summary>
        public ReturnCodes GetAllABTests(out ABTestDefinitionCollection tests)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            tests = null;
            try
            {
                ret = GetAllABTestsP(out tests);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = GetAllABTestsP(out tests);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;
        }

        /// <summary>
        /// Asks the quote service which quote IDs the user should download, given KnownQuotes,
        /// which pairs each quote ID with a DateTime. Unlike most calls here, the inputs are
        /// serialized without compression, while the reply is still decompressed. There is no
        /// version check. QuoteIDs stays null unless the call succeeds, and then it is the list
        /// exposed by the outputs object.
        /// </summary>
        private ReturnCodes LoadTouchQuoteForWindowsQuotesToDownloadP(Guid UserID, List<Tuple<Guid, DateTime>> KnownQuotes, out List<Guid> QuoteIDs)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            QuoteIDs = null;
            sQuote.QuoteService serviceProxy;
            int? serviceVersion;
            if (GetQuoteService(out serviceProxy, out serviceVersion, out ret))
            {
                LoadTouchQuoteForWindowsQuotesToDownloadInputs Inputs = new LoadTouchQuoteForWindowsQuotesToDownloadInputs();
                Inputs.UserID = UserID;
                Inputs.KnownQuotes = KnownQuotes;
                string OutputsSerialized;
                ret = serviceProxy.LoadTouchQuoteForWindowsQuotesToDownload(Inputs.GetSerialization(), out OutputsSerialized);
                if (ret == ReturnCodes.Success)
                {
                    LoadTouchQuoteForWindowsQuotesToDownloadOutputs Outputs = new LoadTouchQuoteForWindowsQuotesToDownloadOutputs(DecompressData(OutputsSerialized));
                    QuoteIDs = Outputs.QuoteIDs;
                }
            }
            return ret;
        }
        /// <summary>
        /// Wraps the P method with the usual single retry after LoginUser; QuoteIDs is assigned up
        /// front so the catch path, which returns FAILURE, also leaves it defined.
        /// </summary>
        public ReturnCodes LoadTouchQuoteForWindowsQuotesToDownload(Guid UserID, List<Tuple<Guid, DateTime>> KnownQuotes, out List<Guid> QuoteIDs)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            QuoteIDs = null;
            try
            {
                ret = LoadTouchQuoteForWindowsQuotesToDownloadP(UserID, KnownQuotes, out QuoteIDs);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = LoadTouchQuoteForWindowsQuotesToDownloadP(UserID, KnownQuotes, out QuoteIDs);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;
        }

        #endregion

        #region Presentation Methods

        /// <summary>
        /// This P method is public, so it can be called without the session retry that
        /// GetTouchQuotePresentations adds. The list is created up front and is filled by the
        /// static LoadListFromSerialization only on Success, so on failure the caller gets an empty
        /// list rather than null. There is no version check.
        /// </summary>
        public ReturnCodes GetTouchQuotePresentationsP(Guid UserID, Guid GroupID, Guid ClientID, out List<WBCPresentation> Presentations)
        {
            ReturnCodes returnCode = ReturnCodes.FAILURE;
            Presentations = new List<WBCPresentation>();
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            int? version;
            if (GetSecureServices(out serviceProxy, out version, out returnCode))
            {
                string PresentationsSerialized;
                returnCode = serviceProxy.GetTouchQuotePresentations(UserID, GroupID, ClientID, out PresentationsSerialized);
                if (returnCode == ReturnCodes.Success)
                {
                    WBCPresentation.LoadListFromSerialization(Presentations, DecompressData(PresentationsSerialized));
                }
            }
            return returnCode;
        }
        /// <summary>
        /// Presentations starts as null only to satisfy definite assignment. Once the P method has
        /// run it holds a list, which stays empty unless the service answered Success.
        /// </summary>
        public ReturnCodes GetTouchQuotePresentations(Guid UserID, Guid GroupID, Guid ClientID, out List<WBCPresentation> Presentations)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            Presentations = null;
            try
            {
                ret = GetTouchQuotePresentationsP(UserID, GroupID, ClientID, out Presentations);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = GetTouchQuotePresentationsP(UserID, GroupID, ClientID, out Presentations);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;
        }

        /// <summary>
        /// Builds a web request for a presentation file without sending it, and returns it as a
        /// plain object that callers must cast. When no proxy can be obtained it returns null and
        /// discards the return code, so callers can't tell why it failed.
        /// </summary>
        public object GetTouchQuotePresentation(Guid PresentationID, TabletPresentationFileExtensionType FileExtension)
        {
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            int? version;
            object response = null;
            ReturnCodes returnCode;
            if (GetSecureServices(out serviceProxy, out version, out returnCode))
            {
                // The address is the base URL that GetBaseSecureServicesURL derives from the
                // proxy's Url, then "Presentations/", the GUID in its default hyphenated form, a
                // dot and the enum member's name. For example, the result is the base followed by
                // Presentations/1b4e28ba-2fa1-11d2-883f-0016d3cca427 and then a dot and the
                // extension name.
                response = WebRequest.Create(this.GetBaseSecureServicesURL(serviceProxy.Url) + "Presentations/"
                                             + PresentationID.ToString() + "." + FileExtension.ToString());
            }
            return response;
        }

        #endregion

        #region TouchQuote UI Configuration

        /// <summary>
        /// UIConfiguration is created only on Success, so callers must check for null on every
        /// other code.
        /// </summary>
        private ReturnCodes GetTouchQuoteUIConfigurationP(Guid UserID, Guid ClientID, out UpdateUserUIConfigParams UIConfiguration)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            UIConfiguration = null;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            int? version;
            if (GetSecureServices(out serviceProxy, out version, out ret))
            {
                string retXML;
                ret = serviceProxy.GetTouchQuoteUIConfiguration(UserID, ClientID, out retXML);
                if (ret == ReturnCodes.Success)
                {
                    UIConfiguration = new UpdateUserUIConfigParams();
                    UIConfiguration.LoadSerialization(DecompressData(retXML));
                }
            }
            return ret;
        }

        /// <summary>
        /// Uses the same retry-once wrapper. UIConfiguration is null after any failure, including
        /// IncompatibleVersion from the proxy lookup, a failed login or an exception.
        /// </summary>
        public ReturnCodes GetTouchQuoteUIConfiguration(Guid UserID, Guid ClientID, out UpdateUserUIConfigParams UIConfiguration)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            UIConfiguration = null;
            try
            {
                ret = GetTouchQuoteUIConfigurationP(UserID, ClientID, out UIConfiguration);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = GetTouchQuoteUIConfigurationP(UserID, ClientID, out UIConfiguration);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;
        }
        #endregion

        #region Lead Time

        /// <summary>
        /// Retries GetLeadTimeCodesP once after a successful LoginUser when the session is invalid,
        /// and turns exceptions into FAILURE. Even on Success the list can be null; see the P
        /// method.
        /// </summary>
        public ReturnCodes GetLeadTimeCodes(out LeadTimeCodeList leadTimeCodeList)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            leadTimeCodeList = null;
            try
            {
                ret = this.GetLeadTimeCodesP(out leadTimeCodeList);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = this.GetLeadTimeCodesP(out leadTimeCodeList);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;

        }

        /// <summary>
        /// Reads lead time codes from the secure service, which must report version 10 or later.
        /// The request is an input object built with no fields set and serialized without
        /// compression. The reply is plain XML for an output object whose member holds the
        /// compressed code list, so parsing happens in two steps.
        /// </summary>
        private ReturnCodes GetLeadTimeCodesP(out LeadTimeCodeList leadTimeCodeList)
        {
            leadTimeCodeList = null;
            ReturnCodes returnCode;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            int? version;
            if (GetSecureServices(out serviceProxy, out version, out returnCode))
            {
                if (version < 10)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    GetLeadTimeCodesInputParams getLeadTimeCodesInputParams = new GetLeadTimeCodesInputParams();                
                    string outputXml = string.Empty;
                    returnCode = serviceProxy.GetLeadTimeCodes(getLeadTimeCodesInputParams.GetSerialization(), out outputXml);
                    if (returnCode == ReturnCodes.Success)
                    {
                        GetLeadTimeCodesOutputParams getLeadTimeCodesOutputParams = new GetLeadTimeCodesOutputParams();
                        // The outer reply is parsed without DecompressData; only the inner member
                        // is compressed.
                        getLeadTimeCodesOutputParams.LoadSerialization(outputXml);
                        // An empty compressed member leaves leadTimeCodeList null while the call
                        // still returns Success, so callers must handle null on success too.
                        if (!String.IsNullOrEmpty(getLeadTimeCodesOutputParams.CompressedLeadTimeCodeListXml))
                        {
                            leadTimeCodeList = new LeadTimeCodeList();
                            leadTimeCodeList.LoadSerialization(DecompressData(getLeadTimeCodesOutputParams.CompressedLeadTimeCodeListXml));
                           
                        }
                    }
                }
            }
            return returnCode;
        }

        #endregion

        #region Table Synchronization 

        /// <summary>
        /// Gets the table synchronization data.
        /// </summary>
        /// <param name="synchronizationCollection">The synchronization collection.</param>
        /// <returns>Return Codes</returns>
        public ReturnCodes GetTableSynchronizationData(out TableSynchronizationCollection synchronizationCollection)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            // synchronizationCollection is assigned before the try so that it is defined on the
            // catch path; it stays null on every code but Success, and it can be null on Success
            // too.
            synchronizationCollection = null;
            try
            {
                ret = this.GetTableSynchronizationDataP(out synchronizationCollection);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = this.GetTableSynchronizationDataP(out synchronizationCollection);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;

        }

        /// <summary>
        /// Gets the table synchronization DP.
        /// </summary>
        /// <param name="synchronizationCollection">The synchronization collection.</param>
        /// <returns>return codes</returns>
        private ReturnCodes GetTableSynchronizationDataP(out TableSynchronizationCollection synchronizationCollection)
        {
            synchronizationCollection = null;
            ReturnCodes returnCode;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            int? version;
            if (GetSecureServices(out serviceProxy, out version, out returnCode))
            {
                //Determine if the connected secure service service is going to be able handle the request for new synchroniztion.
                if (version < 11)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    // The exchange follows the same two-level format as the lead time codes. The
                    // input object is serialized with no fields set, the output XML is parsed
                    // directly, and only its inner member is decompressed into the collection.
                    GetTableSynchrozizationDataInputParams getTableSynchrozizationDataInputParams = new GetTableSynchrozizationDataInputParams();
                    string outputXml = string.Empty;
                    returnCode = serviceProxy.GetTableSynchronizationData(getTableSynchrozizationDataInputParams.GetSerialization(), out outputXml);
                    if (returnCode == ReturnCodes.Success)
                    {
                        GetTableSynchrozizationDataOutputParams getTableSynchrozizationDataOutputParams = new GetTableSynchrozizationDataOutputParams();
                        getTableSynchrozizationDataOutputParams.LoadSerialization(outputXml);
                        // Success with an empty payload leaves synchronizationCollection null.
                        if (!String.IsNullOrEmpty(getTableSynchrozizationDataOutputParams.CompressedSynchronizationDataXml))
                        {
                            synchronizationCollection = new TableSynchronizationCollection();
                            synchronizationCollection.LoadSerialization(DecompressData(getTableSynchrozizationDataOutputParams.CompressedSynchronizationDataXml));
                           
                        }
                    }
                }
            }
            return returnCode;

        }

        #endregion

        /// <summary>
        /// Drops the return code and returns only the results. Null therefore covers every failure,
        /// including IncompatibleVersion and exceptions, and also Success with an empty payload, so
        /// null alone doesn't tell these cases apart.
        /// </summary>
        public UpdatePKResultDictionary GetUpdatePKResultsForQuote(Guid quoteID)
        {
            UpdatePKResultDictionary updatePKResults = null;
            this.GetUpdatePKResultsForQuote(quoteID, out updatePKResults);
            return updatePKResults;
        }

        /// <summary>
        /// Retries once through LoginUser on InvalidSessionID and maps exceptions to FAILURE;
        /// updatePKResults is preset to null for the catch path.
        /// </summary>
        public ReturnCodes GetUpdatePKResultsForQuote(Guid quoteID, out UpdatePKResultDictionary updatePKResults)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            updatePKResults = null;
            try
            {
                ret = this.GetUpdatePKResultsForQuoteP(quoteID, out updatePKResults);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = this.GetUpdatePKResultsForQuoteP(quoteID, out updatePKResults);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;
        }

        /// <summary>
        /// Requires quote service version 12 or later. Results stay null when the compressed member
        /// is empty, even on Success.
        /// </summary>
        private ReturnCodes GetUpdatePKResultsForQuoteP(Guid quoteID, out UpdatePKResultDictionary updatePKResults)
        {
            updatePKResults = null;
            ReturnCodes returnCode;
            sQuote.QuoteService serviceProxy;
            int? version;
            if (GetQuoteService(out serviceProxy, out version, out returnCode))
            {
                if (version < 12)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    // The quote ID travels inside the serialized input object rather than as a
                    // separate service argument; the input is not compressed, matching the other
                    // versioned calls here.
                    GetUpdatePKResultsForQuoteInputParams getUpdatePKResultsForQuoteInputParams = new GetUpdatePKResultsForQuoteInputParams();
                    getUpdatePKResultsForQuoteInputParams.QuoteID = quoteID;
                    string outputXml = string.Empty;
                    returnCode = serviceProxy.GetUpdatePKResultsForQuote(getUpdatePKResultsForQuoteInputParams.GetSerialization(), out outputXml);
                    if (returnCode == ReturnCodes.Success)
                    {
                        GetUpdatePKResultsForQuoteOutputParams getUpdatePKResultsForQuoteOutputParams = new GetUpdatePKResultsForQuoteOutputParams();
                        getUpdatePKResultsForQuoteOutputParams.LoadSerialization(outputXml);
                        if (!String.IsNullOrEmpty(getUpdatePKResultsForQuoteOutputParams.CompressedUpdatePKResultsDataXml))
                        {
                            updatePKResults = new UpdatePKResultDictionary();
                            updatePKResults.LoadSerialization(DecompressData(getUpdatePKResultsForQuoteOutputParams.CompressedUpdatePKResultsDataXml));

                        }
                    }
                }
            }
            return returnCode;
        }

        /// <summary>
        /// Sends lineItemMasterID and markAsViewed to the quote service. It uses the
        /// retry-once-after-login pattern and maps exceptions to FAILURE.
        /// </summary>
        public ReturnCodes ModifyUpdatePKResults(Guid lineItemMasterID, bool markAsViewed)
        {
            ReturnCodes ret = ReturnCodes.FAILURE;
            try
            {
                ret = this.ModifyUpdatePKResultsP(lineItemMasterID, markAsViewed);
                if (ret == ReturnCodes.InvalidSessionID)
                {
                    ret = LoginUser();
                    if (ret == ReturnCodes.Success)
                    {
                        ret = this.ModifyUpdatePKResultsP(lineItemMasterID, markAsViewed);
                    }
                }
            }
            catch
            {
                ret = ReturnCodes.FAILURE;
            }
            return ret;
        }

        /// <summary>
        /// Requires quote service version 12, the same minimum as reading the results. Only the
        /// return code reaches the caller; no out value is produced.
        /// </summary>
        private ReturnCodes ModifyUpdatePKResultsP(Guid lineItemMasterID, bool markAsViewed)
        {
            ReturnCodes returnCode;
            sQuote.QuoteService serviceProxy;
            int? version;
            if (GetQuoteService(out serviceProxy, out version, out returnCode))
            {
                if (version < 12)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    ModifyUpdatePKResultsInputParams modifyUpdatePKResultsInputParams = new ModifyUpdatePKResultsInputParams();
                    modifyUpdatePKResultsInputParams.LineItemMasterID = lineItemMasterID;
                    modifyUpdatePKResultsInputParams.MarkAsViewed = markAsViewed;
                    string outputXml = string.Empty;
                    returnCode = serviceProxy.ModifyUpdatePKResults(modifyUpdatePKResultsInputParams.GetSerialization(), out outputXml);
                    if (returnCode == ReturnCodes.Success)
                    {
                        ModifyUpdatePKResultsOutputParams modifyUpdatePKResultsOutputParams = new ModifyUpdatePKResultsOutputParams();
                        modifyUpdatePKResultsOutputParams.LoadSerialization(outputXml);
                    }
                }
            }
            return returnCode;
        }
        /// <summary>
        /// Unlike most wrappers here, this one has no try/catch, so exceptions from the proxy
        /// lookup, the service call or the loading reach the caller. dataList is first set to an
        /// empty list, and each P call replaces it with a new one.
        /// </summary>
        public ReturnCodes GetUsersToTwoStepCompanies(Guid userId, ClientsList clientList, out UserToTwoStepCompanyList dataList)
        {
            dataList = new UserToTwoStepCompanyList();
            ReturnCodes effectiveReturnCode = GetUsersToTwoStepCompaniesP(userId, clientList, out dataList);
            if (effectiveReturnCode == ReturnCodes.InvalidSessionID)
            {
                effectiveReturnCode = LoginUser();
                if (effectiveReturnCode == ReturnCodes.Success)
                {
                    effectiveReturnCode = GetUsersToTwoStepCompaniesP(userId, clientList, out dataList);
                }
            }
            return effectiveReturnCode;
        }

        /// <summary>
        /// Requires secure service version 13. The client list is reduced to an array of its
        /// ClientID values, so an empty ClientsList sends an empty array. When no proxy can be
        /// obtained, NO_ACCESS replaces whatever code GetSecureServices gave.
        /// </summary>
        private ReturnCodes GetUsersToTwoStepCompaniesP(Guid userId, ClientsList clientList, out UserToTwoStepCompanyList dataList)
        {
            dataList = new UserToTwoStepCompanyList();
            ReturnCodes returnCode;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices serviceProxy;
            int? version;

            if (this.GetSecureServices(out serviceProxy, out version, out returnCode, null))
            {
                if (version < 13)
                {
                    returnCode = ReturnCodes.IncompatibleVersion;
                }
                else
                {
                    // The array keeps the list's order. For example, a list of three clients gives
                    // a three-element array whose element 0 is the first client's ClientID.
                    Guid[] clientIDs = new Guid[clientList.Count];
                    for (int clientItr = 0; clientItr < clientList.Count; clientItr++)
                    {
                        clientIDs[clientItr] = clientList[clientItr].ClientID;
                    }

                    string UserToTwoStepCompaniesXml = string.Empty;
                    returnCode = serviceProxy.GetUsersToTwoStepCompanies(userId, clientIDs, out UserToTwoStepCompaniesXml);
                    dataList.LoadSerialization(DecompressData(UserToTwoStepCompaniesXml));
                }
            }

            else
            {
                returnCode = ReturnCodes.NO_ACCESS;
            }
            return returnCode;
        }


        /// <summary>
        /// Retries SaveSKUFilteringInformationP once after a successful LoginUser when the session
        /// is invalid. There is no try/catch, so exceptions reach the caller. Both attempts receive
        /// the quote and the four filter options unchanged.
        /// </summary>
        public ReturnCodes SaveSKUFilteringInformation(Library.Quotation.clsQuotation quote, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4)
        {
            ReturnCodes ret = this.SaveSKUFilteringInformationP(quote, FilterOption1, FilterOption2, FilterOption3, FilterOption4);
            if (ret == ReturnCodes.InvalidSessionID)
            {
                ret = LoginUser();
                if (ret == ReturnCodes.Success)
                {
                    ret = this.SaveSKUFilteringInformationP(quote, FilterOption1, FilterOption2, FilterOption3, FilterOption4);
                }
            }
            return ret;
        }
    }
}
