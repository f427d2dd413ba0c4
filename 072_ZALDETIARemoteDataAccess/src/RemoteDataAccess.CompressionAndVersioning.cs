using System;
using System.IO;

using System.Text;
using System.Data;
using System.Web.Services.Protocols;
using System.Reflection;

using System.Collections.Generic;
using System.Linq;

using WeltaRia.WebCommon;
using ZALDETIA.User;
using ZALDETIA.AutoloaderLib;


using ZALDETIA.RemoteDataAccess.sAutoloader;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// Methods with the suffix P are called from the locked public methods
    /// with the same name and prefix.  The P methods contain the bulk of the method
    /// code and calls the web services.  The prefixless public methods call the prefix P methods
    /// but are locked to prevent multiple service calls from overlapping.
    /// This prevents the web service from trying to perform multiple operations
    /// for the same cached user where previously the last web service call would have
    /// overwritten the previous calls before they were completed.
    /// </summary>
    public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
        /// <summary>
        /// Returns false with returnCode NetworkProblems when no server is reachable, and
        /// autoloaderService is then null. When a server is found, the result is whatever
        /// InitializeVersioning reports, and the proxy is built even if versioning fails.
        /// </summary>
        private bool GetAutoloaderService(out AutoloaderServices autoloaderService, out int? serviceVersion, out WeltaRia.WebCommon.ReturnCodes returnCode)
        {
            autoloaderService = null;
            serviceVersion = null;
            returnCode = ReturnCodes.NetworkProblems;

            bool bOutput = false;
            // A negative index means no server of this type could be reached. Any value of 0 or
            // more is used directly as an index into arrServers.
            int iBestServer = FindBestServer(ServiceType.AutoloaderService);

            if (iBestServer > -1)
            {
                autoloaderService = new AutoloaderServices();
                autoloaderService.Url = arrServers[iBestServer].ToString() + sAutoLoaderService;
                // A fresh header is attached on every call, so a proxy never carries the session
                // of an earlier user.
                autoloaderService.ZALDETIASoapHeaderValue = new ZALDETIA.RemoteDataAccess.sAutoloader.ZALDETIASoapHeader();
                // Without a user or session cookie the request goes out with an empty header. The
                // server can then answer InvalidSessionID, which is what triggers the re-login path in
                // the public wrappers.
                if (this.oUser != null && this.oUser.SessionCookie != null)
                {
                    autoloaderService.ZALDETIASoapHeaderValue.SessionID = this.oUser.SessionCookie.SessionID;
                    autoloaderService.SetSessionCookie(oUser.SessionCookie.ObtainSessionToken(), this.oUser.SessionCookie.SessionID);
                }

                bOutput = InitializeVersioning(out returnCode);
                // The version is read after versioning has been initialized, because it comes from
                // the versioning state that InitializeVersioning sets up.
                serviceVersion = VersioningHelper.GetServiceVersion(ServiceType.AutoloaderService);
            }

            return bOutput;
        }

        #region compression methods
        // Most of these compression methods might not be as up-to-date as those in the native framework class Zip...
        // Use Zip class methods for new functionality instead...
        // But some of the existing ones might have been customized
        private byte[] DecompressCompressedBinaryData(string CurrentDataBase64)
        {
            // Returns the inflated bytes as-is, for payloads such as a serialized DataSet that are
            // binary rather than text.
            return Ionic.Zlib.DeflateStream.UncompressBuffer(Convert.FromBase64String(CurrentDataBase64));
        }

        private string DecompressData(string CurrentDataBase64)
        {
            return DecompressData(Convert.FromBase64String(CurrentDataBase64));
        }

        private string DecompressData(byte[] CurrentData)
        {
            // The string decoding accepts either Encoding.Default or UTF-8 with BOM, so replies
            // from servers on either side of the encoding version can be read.
            return ZALDETIA.CommonLibrary.Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(Ionic.Zlib.DeflateStream.UncompressBuffer(CurrentData));
        }

        /// <summary>
        /// This always decodes as UTF-8. Any BOM stays in the string as U+FEFF, so use it only for
        /// payloads known to be UTF-8.
        /// </summary>
        private string DecompressUTF8Data(string CurrentDataBase64)
        {
            byte[] input = Ionic.Zlib.DeflateStream.UncompressBuffer(Convert.FromBase64String(CurrentDataBase64));
            return Encoding.UTF8.GetString(input);
        }

        private byte[] ZipDataPerServiceVersion(string input, ServiceType serviceType, int? serviceVersion)
        {
            byte[] result;

            if (UseUTF8WithBOMToCompressStringData(serviceType, serviceVersion))
            {
                result = ZALDETIA.CommonLibrary.Zip.ZipData(input);
            }
            else
            {
                result = ZALDETIA.CommonLibrary.Zip.ZipDataWithDefaultEncoding(input, null);
            }

            return result;
        }

        /// <summary>
        /// The bytes produced here must match what the server expects for its version, so
        /// serviceType and serviceVersion must come from the same proxy lookup that will carry the
        /// data.
        /// </summary>
        private string CompressData(string CurrentData, ServiceType serviceType, int? serviceVersion)
        {
            byte[] currentDataBytes;

            if (UseUTF8WithBOMToCompressStringData(serviceType, serviceVersion))
            {
                currentDataBytes = ZALDETIA.CommonLibrary.Zip.ConvertStringToUTF8WithBOMEncodedBinaryData(CurrentData);
            }
            else
            {
                currentDataBytes = System.Text.Encoding.Default.GetBytes(CurrentData);
            }

            return CompressData(currentDataBytes);
        }

        /// <summary>
        /// Decides the string encoding used before compression. When the server version is unknown
        /// (null) it defaults to UTF-8 with BOM. A known version uses UTF-8 with BOM only from the
        /// service's UTF8WithBOMInsteadOfDefaultEncoding version onward, and uses Encoding.Default
        /// below it.
        /// </summary>
        private static bool UseUTF8WithBOMToCompressStringData(ServiceType serviceType, int? serviceVersion)
        {
            bool UseUTF8 = true;

            if (serviceVersion.HasValue)
            {
                int ref_version;
                switch (serviceType)
                {
                    case ServiceType.QuoteService:
                        ref_version = Convert.ToInt32(QuoteServicesVersion.UTF8WithBOMInsteadOfDefaultEncoding);
                        break;
                    case ServiceType.SecureService:
                        ref_version = Convert.ToInt32(SecureServicesVersion.UTF8WithBOMInsteadOfDefaultEncoding);
                        break;
                    case ServiceType.UserManagementServices:
                        ref_version = Convert.ToInt32(UserManagementServicesVersion.UTF8WithBOMInsteadOfDefaultEncoding);
                        break;
                    case ServiceType.AutoloaderService:
                        ref_version = Convert.ToInt32(AutoloaderServicesVersion.UTF8WithBOMInsteadOfDefaultEncoding);
                        break;
                    // Any service type not listed here throws, so a new service type that
                    // compresses string data must be added to this switch.
                    default:
                        throw new InvalidOperationException();
                }
                // For example, if the enum value is 5, a server at version 4 gets Default-encoded
                // bytes and a server at version 5 or 6 gets UTF-8 with BOM.
                UseUTF8 = (serviceVersion.Value) >= ref_version;
            }

            return UseUTF8;
        }

        /// <summary>
        /// The wire format is raw deflate (no zlib or gzip header) wrapped in Base64. The
        /// Decompress methods reverse exactly this: Base64 first, then inflate.
        /// </summary>
        private string CompressData(byte[] CurrentData)
        {
            return Convert.ToBase64String(Ionic.Zlib.DeflateStream.CompressBuffer(CurrentData));
        }
        #endregion

        #region versioning methods
        /// <summary>
        /// Clears any cached versioning information on both the server and client.
        /// </summary>
        /// <returns>The return code and whatever information is returned in it.</returns>
        public ReturnCodes ResetVersioningInformation()
        {
            // Clear sticky server info...
            ZALDETIA.Versioning.ApplicationVersioning.ResetServerVersioning();

            // Grab new server info...
            ReturnCodes returnCode;
            this.InitializeVersioning(out returnCode);
            return returnCode;
        }

        /// <summary>
        /// Returns the versioning info if available to passed in the input parameters.
        /// </summary>
        /// <param name="returnCode">The return code.</param>
        /// <param name="progress">The progress callback.</param>
        public bool InitializeVersioning(out ReturnCodes returnCode, ZALDETIA.CommonLibrary.IASIProgressCallback2 progress = null)
        {
            returnCode = ReturnCodes.Success;
            bool result = true;

            // Only needs to happen once...
            if (!ZALDETIA.Versioning.ApplicationVersioning.Initialized)
            {
                // We will initialize versioning using the secure services...
                int iBestServer = this.FindBestServer(ServiceType.SecureService, progress);
                if (iBestServer > -1)
                {
                    ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices = new sParadigmPlus.SecureServices();
                    secureServices.Url = arrServers[iBestServer].ToString() + this.sSecureService;
                    result = InitializeVersioning(out returnCode, secureServices, progress);
                }
                else
                {
                    // No reachable secure server means versioning stays uninitialized. The next
                    // call will try again.
                    returnCode = ReturnCodes.NetworkProblems;
                    result = false;
                }
            }
            return result;
        }

        /// <summary>
        /// Callers pass a proxy that already has its Url set. A null proxy returns false but leaves
        /// returnCode as Success.
        /// </summary>
        private bool InitializeVersioning(out ReturnCodes returnCode, ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureServices, ZALDETIA.CommonLibrary.IASIProgressCallback2 progress = null)
        {
            bool result = true;

            returnCode = ReturnCodes.Success;

            // Only needs to happen once...
            if (!ZALDETIA.Versioning.ApplicationVersioning.Initialized)
            {
                result = secureServices != null;
                if (result)
                {
                    // A 20000 ms timeout, which is 20 seconds, caps the versioning handshake.
                    secureServices.Timeout = 20000;

                    // We want to initialize the variables to their client values...
                    string executablePath;
                    // First check to see if the service dll path exists and if it does not and we are not running in G4 
                    //  then we will use the debug application path so that versioning will always work off the fenmero app versions...
                    string dll = System.Reflection.Assembly.GetAssembly(typeof(ZALDETIA.RemoteDataAccess.RemoteDataAccess)).Location;
                    // This keeps the folder that holds this assembly, cutting off at the last
                    // directory separator (a backslash on Windows).
                    executablePath = dll.Substring(0, dll.LastIndexOf(System.IO.Path.DirectorySeparatorChar));
                    // The local version file is looked for next to the assembly. If it is missing,
                    // DebugAppPath is used instead, when one is configured.
                    if (!System.IO.File.Exists(executablePath + "\\FENMERO_App.ver"))
                    {
                        if (this.m_LoginConfig != null && !string.IsNullOrEmpty(this.m_LoginConfig.DebugAppPath))
                        {
                            executablePath = this.m_LoginConfig.DebugAppPath;
                        }
                    }
                    // Local versions must be loaded before the input is built, because the input
                    // reads ApplicationVersion and ApplicationCustomVersion.
                    ZALDETIA.Versioning.ApplicationVersioning.InitializeLocalVersioning(executablePath);

                    // Get the serialization for the input...
                    ZALDETIA.Versioning.VersioningInitializationInput input = new ZALDETIA.Versioning.VersioningInitializationInput();
                    input.ApplicationVersion = ZALDETIA.Versioning.ApplicationVersioning.ApplicationVersion.ToString();
                    input.ApplicationCustomVersion = ZALDETIA.Versioning.ApplicationVersioning.ApplicationCustomVersion.ToString();

                    string output;
                    // The service's return value is ignored here. Only the output string is used
                    // to set up server versioning, and exceptions from the call propagate to the
                    // caller.
                    secureServices.InitializeVersioning(input.GetSerialization(), out output);

                    // Now, load the output parameters...
                    ZALDETIA.Versioning.VersioningInitializationOutput outputInfo = new ZALDETIA.Versioning.VersioningInitializationOutput();
                    outputInfo.LoadSerialization(output);

                    ZALDETIA.Versioning.ApplicationVersioning.InitializeServerVersioning(outputInfo);
                }
            }
            return result;
        }
        #endregion

        #region G5 External IF

        /// <summary>
        /// RemoteServerConnectionTimedInfoStartTime is intended for use 
        /// for timed processing to/from a server by a FENMERO client
        /// and captures the time immediately before the web service connection
        /// is initiated in RemoteDataAccess or RemoteServerDataAccess.
        /// (RemoteDataAccess is the client side version in the FENMERO which calls 
        /// the web services and RemoteServerDataAccess is the server side that implements
        /// the methods that RemoteDataAccess calls.)
        /// It is left to the developer to capture the client/server processing time
        /// in this and the following RemoteSerevrConnectionTimedInfo properties.
        /// It is recommended that the BaseApp solution's IASIProgress2.FormatMessageForListBox.
        /// Timer start property (on the timer used to calculate the message) is set
        /// immediately before the call to a web services FENMERO client call and
        /// within the ZALDETIAProgress callback the FormatMessageForListBox message
        /// is calculate within a block surrounded by try/finally cast to a RemoteServerDataAccess
        /// interface object.
        /// Then, within the RemoteDataAccess/RemoteServerDataAccess methods that live fully 
        /// within the try block, the RemoteServerConnectionTimedInfoStartTime property
        /// will have already been initialized.
        /// Then the timer on ZALDETIAProgress will tick and display the message to be 
        /// displayed on the Wait Form that is displayed by the
        /// ZALDETIAProgress.PushStatus2 call made internally by the web services
        /// and hopefully would say something like: 
        ///
        /// "... waiting for the server to respond (n.nn secs) ... [ CPU usage = 100% ]"
        /// 
        /// The n.nn is the difference between the FENMERO creation time of the property RemoteServerConnectionInfoStartTime
        /// and difference between the processing result and the RemoteServerConnectionInfoStartTime.
        /// Since the RemoteServerDataAccess and the methods inside it
        /// have their processing embedded between the RemoteServerConnectionInfoStartTime
        /// and the RemoteServerConnectionInfoEndTime, then the message will display the processing
        /// time the server is taking to process a given web services request at that point
        /// in time.
        /// 
        /// It is assumed that the combination of the +-0.05 second resolution on the 
        /// formatting message 1/20 second timer running on the client, the  
        /// processiing on the client in between the ticks and all the web services
        /// tasks being performed, the timer time cannot be calculated consistently
        /// enough to ever determine the pure server processing time and
        /// therefor it is not recommended that the client-side time actually
        /// calculates the difference between the client-side timer and the
        /// client-start time but only displays the time difference between
        /// the start and end of the server processing times as differences on the client-side timer.
        /// </summary>
        public DateTime RemoteServerConnectionTimedInfoStartTime { get; set; }
        /// <summary>
        /// See RemoteServerConnectionTimedInfoStartTime for in-depth description of this property
        /// and its corresponding Start property.
        /// </summary>
        public DateTime RemoteServerConnectionTimedInfoEndTime { get; set; }
        #endregion

        #region IRemoteDataAccess Members

        /// <summary>
        /// Retries exactly once after a successful re-login when the first attempt reports
        /// InvalidSessionID. Any other code is returned unchanged. Unlike the quote-number methods,
        /// SumOfLineItemsP takes no lock.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes SumOfLineItems(Guid gQuoteID, List<CommonLibrary.Quotation.ChildQuoteTypes> lTypesList, ref DataSet oDS)
        {
            ReturnCodes retCode = this.SumOfLineItemsP(gQuoteID, lTypesList, ref oDS);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.SumOfLineItemsP(gQuoteID, lTypesList, ref oDS);
                }
            }
            return retCode;
        }
        private WeltaRia.WebCommon.ReturnCodes SumOfLineItemsP(Guid gQuoteID, List<CommonLibrary.Quotation.ChildQuoteTypes> lTypesList, ref DataSet oDS)
        {
            // oDS is replaced by an empty DataSet even when the call fails, so callers never get
            // back the object they passed in.
            oDS = new DataSet();

            ReturnCodes retCode;
            sParadigmPlus.SecureServices serviceInterface;
            int? serviceVersion;
            if (GetSecureServices(out serviceInterface, out serviceVersion, out retCode))
            {
                // convert the object to a BaseSerializationList...
                List<int> iIntsList = new List<int>();
                // The enum values are sent as their integer values, so the order and numbering of
                // ChildQuoteTypes must match the server. A null lTypesList throws here.
                foreach (CommonLibrary.Quotation.ChildQuoteTypes oItem in lTypesList)
                {
                    iIntsList.Add((int)oItem);
                }
                string outputSerializationString = CompressData(ZALDETIA.CommonLibrary.BaseSerializationHelper.GetSerialization(iIntsList), ServiceType.SecureService, serviceVersion);
                // The same string carries the compressed request out and the reply back. On
                // success the reply is Base64 deflate of a binary DataSet, not text.
                retCode = serviceInterface.SumOfLineItems(gQuoteID, ref outputSerializationString);
                if (retCode == ReturnCodes.Success)
                {
                    oDS = WeltaRia.WebCommon.AdoNetHelper.DeserializeDataSet(DecompressCompressedBinaryData(outputSerializationString));
                }
            }

            return retCode;
        }

        /// <summary>
        /// get the next child quote number
        /// </summary>
        /// <param name="gQuoteID">the guid for the quote</param>
        /// <returns>the string value of the next child quote number</returns>
        public string GetNextChildQuoteNumber(Guid gQuoteID)
        {
            string sNextChildQuoteNumber = string.Empty;

            ReturnCodes retCode = this.GetNextChildQuoteNumberP(gQuoteID, out sNextChildQuoteNumber);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = this.GetNextChildQuoteNumberP(gQuoteID, out sNextChildQuoteNumber);
                }
            }
            return sNextChildQuoteNumber;
        }

        /// <summary>
        /// Gets the next quote number from the Remote Server
        /// </summary>
        /// <returns>string quote number</returns>
        public string GetNextQuoteNumber()
        {
            string retVal = string.Empty;

            ReturnCodes retCode = GetNextQuoteNumberP(out retVal);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = GetNextQuoteNumberP(out retVal);
                }
            }

            return retVal;
        }

        /// <summary>
        /// checks if the selected quote is still in the queue, ready to process.
        /// </summary>
        /// <param name="QuotesToCheck">the quote IDs to check in the queue</param>
        /// <param name="QuotesInQueue">the quote IDs in the queue</param>
        /// <returns>ReturnCode.Success</returns>
        public ReturnCodes CheckProcessQueue(List<Guid> QuotesToCheck, out List<Guid> QuotesInQueue)
        {
            ReturnCodes retCode = CheckProcessQueueP(QuotesToCheck, out QuotesInQueue);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = CheckProcessQueueP(QuotesToCheck, out QuotesInQueue);
                }
            }
            return retCode;
        }

        private ReturnCodes GetNextChildQuoteNumberP(Guid gQuoteID, out string sNextChildQuoteNumber)
        {
            // The lock on this stops concurrent calls from overlapping on the same cached user
            // session. LoginUser runs outside this lock.
            lock (this)
            {
                sNextChildQuoteNumber = String.Empty;

                ReturnCodes retCode = ReturnCodes.NetworkProblems;
                ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteServices;
                int? serviceVersion;
                if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
                {
                    retCode = quoteServices.GetNextChildQuoteNumber(gQuoteID, out sNextChildQuoteNumber);
                }
                return retCode;
            }
        }

        private ReturnCodes GetNextQuoteNumberP(out string quoteNumber)
        {
            lock (this)
            {
                quoteNumber = String.Empty;

                ReturnCodes retCode = ReturnCodes.NetworkProblems;

                ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteServices;
                int? serviceVersion;
                if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
                {
                    retCode = quoteServices.GetNextQuotenumber(out quoteNumber);
                }
                return retCode;
            }

        }

        private ReturnCodes CheckProcessQueueP(List<Guid> QuotesToCheck, out List<Guid> QuotesInQueue)
        {
            lock (this)
            {
                QuotesInQueue = new List<Guid>();
                // An empty array keeps the copy loop below safe when no service is reachable, so
                // QuotesInQueue is then empty rather than null.
                Guid[] QTCA = new Guid[0];
                ReturnCodes retCode = ReturnCodes.NetworkProblems;

                ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteServices;
                int? serviceVersion;
                if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
                {
                    retCode = quoteServices.CheckProcessQueue(QuotesToCheck.ToArray(), out QTCA);
                }
                // The copy runs even after a failed call. It relies on the proxy's out array being
                // non-null whenever the call returns.
                for (int i = 0; i < QTCA.Length; i++)
                {
                    QuotesInQueue.Add(QTCA[i]);
                }
                return retCode;
            }
        }

        /// <summary>
        /// Follows the same single re-login retry pattern as the other wrappers.
        /// </summary>
        public ReturnCodes GetPreparedByUsername(Guid quoteID, out string username)
        {
            ReturnCodes retCode = GetPreparedByUsernameP(quoteID, out username);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = GetPreparedByUsernameP(quoteID, out username);
                }
            }
            return retCode;
        }

        private ReturnCodes GetPreparedByUsernameP(Guid quoteID, out string username)
        {
            username = "";
            ReturnCodes retCode;

            sQuote.QuoteService quoteServices;
            int? serviceVersion;
            if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
            {
                retCode = quoteServices.GetPreparedByUsername(quoteID, out username);
            }
            return retCode;
        }

        /// <summary>
        /// Calls SOAP service to find quote for warranty info
        /// </summary>
        /// <param name="poNumber">The purchase order number to look up</param>
        /// <param name="quoteID">QuoteID associated with PO number</param>
        /// <param name="originalWarrantyInfoOrderNumber">This is the warranty info order number for this PO, may be empty string</param>
        /// <returns>ReturnCodes.Success, or appropriate code if failed.</returns>
        public ReturnCodes FindQuoteForWarrantyInfo(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber)
        {
            ReturnCodes retCode = FindQuoteForWarrantyInfoP(poNumber, out quoteID, out originalWarrantyInfoOrderNumber);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = FindQuoteForWarrantyInfoP(poNumber, out quoteID, out originalWarrantyInfoOrderNumber);
                }
            }
            return retCode;
        }

        /// <summary>
        /// quoteID stays Guid.Empty and the order number stays empty when no quote service is
        /// reachable.
        /// </summary>
        private ReturnCodes FindQuoteForWarrantyInfoP(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber)
        {
            quoteID = System.Guid.Empty;
            originalWarrantyInfoOrderNumber = string.Empty;

            ReturnCodes retCode;
            sQuote.QuoteService quoteService;
            int? serviceVersion;
            if (GetQuoteService(out quoteService, out serviceVersion, out retCode))
            {
                retCode = quoteService.FindQuoteForWarrantyInfo(poNumber, out quoteID, out originalWarrantyInfoOrderNumber);
            }
            return retCode;
        }

        /// <summary>
        /// Calls SOAP service to return quote warranty information: quote number, part number, line quantity order qty and line quantity
        /// </summary>
        /// <param name="quoteID">quote id</param>
        /// <param name="quoteWarrantyLineItemInfoList">The list loaded with the data</param>
        /// <returns>ReturnCodes.Success.</returns>
        /// <remarks>If the call does not succeed, the object will be set to null</remarks>
        public ReturnCodes GetAllLinesForWarrantyInfo(Guid quoteID, out CommonLibrary.Quotation.QuoteWarrantyLineItemInfoList quoteWarrantyLineItemInfoList)
        {
            ReturnCodes retCode = GetAllLinesForWarrantyInfoP(quoteID, out quoteWarrantyLineItemInfoList);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = GetAllLinesForWarrantyInfoP(quoteID, out quoteWarrantyLineItemInfoList);
                }
            }
            return retCode;
        }

        private ReturnCodes GetAllLinesForWarrantyInfoP(Guid quoteID, out CommonLibrary.Quotation.QuoteWarrantyLineItemInfoList quoteWarrantyLineItemInfoList)
        {
            quoteWarrantyLineItemInfoList = null;
            string quoteWarrantyLineItemInfo = null;

            ReturnCodes retCode;
            sQuote.QuoteService quoteService;
            int? serviceVersion;
            if (GetQuoteService(out quoteService, out serviceVersion, out retCode))
            {
                retCode = quoteService.GetAllLinesForWarrantyInfo(quoteID, out quoteWarrantyLineItemInfo);

                if (retCode == ReturnCodes.Success)
                {
                    // The list is built only on Success, so a failed call leaves it null rather
                    // than empty.
                    quoteWarrantyLineItemInfoList = new CommonLibrary.Quotation.QuoteWarrantyLineItemInfoList();
                    quoteWarrantyLineItemInfoList.LoadSerialization(DecompressData(quoteWarrantyLineItemInfo));
                }
            }
            return retCode;
        }

        /// <summary>
        /// get the misc data from the server
        /// </summary>
        /// <param name="ParamClass">The misc data loaded from the server</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetMiscData(out CommonLibrary.RemoteDataAccessGetMiscDataParam ParamClass)
        {
            ReturnCodes retCode = GetMiscDataP(out ParamClass);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = GetMiscDataP(out ParamClass);
                }
            }
            return retCode;
        }

        /// <summary>
        /// The output is loaded as it arrives, without decompression, unlike the training data and
        /// history payloads.
        /// </summary>
        private ReturnCodes GetMiscDataP(out CommonLibrary.RemoteDataAccessGetMiscDataParam ParamClass)
        {
            ParamClass = new CommonLibrary.RemoteDataAccessGetMiscDataParam();

            sParadigmPlus.SecureServices serviceInterface;
            ReturnCodes retCode;
            int? serviceVersion;
            if (GetSecureServices(out serviceInterface, out serviceVersion, out retCode))
            {
                string output = String.Empty;
                retCode = serviceInterface.GetMiscData(ref output);
                if (retCode == ReturnCodes.Success)
                {
                    ParamClass.LoadSerialization(output);
                }
            }

            return retCode;
        }

        /// <summary>
        /// Gets the exam training data from the remote server.
        /// </summary>
        /// <param name="lTrainingAreas">Training id and IDsList is passed by reference.</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetTrainingData(ref CommonLibrary.TrainingAreaList lTrainingAreas)
        {
            ReturnCodes retCode = GetTrainingDataP(ref lTrainingAreas);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = GetTrainingDataP(ref lTrainingAreas);
                }
            }
            return retCode;
        }

        private ReturnCodes GetTrainingDataP(ref CommonLibrary.TrainingAreaList lTrainingAreas)
        {
            // Even on failure the caller's list is replaced with a new empty one.
            lTrainingAreas = new CommonLibrary.TrainingAreaList();

            sParadigmPlus.SecureServices serviceInterface;
            ReturnCodes retCode;
            int? serviceVersion;
            if (GetSecureServices(out serviceInterface, out serviceVersion, out retCode))
            {
                string output = String.Empty;
                retCode = serviceInterface.GetTrainingData(ref output);
                if (retCode == ReturnCodes.Success)
                {
                    lTrainingAreas.LoadSerialization(DecompressData(output));
                }
            }
            return retCode;
        }

        /// <summary>
        /// update the Users Terminal Server Login flag 
        /// </summary>
        /// <param name="userID">guid ID of the user</param>
        /// <param name="terminalLogin">the new flag value</param>
        /// <returns>Return code.</returns>
        public ReturnCodes UpdateTerminalServerLoginFlag(Guid userID, bool terminalLogin)
        {
            ReturnCodes retCode = UpdateTerminalServerLoginFlagP(userID, terminalLogin);
            if (retCode == ReturnCodes.InvalidSessionID)
            {
                retCode = this.LoginUser();
                if (retCode == ReturnCodes.Success)
                {
                    retCode = UpdateTerminalServerLoginFlagP(userID, terminalLogin);
                }
            }
            return retCode;
        }

        private ReturnCodes UpdateTerminalServerLoginFlagP(Guid userID, bool terminalLogin)
        {
            ReturnCodes retCode;

            sQuote.QuoteService quoteServices;
            int? serviceVersion;
            if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
            {
                retCode = quoteServices.UpdateTerminalServerLoginFlag(userID, terminalLogin);
            }
            return retCode;
        }

        /// <summary>
        /// Gets the machine name using the guid ID
        /// </summary>
        /// <param name="machineID">guid ID of machine</param>
        /// <param name="machineName">string name of machine</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetMachineName(Guid machineID, out string machineName)
        {
            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sParadigmPlus.SecureServices serviceInterface;
            // The value starts as string.Empty so machineName is never null when the service
            // cannot be reached.
            string machineNameValue = string.Empty;
            int? serviceVersion;
            if (GetSecureServices(out serviceInterface, out serviceVersion, out retCode))
            {
                retCode = serviceInterface.GetMachineName(machineID, out machineNameValue);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = serviceInterface.GetMachineName(machineID, out machineNameValue);
                    }
                }
            }
            // The out parameter is assigned once, after all attempts, so callers see the result of
            // the last attempt.
            machineName = machineNameValue;

            return retCode;
        }

        /// <summary>
        /// Gets the client name using the guid ID
        /// </summary>
        /// <param name="clientID">guid ID of client</param>
        /// <param name="clientName">string name of client</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetClientName(Guid clientID, out string clientName)
        {
            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sParadigmPlus.SecureServices oService;
            string ScheduleValue = string.Empty;
            int? serviceVersion;
            if (GetSecureServices(out oService, out serviceVersion, out retCode))
            {
                retCode = oService.GetClientName(clientID, out ScheduleValue);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = oService.GetClientName(clientID, out ScheduleValue);
                    }
                }
            }
            clientName = ScheduleValue;

            return retCode;
        }

        /// <summary>
        /// Gets the shipping method using the guid ID
        /// </summary>
        /// <param name="shippingMethodID">guid ID of shipping method</param>
        /// <param name="shippingMethodName">string name of shipping method</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetShippingMethodName(Guid shippingMethodID, out string shippingMethodName)
        {
            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sParadigmPlus.SecureServices oService;
            string ScheduleValue = string.Empty;
            int? serviceVersion;
            if (GetSecureServices(out oService, out serviceVersion, out retCode))
            {
                retCode = oService.GetShippingMethodName(shippingMethodID, out ScheduleValue);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = oService.GetShippingMethodName(shippingMethodID, out ScheduleValue);
                    }
                }
            }

            shippingMethodName = ScheduleValue;

            return retCode;
        }

        /// <summary>
        /// Gets the shipping zone using the guid ID
        /// </summary>
        /// <param name="shippingZoneID">guid ID of shipping zone</param>
        /// <param name="shippingZoneName">string name of shipping zone</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetShippingZoneName(Guid shippingZoneID, out string shippingZoneName)
        {
            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sParadigmPlus.SecureServices oService;
            string ScheduleValue = string.Empty;
            int? serviceVersion;
            if (GetSecureServices(out oService, out serviceVersion, out retCode))
            {
                retCode = oService.GetShippingZoneName(shippingZoneID, out ScheduleValue);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = oService.GetShippingZoneName(shippingZoneID, out ScheduleValue);
                    }
                }
            }

            shippingZoneName = ScheduleValue;

            return retCode;
        }

        /// <summary>
        /// Gets the company name using the guid ID
        /// </summary>
        /// <param name="companyID">guid ID of company</param>
        /// <param name="companyName">string name of company</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetTwoStepCompanyName(Guid companyID, out string companyName)
        {
            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sParadigmPlus.SecureServices oService;
            string ScheduleValue = string.Empty;
            int? serviceVersion;
            if (GetSecureServices(out oService, out serviceVersion, out retCode))
            {
                retCode = oService.GetTwoStepCompanyName(companyID, out ScheduleValue);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = oService.GetTwoStepCompanyName(companyID, out ScheduleValue);
                    }
                }
            }

            companyName = ScheduleValue;

            return retCode;
        }

        /// <summary>
        /// load the line item master history line numbers
        /// </summary>
        /// <param name="quoteID">guid ID of the quote</param>
        /// <param name="limLineNumbers">the line numbers loaded from the server</param>
        /// <returns>Return code.</returns>
        public ReturnCodes GetLineItemHistoryLineNumbers(Guid quoteID, out CommonLibrary.LineItemMasterLineNumbers limLineNumbers)
        {
            var limLineNumbers_local = new CommonLibrary.LineItemMasterLineNumbers();

            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sQuote.QuoteService quoteServices;
            string output = string.Empty;
            int? serviceVersion;
            if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
            {
                retCode = quoteServices.GetLineItemHistoryLineNumbers(quoteID, out output);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = quoteServices.GetLineItemHistoryLineNumbers(quoteID, out output);
                    }
                }
                // The output is parsed whenever it is non-empty, even if the return code is not
                // Success. An empty output leaves an empty list.
                if (!string.IsNullOrEmpty(output))
                {
                    // This payload is plain Base64 of a binary serialization and is not deflated,
                    // unlike the history loaders below.
                    limLineNumbers_local.LoadBinarySerialization(Convert.FromBase64String(output));
                }
            }
            // Callers always receive a non-null object, which is empty when nothing was loaded.
            limLineNumbers = limLineNumbers_local;

            return retCode;
        }

        /// <summary>
        /// Load an abstracted / truncated / summarized history for a group of related line items.
        /// </summary>
        /// <param name="quoteID">guid ID of the quote</param>
        /// <param name="majorNumber">major line number</param>
        /// <param name="historyEntryList">the history entries loaded from the server</param>
        /// <returns>Return code.</returns>
        public ReturnCodes LoadLineItemMasterHistory(Guid quoteID, int majorNumber, out CommonLibrary.Quotation.HistoryEntryList historyEntryList)
        {
            var historyEntryList_local = new CommonLibrary.Quotation.HistoryEntryList();

            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sQuote.QuoteService quoteServices;
            string output = string.Empty;
            int? serviceVersion;
            if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
            {
                retCode = quoteServices.LoadLineItemMasterHistory(quoteID, majorNumber, out output);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = quoteServices.LoadLineItemMasterHistory(quoteID, majorNumber, out output);
                    }
                }
                // A non-empty reply is Base64 deflate text. Malformed data throws rather than
                // returning a code.
                if (!string.IsNullOrEmpty(output))
                {
                    historyEntryList_local.LoadSerialization(DecompressData(output));
                }
            }
            historyEntryList = historyEntryList_local;

            return retCode;
        }

        /// <summary>
        /// Load an abstracted / truncated / summarized history for a group of related line items.
        /// </summary>
        /// <param name="quoteID">guid ID of the quote</param>
        /// <param name="majorNumber">major line number</param>
        /// <param name="minorNumber">minor line number</param>
        /// <param name="historyEntryList">the history entries loaded from the server</param>
        /// <returns>Return code.</returns>
        public ReturnCodes LoadLineItemHistory(Guid quoteID, int majorNumber, int minorNumber, out CommonLibrary.Quotation.HistoryEntryList historyEntryList)
        {
            var historyEntryList_local = new CommonLibrary.Quotation.HistoryEntryList();

            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sQuote.QuoteService quoteServices;
            string output = string.Empty;
            int? serviceVersion;
            if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
            {
                retCode = quoteServices.LoadLineItemHistory(quoteID, majorNumber, minorNumber, out output);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = quoteServices.LoadLineItemHistory(quoteID, majorNumber, minorNumber, out output);
                    }
                }
                if (!string.IsNullOrEmpty(output))
                {
                    historyEntryList_local.LoadSerialization(DecompressData(output));
                }
            }
            historyEntryList = historyEntryList_local;

            return retCode;
        }

        /// <summary>
        /// Load an abstracted / truncated / summarized history for a quote.
        /// </summary>
        /// <param name="quoteID">guid ID of the quote</param>
        /// <param name="historyEntryList">the history entries loaded from the server</param>
        /// <returns>Return code.</returns>
        public ReturnCodes LoadQuoteHistory(Guid quoteID, out CommonLibrary.Quotation.HistoryEntryList historyEntryList)
        {
            var historyEntryList_local = new CommonLibrary.Quotation.HistoryEntryList();

            ReturnCodes retCode = ReturnCodes.NetworkProblems;

            sQuote.QuoteService quoteServices;
            string output = string.Empty;
            int? serviceVersion;
            if (GetQuoteService(out quoteServices, out serviceVersion, out retCode))
            {
                retCode = quoteServices.LoadQuoteHistory(quoteID, out output);
                if (retCode == ReturnCodes.InvalidSessionID)
                {
                    retCode = this.LoginUser();
                    if (retCode == ReturnCodes.Success)
                    {
                        retCode = quoteServices.LoadQuoteHistory(quoteID, out output);
                    }

                }
                if (!string.IsNullOrEmpty(output))
                {
                    historyEntryList_local.LoadSerialization(DecompressData(output));
                }
            }
            historyEntryList = historyEntryList_local;

            return retCode;
        }

        #endregion
    }
}
