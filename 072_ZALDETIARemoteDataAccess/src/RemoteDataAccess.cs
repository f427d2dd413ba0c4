/*
 * Part of a partial class that reaches two SOAP services, the secure-services proxy and the
 * quote-service proxy, to fetch discounts, reports, report associations, user groups, unit
 * configurations, hash-code packages, machine authentication, duplicate PO checks and credit-limit
 * checks. Most methods follow one path: obtain a proxy through GetSecureServices or
 * GetQuoteService, call the service, and on Success decompress and parse the payload into the
 * caller's list or string. Many calls that get BadUserNameOrPassword call LoginUser and repeat the
 * request once. The user, configuration and server list stored by the constructors are the state
 * every call shares.
 */
using System;
using System.Collections;
using System.Data.Odbc;
using WeltaRia.WebCommon;
using System.IO;
using MindFusion.Scheduling;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using ZALDETIA.IDataAccess;
using Proxy = ZALDETIA.RemoteDataAccess.sParadigmPlus;
using WebCommon = WeltaRia.WebCommon;
using System.Web.Services.Protocols;
using System.Xml.Schema;
using Ionic.Zip;

namespace ZALDETIA.RemoteDataAccess
{
    #region Delegates

    /// <summary>
    /// Signatures for the progress events declared below; each handler receives a single count,
    /// flag or text value.
    /// </summary>
    public delegate void OnChunkCountHandler(int ChunkCount);
    public delegate void OnChunkMaxCountHandler(int MaxChunkCount);
    public delegate void OnChunkDisableCancelHandler(bool Enabled);
    public delegate void OnTextUpdatedHandler(string Text);

    #endregion Delegates

    public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
        #region Members

        // chunk size in bytes 90 kilobytes
        private const int CHUNK_SIZE = 90 * 1024;

        // license for zip compression compatible with Java and .NET
        // otherwise entries larger than 65K will cause an error
        private const string CompressionLicense = "COMPRESSION-LICENSE-PLACEHOLDER";

        /// <summary>
        /// Set only by the constructor that takes a clsApplicationConfiguration; the
        /// ILoginConfiguration constructor leaves it null.
        /// </summary>
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig = null;
        /// <summary>
        /// Set by both configuration constructors; the clsApplicationConfiguration constructor
        /// stores the same object here as in appConfig.
        /// </summary>
        private ZALDETIA.ApplicationConfiguration.ILoginConfiguration m_LoginConfig = null;
        /// <summary>
        /// The user whose session is used for service calls; DuplicatePONumber reads its
        /// SessionCookie.SessionID after a re-login.
        /// </summary>
        private User.clsUser oUser = null;
        /// <summary>
        /// Only the (RemoteServer, SecureServices, User) constructor fills this here, with exactly
        /// one entry.
        /// </summary>
        private ArrayList arrServers = null;

        /// <summary>
        /// Assigned only by the (RemoteServer, SecureServices, User) constructor in this part.
        /// </summary>
        private string sSecureService;
        private string sQuoteService = null;
        private string sAutoLoaderService = null;

        private bool m_bServerAccessDisabled = false;

        ZALDETIA.RemoteDataAccess.sQuote.QuoteService m_oSecureServices;

        #endregion Members

        #region Events

        // event definitions
        public event OnChunkCountHandler ChunkCount;
        /// <summary>
        /// Progress events; no method in this part raises them.
        /// </summary>
        public event OnChunkMaxCountHandler ChunkMaxCount;
        public event OnChunkDisableCancelHandler ChunkDisableCancel;
        public event OnTextUpdatedHandler SetText;

        #endregion Events

        #region Properties
        #region GetBaseSecureServicesURL
        string GetBaseSecureServicesURL(string FullSecureServicesURL)
        {
            int index = FullSecureServicesURL.LastIndexOf('/');

            if (index < 0 || (index < FullSecureServicesURL.LastIndexOf('\\')))
                index = FullSecureServicesURL.LastIndexOf('\\');

            // With neither separator, index is -1 and Substring(0, 0) yields an empty string
            // rather than throwing.
            return FullSecureServicesURL.Substring(0, index + 1);
        }
        #endregion GetBaseSecureServicesURL
        #endregion Properties

        #region Variables

        #region Encryption Variables
        /// <summary>
        /// 24-byte buffers for a key and IV, allocated at construction.
        /// </summary>
        private byte[] m_EncryptionKey = new byte[24]; // 192 bit
        private byte[] m_EncryptionIV = new byte[24]; // 192 bit

        #endregion Encryption Variables

        #endregion Variables

        #region Methods

        #region Initializers
        /// <summary>
        /// Private so callers must supply a user and either a server or a configuration.
        /// </summary>
        private RemoteDataAccess()
        {
        }




        /// <summary>
        /// Sets up a single-server instance from explicit arguments; unlike the other public
        /// constructors it does not call Init.
        /// </summary>
        public RemoteDataAccess(string RemoteServer, string SecureServices, User.clsUser User)
        {
            oUser = User;
            sSecureService = SecureServices;
            arrServers = new ArrayList();
            arrServers.Add(RemoteServer);
        }

        /// <summary>
        /// The configuration object serves both as the full application configuration and as the
        /// login configuration before Init runs.
        /// </summary>
        public RemoteDataAccess(clsApplicationConfiguration appconfig, User.clsUser User)
        {
            m_LoginConfig = appconfig;
            this.appConfig = appconfig;
            oUser = User;
            Init();
        }

        /// <summary>
        /// appConfig is cleared explicitly, so code that needs the full application configuration
        /// sees null with this constructor.
        /// </summary>
        public RemoteDataAccess(ILoginConfiguration Config, User.clsUser User)
        {
            this.appConfig = null;
            m_LoginConfig = Config;
            oUser = User;
            Init();
        }
        #endregion Initializers

        #region GetData
        /// <summary>
        /// Appends the discounts for a client, optionally limited to one vendor, to oA; existing
        /// entries are kept. Returns the last service return code, or the code from
        /// GetSecureServices if no proxy was obtained.
        /// </summary>
        private WebCommon.ReturnCodes FillDiscounts(ref DiscountsList oA, Guid UserID, string Password, Guid ClientID, PKVendor vendor)
        {
            string Discounts = "";
            Discounts oDiscount;
            WebCommon.ReturnCodes retCode;
            Proxy.SecureServices oS;
            int? iVersion;
            if (GetSecureServices(out oS, out iVersion, out retCode))
            {
                // A null vendor is sent as vendor ID 0.
                int vendorID = vendor == null ? 0 : vendor.ID;
                // Servers below version 8 take credentials as arguments. A null iVersion compares
                // false here, so it takes the versioned branch.
                if (iVersion < 8)
                {
                    // The pre-8 path has no re-login retry; a BadUserNameOrPassword result is
                    // returned as is.
                    retCode = oS.GetDiscounts2(ref Discounts, UserID, Password, ClientID, vendorID);
                }
                else
                {
                    // Version 8 and later send a serialized input object instead of separate
                    // credentials.
                    var discounts = new GetDiscountsInputParams(ClientID, vendorID);
                    string zippedDiscounts = "";
                    retCode = oS.GetDiscountsVersioned(discounts.GetSerialization(), out zippedDiscounts);
                    // An expired or rejected session is refreshed with LoginUser and the request
                    // repeated exactly once.
                    if (retCode == WebCommon.ReturnCodes.BadUserNameOrPassword)
                    {
                        retCode = LoginUser();
                        if (retCode == WebCommon.ReturnCodes.Success)
                        {
                            retCode = oS.GetDiscountsVersioned(discounts.GetSerialization(), out zippedDiscounts);
                        }
                    }
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        // The versioned reply is unwrapped by GetDiscountsOutput so both branches
                        // hand the same DiscountsXML form to the decompression below.
                        Discounts = new GetDiscountsOutput(zippedDiscounts).DiscountsXML;
                    }
                }

                if (retCode == WebCommon.ReturnCodes.Success)
                {
                    // Both branches reach this point with compressed XML, so decompression is
                    // shared.
                    Discounts = DecompressData(Discounts);
                    XmlDocument oXML = new XmlDocument();
                    oXML.LoadXml(Discounts);
                    // Each child of the root element becomes one Discounts object loaded from that
                    // node.
                    foreach (XmlNode oNode in oXML.DocumentElement)
                    {
                        oDiscount = new Discounts();
                        oDiscount.LoadSerialization(oNode);
                        oA.Add(oDiscount);
                    }
                }
            }

            return retCode;
        }

        //Get Reporting 
        private WebCommon.ReturnCodes GetReports(ref string ReportsXML)
        {
            // Fetches all reports as XML through ReportsXML; the string is replaced with its
            // decompressed form only on Success. No re-login retry is attempted.
            WebCommon.ReturnCodes retCode;
            Proxy.SecureServices oS;
            int? iVersion;
            if (GetSecureServices(out oS, out iVersion, out retCode))
            {
                retCode = oS.GetAllReports(ref ReportsXML);
                if (retCode == WebCommon.ReturnCodes.Success)
                {
                    ReportsXML = DecompressData(ReportsXML);
                }
            }
            return retCode;
        }

        /// <summary>
        /// Public entry point: on BadUserNameOrPassword it calls LoginUser and, if that succeeds,
        /// repeats the whole lookup once.
        /// </summary>
        public WebCommon.ReturnCodes ObtainStockUnitUnitConfiguration(int SKUID, out string UnitConfiguration, out int Version, out string HashCode, out int HashCodeCheckDigit, bool DecompressData)
        {
            WebCommon.ReturnCodes retCode = ObtainStockUnitUnitConfigurationP(SKUID, out UnitConfiguration, out Version, out HashCode, out HashCodeCheckDigit, DecompressData);
            if (retCode == WebCommon.ReturnCodes.BadUserNameOrPassword)
            {
                retCode = LoginUser();
                if (retCode == WebCommon.ReturnCodes.Success)
                {
                    retCode = ObtainStockUnitUnitConfigurationP(SKUID, out UnitConfiguration, out Version, out HashCode, out HashCodeCheckDigit, DecompressData);
                }
            }
            return retCode;
        }

        /// <summary>
        /// The parameter DecompressData hides the method of the same name, hence the this.
        /// qualifier below. The out values are preset so a failed proxy lookup leaves Version at
        /// -1, HashCode null and the check digit 0.
        /// </summary>
        private WebCommon.ReturnCodes ObtainStockUnitUnitConfigurationP(int SKUID, out string UnitConfiguration, out int Version, out string HashCode, out int HashCodeCheckDigit, bool DecompressData)
        {
            UnitConfiguration = null;
            Version = -1;
            HashCode = null;
            HashCodeCheckDigit = 0;
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {
                string szBaseConfig;
                retCode = oQS.ObtainStockUnitUnitConfiguration(SKUID, out szBaseConfig, out Version, out HashCode, out HashCodeCheckDigit);
                if (retCode == WebCommon.ReturnCodes.Success)
                {
                    if (DecompressData == true)
                    {
                        UnitConfiguration = this.DecompressData(szBaseConfig);
                    }
                    else
                    {
                        // With DecompressData false the caller receives the payload exactly as the
                        // service sent it.
                        UnitConfiguration = szBaseConfig;
                    }
                }
            }
            return retCode;
        }

        /// <summary>
        /// Two-phase sync: the service first returns the IDs of the packages it prepared from the
        /// serialized list, then each package is downloaded and the base64 pieces are joined into
        /// one compressed stream.
        /// </summary>
        private WebCommon.ReturnCodes CheckServerUnitConfigHashCodes(ref UnitConfigurationHashCodeList alList, Guid MachineID, Guid UserID)
        {
            string str;
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {
                Guid[] arrIdsSent = null;
                MemoryStream stream = new MemoryStream();
                retCode = oQS.InitializeUnitConfigurationHashCodes(ref arrIdsSent, alList.GetSerialization(), UserID, MachineID);
                // If the service returns no IDs, alList is left unchanged and the Success code is
                // returned.
                if (((retCode == WebCommon.ReturnCodes.Success) && (arrIdsSent != null)) && (arrIdsSent.Length > 0))
                {
                    string szRetData = "";
                    for (int i = 0; i < arrIdsSent.Length; i++)
                    {
                        szRetData = "";
                        retCode = oQS.GetCompressedQuotePackage(arrIdsSent[i], UserID, MachineID, Guid.Empty, ref szRetData);
                        // A failed download stops the loop, and the non-success code skips the
                        // parsing below, so alList keeps its original contents.
                        if (retCode != WebCommon.ReturnCodes.Success)
                        {
                            break;
                        }
                        // Each package is decoded separately and the raw bytes appended, so the
                        // decompression below sees one continuous compressed buffer.
                        byte[] buffer = Convert.FromBase64String(szRetData);
                        stream.Write(buffer, 0, buffer.Length);
                    }
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        byte[] ret = stream.ToArray();
                        str = DecompressData(ret);
                        // The caller's list is replaced with a new one built from the server's
                        // reply, not merged.
                        alList = new UnitConfigurationHashCodeList();
                        alList.LoadSerialization(str);
                    }
                }
            }
            return retCode;
        }

        /// <summary>
        /// Same two-phase flow as the configuration hash codes, but for unit drawings; the list is
        /// replaced only when every package downloads successfully.
        /// </summary>
        private WebCommon.ReturnCodes CheckServerUnitDrawingHashCodes(ref UnitDrawingHashCodeList alList, Guid MachineID, Guid UserID)
        {
            string str;
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {
                Guid[] arrIdsSent = null;
                MemoryStream stream = new MemoryStream();
                retCode = oQS.InitializeUnitDrawingHashCodes(ref arrIdsSent, alList.GetSerialization(), UserID, MachineID);
                if (((retCode == WebCommon.ReturnCodes.Success) && (arrIdsSent != null)) && (arrIdsSent.Length > 0))
                {
                    string szRetData = "";
                    for (int i = 0; i < arrIdsSent.Length; i++)
                    {
                        szRetData = "";
                        retCode = oQS.GetCompressedQuotePackage(arrIdsSent[i], UserID, MachineID, Guid.Empty, ref szRetData);
                        if (retCode != WebCommon.ReturnCodes.Success)
                        {
                            break;
                        }
                        byte[] buffer = Convert.FromBase64String(szRetData);
                        stream.Write(buffer, 0, buffer.Length);
                    }
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        byte[] ret = stream.ToArray();
                        str = DecompressData(ret);
                        alList = new UnitDrawingHashCodeList();
                        alList.LoadSerialization(str);
                    }
                }
            }
            return retCode;
        }

        /// <summary>
        /// Same chunked download as the unit hash-code methods, but the IDs are prepared for one
        /// quote and QuoteID is passed with each package request instead of Guid.Empty.
        /// </summary>
        private WebCommon.ReturnCodes GetHashCodesForLineItemMasters(ref LineItemMasterHashCodeList alLines, Guid MachineID, Guid UserID, Guid QuoteID)
        {
            string str;
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {
                Guid[] arrIdsSent = null;
                MemoryStream stream = new MemoryStream();
                retCode = oQS.InitializeLineItemMasterHashCodes(ref arrIdsSent, UserID, MachineID, QuoteID);
                if (((retCode == WebCommon.ReturnCodes.Success) && (arrIdsSent != null)) && (arrIdsSent.Length > 0))
                {
                    string szRetData = "";
                    for (int i = 0; i < arrIdsSent.Length; i++)
                    {
                        szRetData = "";
                        retCode = oQS.GetCompressedQuotePackage(arrIdsSent[i], UserID, MachineID, QuoteID, ref szRetData);
                        if (retCode != WebCommon.ReturnCodes.Success)
                        {
                            break;
                        }
                        byte[] buffer = Convert.FromBase64String(szRetData);
                        stream.Write(buffer, 0, buffer.Length);
                    }
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        byte[] ret = stream.ToArray();
                        str = DecompressData(ret);
                        // Parsing goes through LoadHashCodeXML rather than a LoadSerialization
                        // call on the list.
                        alLines = LoadHashCodeXML(str);
                    }
                }
            }
            return retCode;
        }
        /// <summary>
        /// Builds a new list in which each child node of the root element is loaded from its own
        /// OuterXml string.
        /// </summary>
        private LineItemMasterHashCodeList LoadHashCodeXML(string sXML)
        {
            LineItemMasterHashCodeList hashcodes = new LineItemMasterHashCodeList();
            XmlDocument oXml = new XmlDocument();
            oXml.LoadXml(sXML);
            XmlNodeList nodes = oXml.DocumentElement.ChildNodes;
            foreach (XmlNode oNode in nodes)
            {
                LineItemMasterHashCode oHashCode = new LineItemMasterHashCode();
                oHashCode.LoadSerialization(oNode.OuterXml);
                hashcodes.Add(oHashCode);
            }
            return hashcodes;
        }

        /// <summary>
        /// Asks the server which machine ID it has stored for this client ID, name and path hash.
        /// Progress is reported through callback while the proxy is obtained.
        /// </summary>
        private WebCommon.ReturnCodes AuthenticateMachineID(Guid machineIDFromClient, string machineName, int mdbPathHash, out Guid machineIDServerStored, IASIProgressCallback2 callback)
        {
            WebCommon.ReturnCodes retCode;
            Proxy.SecureServices oS;
            int? iVersion;
            if (GetSecureServices(out oS, out iVersion, out retCode, callback))
            {
                retCode = oS.AuthenticateMachineID(machineIDFromClient, machineName, mdbPathHash, out machineIDServerStored);
            }
            else
            {
                // When no proxy is available the returned code is the one from GetSecureServices,
                // and the client's own ID is echoed back.
                machineIDServerStored = machineIDFromClient; //if the machine can not authenticate assume the client value is ok
            }
            return retCode;
        }

        private WebCommon.ReturnCodes GetClientsToReportsAssociationSetting(out ReportAssociations reportAssoications)
        {
            // Created before any call so the caller always receives a non-null object, empty when
            // the service is unreachable or fails.
            reportAssoications = new ReportAssociations();
            WebCommon.ReturnCodes retCode;
            Proxy.SecureServices oS;
            int? iVersion;
            if (GetSecureServices(out oS, out iVersion, out retCode))
            {
                string reportSetting = null;
                retCode = oS.GetClientsToReportsAssociationSetting(out reportSetting);
                if (retCode == WebCommon.ReturnCodes.Success)
                {
                    reportSetting = DecompressData(reportSetting);
                    reportAssoications.LoadSerialization(reportSetting);
                }
            }
            return retCode;
        }

        //Client To Reports
        private WebCommon.ReturnCodes GetClientsToReports(ref string ReportsXML, Guid ClientID)
        {
            WebCommon.ReturnCodes retCode;
            Proxy.SecureServices oS;
            int? iVersion;
            if (GetSecureServices(out oS, out iVersion, out retCode))
            {
                retCode = oS.GetClientsToReports(ref ReportsXML, ClientID);
                if (retCode == WebCommon.ReturnCodes.Success)
                {
                    ReportsXML = DecompressData(ReportsXML);
                }
            }
            return retCode;
        }

        /// <summary>
        /// Returns only the duplicate flag; the return code is not exposed, so any failure reads as
        /// false unless the service set bResult before failing.
        /// </summary>
        private bool DuplicatePONumber(string PONumber, Guid ClientID)
        {
            bool bResult = false;
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {
                retCode = oQS.DuplicatePONumber(PONumber, ClientID, ref bResult);
                if (retCode == WebCommon.ReturnCodes.BadUserNameOrPassword)
                {
                    retCode = LoginUser();
                    if (retCode == WebCommon.ReturnCodes.Success)
                    	{
                            // After re-login the proxy gets a fresh SOAP header carrying the new
                            // session ID before the check is repeated.
                            oQS.ZALDETIASoapHeaderValue = new sQuote.ZALDETIASoapHeader();
                            oQS.ZALDETIASoapHeaderValue.SessionID = oUser.SessionCookie.SessionID;
                        retCode = oQS.DuplicatePONumber(PONumber, ClientID, ref bResult);
                    }
                }
            }
            return bResult;
        }

        /// <summary>
        /// Variant that also passes QuoteNumber to DuplicatePONumberWithOrder; retry and header
        /// handling match the two-argument overload.
        /// </summary>
        private bool DuplicatePONumber(string PONumber, Guid ClientID, string QuoteNumber)
        {
            bool bResult = false;
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {
                retCode = oQS.DuplicatePONumberWithOrder(PONumber, ClientID, QuoteNumber, ref bResult);
                if (retCode == WebCommon.ReturnCodes.BadUserNameOrPassword)
                {
                    retCode = LoginUser();
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        oQS.ZALDETIASoapHeaderValue = new sQuote.ZALDETIASoapHeader();
                        oQS.ZALDETIASoapHeaderValue.SessionID = oUser.SessionCookie.SessionID;
                        retCode = oQS.DuplicatePONumberWithOrder(PONumber, ClientID, QuoteNumber, ref bResult);
                    }
                }
            }
            return bResult;
        }

        /// <summary>
        /// Asks the quote service whether the quote would push the client past its credit limit,
        /// with flags for how outstanding quotes, deposits, credit memos and packing charges are
        /// counted.
        /// </summary>
        public WebCommon.ReturnCodes WillQuoteExceedClientCreditLimit(Guid ClientID, Guid QuoteID,
                                                                      double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer,
                                                                      bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos,
                                                                      out bool ExceedsCreditLimit, bool PackingChargeInHandling, bool PackingChargeUseQuantity)
        {
            // Preset to true so an unreachable service or failed call reads as over the limit.
            ExceedsCreditLimit = true; //<-default to TRUE
            WebCommon.ReturnCodes retCode;
            sQuote.QuoteService oQS;
            int? iVersion;
            if (GetQuoteService(out oQS, out iVersion, out retCode))
            {

                // The service takes the two packing-charge flags before the out parameter, an
                // order that differs from this method's own signature.
                retCode = oQS.WillQuoteExceedClientCreditLimit(ClientID,
                                                  QuoteID,
                                                  QuotePrice,
                                                  CashDeposits,
                                                  CalculateQuoteInfoOnServer,
                                                  CheckOutstandingQuotes,
                                                  DeductCashDeposits,
                                                  DeductCreditMemos,
                                                  PackingChargeInHandling,
                                                  PackingChargeUseQuantity,
                                                  out ExceedsCreditLimit);
                if (retCode == WebCommon.ReturnCodes.BadUserNameOrPassword)
                {
                    retCode = LoginUser();
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        retCode = oQS.WillQuoteExceedClientCreditLimit(ClientID,
                                                  QuoteID,
                                                  QuotePrice,
                                                  CashDeposits,
                                                  CalculateQuoteInfoOnServer,
                                                  CheckOutstandingQuotes,
                                                  DeductCashDeposits,
                                                  DeductCreditMemos,
                                                  PackingChargeInHandling,
                                                  PackingChargeUseQuantity,
                                                  out ExceedsCreditLimit);
                    }
                }
            }
            return retCode;
        }

        /// <summary>
        /// Loads the user's groups. The pre-8 path appends copies to oA, while the versioned path
        /// replaces oA with a new list, so existing entries survive only on old servers.
        /// </summary>
        private WebCommon.ReturnCodes FillGroups(ref GroupList oA, Guid UserID, string Password)
        {
            CommonLibrary.Group[] _Groups = null;
            CommonLibrary.Group oAnnounce;
            WebCommon.ReturnCodes retCode;
            Proxy.SecureServices oS;
            int? iVersion;
            if (GetSecureServices(out oS, out iVersion, out retCode))
            {
                // A null iVersion compares false here and takes the versioned branch.
                if (iVersion < 8)
                {
                    retCode = oS.GetUserGroups(ref _Groups, UserID, Password);
                    if (retCode == WebCommon.ReturnCodes.Success)
                    {
                        // Each returned group is copied field by field into a new Group object
                        // instead of adding the returned instance.
                        foreach (CommonLibrary.Group _Group in _Groups)
                        {
                            oAnnounce = new CommonLibrary.Group();
                            oAnnounce.Description = _Group.Description;
                            oAnnounce.GroupID = _Group.GroupID;
                            oAnnounce.Name = _Group.Name;
                            oAnnounce.SecurityLevel = _Group.SecurityLevel;
                            oAnnounce.SecurityXML = _Group.SecurityXML;
                            oA.Add(oAnnounce);
                        }
                    }
                }
                else
                {
                    // Only the versioned path retries once after LoginUser on
                    // BadUserNameOrPassword.
                    retCode = DoFillGroups(ref oA, oS);
                    if (retCode == WebCommon.ReturnCodes.BadUserNameOrPassword)
                    {
                        retCode = LoginUser();
                        if (retCode == WebCommon.ReturnCodes.Success)
                        {
                            retCode = DoFillGroups(ref oA, oS);
                        }
                    }
                }
            }
            return retCode;
        }

        /// <summary>
        /// Calls the versioned group service with an empty input string and, on Success, rebuilds
        /// userGroups from the unpacked reply. On failure the caller's list is left untouched.
        /// </summary>
        private WebCommon.ReturnCodes DoFillGroups(ref GroupList userGroups, Proxy.SecureServices secureservices)
        {
            string zippedGroups = "";
            WebCommon.ReturnCodes retCode = secureservices.GetUserGroupsVersioned("", out zippedGroups);
            if (retCode == WebCommon.ReturnCodes.Success)
            {
                GetUserGroupsOutput result = new GetUserGroupsOutput(zippedGroups);
                // A fresh list replaces the reference, so a retry after re-login starts from an
                // empty list instead of duplicating entries.
                userGroups = new GroupList();
                foreach (UserGroup userGroup in result.UserGroups)
                {
                    var newgroup = new CommonLibrary.Group();
                    newgroup.GroupID = userGroup.GroupID;
                    newgroup.Description = userGroup.Description;
                    newgroup.Name = userGroup.Name;
                    newgroup.SecurityLevel = userGroup.SecurityLevel;
                    newgroup.SecurityXML = userGroup.SecurityXML;
                    userGroups.Add(newgroup);
                }
            }
            return retCode;
        }
        #endregion GetData
        #endregion Methods
    }
}
