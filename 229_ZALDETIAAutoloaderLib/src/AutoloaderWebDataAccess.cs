/*
 * Forwards autoloader requests to remote services, choosing for each call between a WCF channel
 * and a SOAP proxy according to the update server address. Most public methods follow one pattern:
 * UseWCF checks the address, then CreateAutoloaderServicesWCF or CreateAutoloaderServices builds a
 * proxy that carries the session ID and, once one exists, the SessionCookie, and the service's
 * result code is passed back to the caller. SecureServices calls do not use an update server
 * address; they go through FindBestServer, which probes the server list given to Init and reorders
 * it. Authentication exchanges asymmetric keys with the server, encrypts the credentials and
 * stores the SessionCookie that later proxies attach. Version values set through
 * SetWebServiceVersion gate calls that older servers lack, and two installer downloads run chunked
 * transfers on a worker thread behind an optional progress dialog.
 */
using System;
using WeltaRia.WebCommon.Encryption;
using System.Collections.Generic;
using System.Text;

using System.IO;
using System.Windows.Forms;
using System.Threading;

using System.Web.Services.Protocols;

using ZALDETIA.AutoloaderLib.sAutoloader;
using ZALDETIA.AutoloaderLib.sSecureServices;

using System.ServiceModel;
using System.ServiceModel.Description;
using System.ServiceModel.Channels;

using ZALDETIA.WCF;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// One instance holds shared state for every call made through it: the server list, the secure
    /// service path, the session cookie, the two service versions and the two cached WCF clients.
    /// Calls made from the download worker threads read the same fields, so changing the cookie or
    /// the cached clients while a download runs affects the requests that download still has to
    /// make.
    /// </summary>
    public class AutoloaderWebDataAccess : IAutoloaderDataAccess
    {
        /// <summary>
        /// Service path appended to each server base address, both when FindBestServer probes a
        /// server and when CreateSecureServices builds the final proxy URL. It stays null until
        /// Init sets it.
        /// </summary>
        private string m_sSecureService = null;
        /// <summary>
        /// Holds the same List object the caller passed to Init, not a copy, so the reordering
        /// FindBestServer performs is visible to that caller. It is null until Init runs, and
        /// FindBestServer reads its Count, so Init must come before any SecureServices call.
        /// </summary>
        private List<string> m_lServers = null;

        /// <summary>
        /// Null until an encrypted authentication succeeds or a caller assigns it through the
        /// property. While it is non-null, each proxy factory attaches its token and session ID,
        /// and in WCF headers its session ID takes the place of the SessionID argument passed to
        /// the method.
        /// </summary>
        private SessionCookie m_oSessionCookie = null;
        /// <summary>
        /// Assigning this replaces the cookie for every proxy built afterwards; cached WCF clients
        /// pick up the new values on their next reuse through UpdateSessionOnProxy.
        /// </summary>
        public SessionCookie SessionCookie
        {
            get { return this.m_oSessionCookie; }
            set { this.m_oSessionCookie = value; }
        }

        /// <summary>
        /// A null value means the server version is unknown. Most gates test HasValue first and
        /// treat an unknown server as new enough, but a bare lifted comparison such as the one in
        /// SaveAutoLoaderUpdateLogging evaluates to false when the value is null.
        /// </summary>
        public Nullable<AutoloaderServicesVersion> m_eAutoloaderServicesVersion;
        /// <summary>
        /// Read by both authentication methods. Because a lifted less-than comparison with null is
        /// false, an unknown version takes the encrypted key-exchange path, and it also selects
        /// UTF-8 rather than code page 1252.
        /// </summary>
        public Nullable<SecureServicesVersion> m_eSecureServicesVersion;

        /// <summary>
        /// Cached MTOM-encoded client used for the binary chunk downloads; its endpoint is the
        /// update server address with "/MTOM" appended, and that full address is what
        /// IsClientUsable compares on reuse.
        /// </summary>
        private WcfClient<IAutoloaderServicesWCF> oMTOMWCF;
        /// <summary>
        /// Cached text-encoded client used for every WCF call that does not ask for MTOM; it is
        /// reused while its endpoint equals the requested update server address.
        /// </summary>
        private WcfClient<IAutoloaderServicesWCF> oTextWCF;

        /// <summary>
        /// Only the two names tested below are recognized; any other name returns with neither
        /// field changed. The integer is cast to the enum without a range check, so an unlisted
        /// number is still stored and later compared numerically by the version gates.
        /// </summary>
        public void SetWebServiceVersion(string serviceName, int serviceVersion)
        {
            if (serviceName == "AutoloaderServices")
            {
                this.m_eAutoloaderServicesVersion = (AutoloaderServicesVersion)serviceVersion;
                return;
            }

            if (serviceName == "SecureServices")
            {
                this.m_eSecureServicesVersion = (SecureServicesVersion)serviceVersion;
                return;
            }
        }

        /// <summary>
        /// Stores the list reference and the secure service path. Nothing is probed here; the first
        /// SecureServices call triggers FindBestServer.
        /// </summary>
        public void Init(List<string> WebServers, string secureService)
        {
            this.m_lServers = WebServers;
            this.m_sSecureService = secureService;
        }

        /// <summary>
        /// The test is case-insensitive, so an address ending in ".SVC" or ".svc" is routed to WCF,
        /// while any other ending, such as ".asmx", goes to the SOAP proxy. A null address throws
        /// NullReferenceException from ToLower before any request is made.
        /// </summary>
        private bool UseWCF(string UpdateServer)
        {
            return UpdateServer.ToLower().EndsWith(".svc");
        }

        /// <summary>
        /// Uses the text-encoded WCF client or a fresh SOAP proxy, both carrying SessionID;
        /// exceptions from either transport reach the caller unchanged.
        /// </summary>
        public bool IsLoggedInRemotely(string bestServer, string SessionID)
        {
            try
            {
                if (this.UseWCF(bestServer))
                {
                    return this.CreateAutoloaderServicesWCF(bestServer, SessionID, false).IsLoggedInRemotely();
                }

                return this.CreateAutoloaderServices(bestServer, SessionID).IsLoggedInRemotely();
            }
            catch (Exception) { throw; }
        }

        /* Begin AutoloaderServices code */
        public AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, Guid userID, string UpdateServer, string SessionID)
        {
            bool CanAutoDownload = true;

            AutoloaderReturnCode ret = AutoloaderReturnCode.Success;

            // The download gate runs first against the same server. A non-Success code from it is
            // returned as is and xmlApplications keeps the value the caller passed in. Only when
            // the server says downloads are allowed is the manifest fetched; otherwise
            // xmlApplications is cleared and ServerUpdating returned, which lets a caller tell a
            // busy server from a failed call.
            ret = this.CanAutoloaderDownload(UpdateServer, SessionID, out CanAutoDownload);
            if (ret == AutoloaderReturnCode.Success)
            {
                if (CanAutoDownload)
                {
                    if (this.UseWCF(UpdateServer))
                    {
                        ret = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerManifestForUser(ref xmlApplications, userID);
                    }
                    else
                    {
                        // The SOAP proxy returns its own enum; the cast converts by underlying
                        // number, so each returned code keeps its numeric value when it becomes an
                        // AutoloaderReturnCode. The same conversion applies to every SOAP result
                        // cast in this class.
                        ret = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerManifestForUser(ref xmlApplications, userID);
                    }
                }
                else
                {
                    xmlApplications = null;
                    ret = AutoloaderReturnCode.ServerUpdating;
                }
            }

            return ret;
        }

        /// <summary>
        /// The two transports take the same values in different orders: the WCF contract puts the
        /// out parameter first, the SOAP proxy puts userID first.
        /// </summary>
        public AutoloaderReturnCode DownloadListOfApplicationInstalls(string UpdateServer, string SessionID, Guid userID, out string installs)
        {
            if (this.UseWCF(UpdateServer))
            {
                return (AutoloaderReturnCode)this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).DownloadListOfApplicationInstalls(out installs, userID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).DownloadListOfApplicationInstalls(userID, out installs);
        }

        public AutoloaderReturnCode DownloadListOfLocalizationDBEntries(string UpdateServer, string SessionID, out string data)
        {
            // Gate: the request is sent when the AutoloaderServices version is unknown or at least
            // ObtainLocalizations. For a known older version no request is made at all; data is
            // set to null and IncompatibleVersion is returned.
            if (!this.m_eAutoloaderServicesVersion.HasValue ||
                this.m_eAutoloaderServicesVersion >= AutoloaderServicesVersion.ObtainLocalizations)
            {
                if (this.UseWCF(UpdateServer))
                {
                    return (AutoloaderReturnCode)this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).DownloadListOfLocalizationDBEntries(out data);
                }

                return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).DownloadListOfLocalizationDBEntries(out data);
            }

            data = null;
            return AutoloaderReturnCode.IncompatibleVersion;
        }

        public AutoloaderReturnCode GetServerManifest(ref string serverManifest, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode ret = AutoloaderReturnCode.Success;

            bool temp = true;

            // Same download gate as GetServerManifestForUser; temp receives whether the server
            // currently allows downloads, and a false value yields ServerUpdating with
            // serverManifest cleared.
            ret = this.CanAutoloaderDownload(UpdateServer, SessionID, out temp);
            if (ret == AutoloaderReturnCode.Success)
            {
                if (temp)
                {
                    if (this.UseWCF(UpdateServer))
                    {
                        ret = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerManifest(ref serverManifest);
                    }
                    else
                    {
                        ret = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerManifest(ref serverManifest);
                    }
                }
                else
                {
                    serverManifest = null;
                    ret = AutoloaderReturnCode.ServerUpdating;
                }
            }

            return ret;
        }
        /// <summary>
        /// The fileName argument is forwarded unchanged to name the zipped manifest; the manifest
        /// text comes back through the ref parameter.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerZippedManifest(ref serverManifest, fileName);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerZippedManifest(ref serverManifest, fileName);
        }
        /// <summary>
        /// The server fills three ref values, the manifest, the configurator path and the
        /// configurator version ID, from the configurator ID string and the two version numbers
        /// supplied.
        /// </summary>
        public AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerConfiguratorManifest(ref manifest, ref configuratorPath, ref configuratorVersionID, configuratorID, configuratorVersion, pkVersion);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerConfiguratorManifest(ref manifest, ref configuratorPath, ref configuratorVersionID, configuratorID, configuratorVersion, pkVersion);
        }
        /// <summary>
        /// The configurator version, configurator ID and PK version are forwarded in the same order
        /// on both transports; the manifest text returns through serverPKManifest.
        /// </summary>
        public AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion);
        }
        /// <summary>
        /// sBrand is forwarded as the last argument on both transports; the other inputs match
        /// GetServerPKManifest.
        /// </summary>
        public AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerUnzippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerUnzippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
        }
        public AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerZippedPKPatchManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerZippedPKPatchManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
        }
        public AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerZippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerZippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
        }

        /// <summary>
        /// The server writes the file size into the ref parameter; the WCF result is cast as well,
        /// which leaves an AutoloaderReturnCode unchanged.
        /// </summary>
        public AutoloaderReturnCode GetFileSize(ref Int32 size, string filename, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return (AutoloaderReturnCode)this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetFileSize(ref size, filename);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetFileSize(ref size, filename);
        }

        /// <summary>
        /// The chunk count for the named file returns through totalChunk; nothing here checks it,
        /// so a zero or negative count reaches the caller as sent.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return (AutoloaderReturnCode)this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetTotalFileChunk(ref totalChunk, filename);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetTotalFileChunk(ref totalChunk, filename);
        }

        #region GetTotalFileChunkForSQLToAccess tier auto-generated methods

        /// <summary>
        /// Both transports call the second revision of the server operation; totalChunk and the
        /// Base64 flag are both set by the server.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, out bool Base64)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetTotalFileChunkForSQLToAccess2(ref totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version, out Base64);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetTotalFileChunkForSQLToAccess2(ref totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version, out Base64);
        }

        #endregion GetTotalFileChunkForSQLToAccess tier auto-generated methods

        #region GetListOfXMLRowUpdates2 tier auto-generated methods

        /// <summary>
        /// UTF8WithBOM selects GetListOfXMLRowUpdates2 when true and the original
        /// GetListOfXMLRowUpdates when false, and the same choice is made on both transports. The
        /// proxy is held in a local so it is built once before the branch; the table version range
        /// is forwarded unchanged.
        /// </summary>
        public AutoloaderReturnCode GetListOfXMLRowUpdates2(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID, bool UTF8WithBOM)
        {
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfProxy = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                if (UTF8WithBOM)
                {
                    return wcfProxy.GetListOfXMLRowUpdates2(ref IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
                }
                else
                {
                    return wcfProxy.GetListOfXMLRowUpdates(ref IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
                }
            }

            AutoloaderServices sProxy = this.CreateAutoloaderServices(UpdateServer, SessionID);
            if (UTF8WithBOM)
            {
                return (AutoloaderReturnCode)sProxy.GetListOfXMLRowUpdates2(ref IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
            }
            else
            {
                return (AutoloaderReturnCode)sProxy.GetListOfXMLRowUpdates(ref IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
            }
        }

        #endregion GetListOfXMLRowUpdates2 tier auto-generated methods

        /// <summary>
        /// Asks for the MTOM client so the chunk travels as a binary attachment and arrives as a
        /// byte array through the out parameter. The SOAP path receives Base64 text and decodes it
        /// here, so both paths return raw bytes; for example, "AAEC" decodes to the three bytes 0,
        /// 1 and 2. Convert.FromBase64String throws ArgumentNullException on null and
        /// FormatException on text that is not Base64.
        /// </summary>
        public byte[] GetFileChunk(string fileName, Int32 offset, Int32 length, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfClient = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);

                byte[] buffer = null;
                wcfClient.GetFileChunk(fileName, offset, length, out buffer);
                return buffer;
            }

            return Convert.FromBase64String(this.CreateAutoloaderServices(UpdateServer, SessionID).GetFileChunk(fileName, offset, length));
        }
        /// <summary>
        /// Fetches a whole file by name with no offset or length; like GetFileChunk it uses MTOM on
        /// WCF and Base64 decoding on SOAP.
        /// </summary>
        public byte[] GetFileChunkNZip(string fileName, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfClient = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);

                byte[] buffer = null;
                wcfClient.GetFileChunkNZip(fileName, out buffer);
                return buffer;
            }

            return Convert.FromBase64String(this.CreateAutoloaderServices(UpdateServer, SessionID).GetFileChunkNZip(fileName));
        }

        #region GetXMLFileChunkFromSQLToAccess hierarchy auto-generated methods

        /// <summary>
        /// WCF returns the bytes directly from the second revision of the operation, while SOAP
        /// returns Base64 text decoded here; ChunkNumber and the Base64 flag are forwarded to the
        /// server on both paths.
        /// </summary>
        public byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, string TableName, bool IsForInternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, bool Base64)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, true).GetSqlToAccessFileFileChunkNZip2(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, ChunkNumber, Base64);
            }

            return Convert.FromBase64String(this.CreateAutoloaderServices(UpdateServer, SessionID).GetSqlToAccessFileFileChunkNZip2(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, ChunkNumber, Base64));
        }

        #endregion GetXMLFileChunkFromSQLToAccess hierarchy auto-generated methods

        #region GetSqlToAccessIncrementalUpdateChunkNZipFromServer hierarchy auto-generated methods

        /// <summary>
        /// Same transport split as GetSqlToAccessFileChunkNZipFromServer, keyed by update ID and
        /// chunk number instead of table details.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, bool Base64)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, true).GetSqlToAccessIncrementalUpdateChunkNZip2(UpdateID, ChunkNumber, Base64);
            }

            return Convert.FromBase64String(this.CreateAutoloaderServices(UpdateServer, SessionID).GetSqlToAccessIncrementalUpdateChunkNZip2(UpdateID, ChunkNumber, Base64));
        }

        #endregion GetSqlToAccessIncrementalUpdateChunkNZipFromServer hierarchy auto-generated methods

        #region GetSqlToAccessIncrementalUpdateNoChunkNZip hierarchy auto-generated methods

        /// <summary>
        /// Unlike the chunk methods this uses the text client, because the operation returns a
        /// string on both transports. The string is turned into bytes with ASCII encoding, one byte
        /// per character, so "AB" becomes 65 and 66 and any character above 127 becomes the byte
        /// for '?'. A null string gives a null array.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, string UpdateServer, string SessionID)
        {
            byte[] result = null;

            string temp = null;
            if (this.UseWCF(UpdateServer))
            {
                temp = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID);
            }
            else
            {
                temp = this.CreateAutoloaderServices(UpdateServer, SessionID).GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID);
            }
            if (temp != null)
            {
                result = (new System.Text.ASCIIEncoding()).GetBytes(temp);
            }

            return result;

        }

        #endregion GetSqlToAccessIncrementalUpdateNoChunkNZip hierarchy auto-generated methods

        /// <summary>
        /// FileZipType goes to the server and comes back through ref, reporting the compression
        /// used for the chunk at index; revision 3 of the operation is called on both transports,
        /// with MTOM on WCF and Base64 decoding on SOAP.
        /// </summary>
        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfClient = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);

                byte[] buffer = null;
                wcfClient.GetFileChunkNCompress3(fileName, index, ref FileZipType, out buffer);
                return buffer;
            }

            return Convert.FromBase64String(this.CreateAutoloaderServices(UpdateServer, SessionID).GetFileChunkNCompress3(fileName, index, ref FileZipType));
        }

        /// <summary>
        /// The database version comes back through dbVersion; on failure the value the caller
        /// passed in is left as the service leaves it.
        /// </summary>
        public AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref Int32 dbVersion, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCurrentCenterpointDBVersion(ref dbVersion);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCurrentCenterpointDBVersion(ref dbVersion);
        }
        /* END AutoloaderServices Code */

        /* Begin SecureServices Code */
        public AutoloaderReturnCode GetCenterpointDBPassword(out string Password, string SessionID)
        {
            // Password starts empty so the caller has a defined value when no secure server
            // responds. This call does not use an update server; CreateSecureServices locates one
            // through FindBestServer and sends SessionID in the SOAP header, and NetworkProblems
            // is returned when none answers.
            Password = string.Empty;
            sSecureServices.SecureServices ws = this.CreateSecureServices(SessionID);

            if (ws != null)
            {
                return (AutoloaderReturnCode)ws.GetCenterpointDBPassword(out Password);
            }

            return AutoloaderReturnCode.NetworkProblems;
        }

        /// <summary>
        /// Unlike GetCenterpointDBPassword this goes to the update server given, through the usual
        /// WCF or SOAP choice.
        /// </summary>
        public AutoloaderReturnCode GetReportingDBPassword(out string Password, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetReportingDBPassword(out Password);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetReportingDBPassword(out Password);
        }

        /// <summary>
        /// Passes a serialized input string through and returns the serialized output from the same
        /// server unchanged.
        /// </summary>
        public AutoloaderReturnCode GetAdditionalInformationNeededForManifestProcessing(string SerializedInputs, out string SerializedOutputs, string updateServer, string sessionID)
        {
            AutoloaderReturnCode returnValue;

            if (this.UseWCF(updateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(updateServer, sessionID, false).GetAdditionalInformationNeededForManifestProcessing(SerializedInputs, out SerializedOutputs);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(updateServer, sessionID).GetAdditionalInformationNeededForManifestProcessing(SerializedInputs, out SerializedOutputs);
            }

            return returnValue;
        }



        /// <summary>
        /// Two separate result codes come back, one for the reporting version and one for the
        /// vendor list. Both locals start as InvalidSessionID, so a code the service does not
        /// overwrite reaches the caller as InvalidSessionID. The SOAP path uses the proxy's own
        /// enum and converts each code by numeric value; reportingVersion and vendorBackendNames
        /// are passed straight through by ref.
        /// </summary>
        public void GetReportingDBVersionAndPKVendors(ref AutoloaderReturnCode reportingReturnCode, ref int reportingVersion, ref AutoloaderReturnCode vendorReturnCode, ref string[] vendorBackendNames, string updateServer, string sessionID)
        {
            if (this.UseWCF(updateServer))
            {
                AutoloaderReturnCode tempReportingReturnCode = AutoloaderReturnCode.InvalidSessionID;
                AutoloaderReturnCode tempVendorReturnCode = AutoloaderReturnCode.InvalidSessionID;
                this.CreateAutoloaderServicesWCF(updateServer, sessionID, false).GetReportingDBVersionAndPKVendors(ref tempReportingReturnCode, ref reportingVersion, ref tempVendorReturnCode, ref vendorBackendNames);
                reportingReturnCode = tempReportingReturnCode;
                vendorReturnCode = tempVendorReturnCode;
            }
            else
            {
                sAutoloader.ReturnCodes returnCodeReporting = sAutoloader.ReturnCodes.InvalidSessionID;
                sAutoloader.ReturnCodes returnCodeVendor = sAutoloader.ReturnCodes.InvalidSessionID;

                this.CreateAutoloaderServices(updateServer, sessionID).GetReportingDBVersionAndPKVendors(ref returnCodeReporting, ref reportingVersion, ref returnCodeVendor, ref vendorBackendNames);
                reportingReturnCode = (AutoloaderReturnCode)returnCodeReporting;
                vendorReturnCode = (AutoloaderReturnCode)returnCodeVendor;
            }


        }
        /* End SecureServices Code */

        /* Begin SecureServices  Hierarchical Code */

        public AutoloaderReturnCode GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, Guid configuratorID, Guid UserID, string UpdateServer, string SessionID)
        {
            // The configurator version and its working path return through the two ref parameters
            // for the given configurator and user.
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCurrentConfiguratorVersion(ref configuratorVersion, ref workingPath, configuratorID, UserID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCurrentConfiguratorVersion(ref configuratorVersion, ref workingPath, configuratorID, UserID);
        }

        /// <summary>
        /// Both transports call revision 2 of the operation with a fixed true as the last argument;
        /// CheckTestPK is forwarded as given.
        /// </summary>
        public AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, Guid configuratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCurrentPKVersion2(ref pkVersion, configuratorID, UserID, CheckTestPK, true);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCurrentPKVersion2(ref pkVersion, configuratorID, UserID, CheckTestPK, true);
        }

        /// <summary>
        /// The server fills five ref values in one call: configurator version, working path, PK
        /// version, the all-brands flag and the array of brand numbers.
        /// </summary>
        public AutoloaderReturnCode GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion,
            ref bool UserHasAccessToAllBrands, ref Int32[] UserBrands, Guid ConfiguratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCurrentConfiguratorPKInformation(ref configuratorVersion, ref workingPath, ref pkVersion, ref UserHasAccessToAllBrands, ref UserBrands, ConfiguratorID, UserID, CheckTestPK);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCurrentConfiguratorPKInformation(ref configuratorVersion, ref workingPath, ref pkVersion, ref UserHasAccessToAllBrands, ref UserBrands, ConfiguratorID, UserID, CheckTestPK);
        }

        /// <summary>
        /// The serialized brand version list is sent and returned through the same ref string.
        /// </summary>
        public AutoloaderReturnCode GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCurrentTransformationPKInformation(ref SerializedSynchronizedPKBrandVersionInfoList);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCurrentTransformationPKInformation(ref SerializedSynchronizedPKBrandVersionInfoList);
        }

        public AutoloaderReturnCode GetPKVersion2(ref string VersionXML, Guid versionID, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetPKVersion2(ref VersionXML, versionID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetPKVersion2(ref VersionXML, versionID);
        }

        /// <summary>
        /// UTF8WithBOM selects GetVersionID3 when true and GetVersionID2 when false, on both
        /// transports; the four XML strings are filled by the server through ref.
        /// </summary>
        public AutoloaderReturnCode GetVersionID3(Guid configuratorID, Int32 configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, string UpdateServer, string SessionID, ref string PKDependenciesXML, bool UTF8WithBOM)
        {
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfProxy = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                if (UTF8WithBOM)
                {
                    return wcfProxy.GetVersionID3(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref PKDLLVersionsXML, ref PKDependenciesXML);
                }
                else
                {
                    return wcfProxy.GetVersionID2(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref PKDLLVersionsXML, ref PKDependenciesXML);
                }
            }

            AutoloaderServices sProxy = this.CreateAutoloaderServices(UpdateServer, SessionID);
            if (UTF8WithBOM)
            {
                return (AutoloaderReturnCode)sProxy.GetVersionID3(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref PKDLLVersionsXML, ref PKDependenciesXML);
            }
            else
            {
                return (AutoloaderReturnCode)sProxy.GetVersionID2(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref PKDLLVersionsXML, ref PKDependenciesXML);
            }

        }

        /// <summary>
        /// The serialized input string is forwarded and the serialized output comes back through
        /// ref.
        /// </summary>
        public AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetPKVersionInformation(InputParams, ref OutputParams);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetPKVersionInformation(InputParams, ref OutputParams);
        }

        /// <summary>
        /// Same UTF8WithBOM selection as GetVersionID3: GetPKDLLList2 when true, GetPKDLLList when
        /// false.
        /// </summary>
        public AutoloaderReturnCode GetPKDLLList2(string InputParams, ref string OutputParams, string UpdateServer, string SessionID, bool UTF8WithBOM)
        {
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfProxy = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                if (UTF8WithBOM)
                {
                    return wcfProxy.GetPKDLLList2(InputParams, ref OutputParams);
                }
                else
                {
                    return wcfProxy.GetPKDLLList(InputParams, ref OutputParams);
                }
            }


            AutoloaderServices sProxy = this.CreateAutoloaderServices(UpdateServer, SessionID);

            if (UTF8WithBOM)
            {
                return (AutoloaderReturnCode)sProxy.GetPKDLLList2(InputParams, ref OutputParams);
            }
            else
            {
                return (AutoloaderReturnCode)sProxy.GetPKDLLList(InputParams, ref OutputParams);
            }
        }

        /// <summary>
        /// The serialized brand versions come back through sBrandVersionsSerial for the
        /// configurator, PK version and user given.
        /// </summary>
        public AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, Guid gConfiguratorID, Int32 iPKVersion, Guid gUserID, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetBrandVersions(ref sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetBrandVersions(ref sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID);
        }

        /// <summary>
        /// The name for applicationID is returned through the ref string.
        /// </summary>
        public AutoloaderReturnCode GetApplicationName(ref string applicationName, Guid applicationID, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetApplicationName(ref applicationName, applicationID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetApplicationName(ref applicationName, applicationID);
        }

        /* End SecureServices  Hierarchical Code */


        public string GetFile(string fileName, string UpdateServer, string SessionID)
        {
            // Returns the service's string result directly; there is no return code to convert on
            // either path.
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetFile(fileName);
            }
            return this.CreateAutoloaderServices(UpdateServer, SessionID).GetFile(fileName);
        }

        /// <summary>
        /// This overload sends one serialized parameter string to AddMachineInfoWithParams; the
        /// overload below sends the fields separately to AddMachineInfo2.
        /// </summary>
        public AutoloaderReturnCode AddMachineInfo(string UpdateServer, string SessionID, string InputParams)
        {
            AutoloaderReturnCode returnValue;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).AddMachineInfoWithParams(InputParams);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).AddMachineInfoWithParams(InputParams);
            }

            return returnValue;
        }

        /// <summary>
        /// Machine identity, name, description and internal address are forwarded as individual
        /// arguments.
        /// </summary>
        public AutoloaderReturnCode AddMachineInfo(Guid userID, Guid machineID, string machineName, string machineInfo, string UpdateServer, string SessionID, string internalIPAddress)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).AddMachineInfo2(userID, machineID, machineName, machineInfo, internalIPAddress);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).AddMachineInfo2(userID, machineID, machineName, machineInfo, internalIPAddress);
        }

        /// <summary>
        /// Records download status, average transfer rate, error detail, cache role and upgrader
        /// version for one user and machine.
        /// </summary>
        public AutoloaderReturnCode AddDownloadInfo(Guid userID, Guid machineID, Int32 autoloaderStatus, float avgTransferRate, string UpdateServer, string SessionID, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
        }

        /// <summary>
        /// The configurator data is returned as a string array through ref.
        /// </summary>
        public AutoloaderReturnCode GetServerConfigurator(ref string[] data, Guid configuratorID, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return (AutoloaderReturnCode)this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerConfigurator(ref data, configuratorID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerConfigurator(ref data, configuratorID);
        }

        /// <summary>
        /// Returns the service's boolean answer for the whole array; the autoloderFiles flag is
        /// forwarded unchanged.
        /// </summary>
        public bool AreFilesExist(string[] arFiles, bool autoloderFiles, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).AreFilesExist(arFiles, autoloderFiles);
            }

            return this.CreateAutoloaderServices(UpdateServer, SessionID).AreFilesExist(arFiles, autoloderFiles);
        }

        /// <summary>
        /// Returns the configurator list for UserID as a string array through ref.
        /// </summary>
        public AutoloaderReturnCode GetServerConfigurators(ref string[] data, Guid UserID, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetServerConfigurators(ref data, UserID);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetServerConfigurators(ref data, UserID);
        }

        /// <summary>
        /// The ticket string returns through ref from the update server.
        /// </summary>
        public AutoloaderReturnCode GetAuthenticationTicket(ref string ticket, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetAuthenticationTicket(ref ticket);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetAuthenticationTicket(ref ticket);
        }

        /// <summary>
        /// Two parallel arrays return through ref, file names and their versions.
        /// </summary>
        public AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetListOfAutoloaderFilesWithVersions(ref AutoloaderFiles, ref Versions);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetListOfAutoloaderFilesWithVersions(ref AutoloaderFiles, ref Versions);
        }

        /// <summary>
        /// Static, so it works without an instance, session ID or cookie, and it always builds a
        /// SOAP proxy even when the address ends in .svc. The newer GetAutoloaderFilesInfo call is
        /// tried first; any exception from it, or a non-Success code, leads to the older
        /// GetListOfAutoloaderFilesWithVersions call.
        /// </summary>
        public static AutoloaderReturnCode AutoloaderUpdaterGetAutoloaderFilesInfo(out List<AutoloaderFile> AutoloaderFiles, string UpdateServer)
        {
            AutoloaderServices sProxy = new AutoloaderServices();
            sProxy.Url = UpdateServer;
            string serializedAutoloaderFiles = string.Empty;
            AutoloaderFiles = null;

            AutoloaderReturnCode returnValue;
            try
            {
                // The empty string is sent as the input parameter; on Success the serialized reply
                // is parsed into the output list by AutoloaderFile.LoadListSerialization.
                returnValue = (AutoloaderReturnCode)sProxy.GetAutoloaderFilesInfo(string.Empty, out serializedAutoloaderFiles);
                if (returnValue == AutoloaderReturnCode.Success)
                {
                    AutoloaderFiles = AutoloaderFile.LoadListSerialization(serializedAutoloaderFiles);
                }
            }
            catch
            {
                // Swallowing the exception here turns it into SystemError, which sends control to
                // the fallback call below.
                returnValue = AutoloaderReturnCode.SystemError;
            }

            if (returnValue != AutoloaderReturnCode.Success)
            {
                //Might be an old app point us to AutoloaderServices instead to get the version
                string[] autoloaderFilesArray = null;
                string[] versionArray = null;
                // This fallback call is outside the try block, so an exception from it propagates
                // to the caller. On a non-Success result AutoloaderFiles stays null.
                returnValue = (AutoloaderReturnCode)sProxy.GetListOfAutoloaderFilesWithVersions(ref autoloaderFilesArray, ref versionArray);
                if (returnValue == AutoloaderReturnCode.Success)
                {
                    AutoloaderFiles = new List<AutoloaderFile>();
                    // The two arrays are read as parallel: versionArray[i] is taken for each index
                    // of autoloaderFilesArray. The older call supplies no modification date, so
                    // DateTime.MinValue is stored; two names and two versions give two entries.
                    for (int i = 0; i < autoloaderFilesArray.Length; i++)
                    {
                        AutoloaderFiles.Add(new AutoloaderFile(autoloaderFilesArray[i], versionArray[i], DateTime.MinValue));
                    }
                }
            }

            return returnValue;
        }

        public AutoloaderReturnCode DownloadApplicationInstaller(int ApplicationID, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog, int TotalFileChunks, string ApplicationName)
        {
            // The initial code is replaced by the helper's result once the download finishes.
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.AccessServerDatabaseError;

            //Create the information to send into the thread
            DownloadApplicationInstallHelper helper = new DownloadApplicationInstallHelper();
            // The helper carries the inputs to the worker and brings the results back, since a
            // thread pool callback takes a single object.
            helper.ApplicationID = ApplicationID;
            helper.PathToSaveFileTo = pathToSaveFileTo;
            helper.SessionID = SessionID;
            helper.UpdateServer = UpdateServer;
            helper.TotalFileChunks = TotalFileChunks;
            helper.ApplicationName = ApplicationName;

            fileName = null;
            zipFileName = null;

            //Should the update status form be showed
            if (UseThreadedDialog)
            {
                helper.ApplicationDownloadStatus = new ApplicationInstallerDownloadStatus();
                // The form is created on the calling thread before the worker starts, so the
                // worker can marshal its progress updates onto that form's UI thread.
                ThreadPool.QueueUserWorkItem(new WaitCallback(DownloadApplicationInstallerThread), helper); //Start a thread to run the actual downloading
                helper.ApplicationDownloadStatus.ShowDialog(); //Show the download status form, window closes when thread is done
                // Reached only after the dialog closes; the field is then cleared so nothing else
                // refers to the disposed form.
                helper.ApplicationDownloadStatus.Dispose();
                helper.ApplicationDownloadStatus = null;
            }
            else
            {
                // Without a dialog the download runs synchronously on the calling thread, and the
                // status form stays null, so each UI call in the worker is skipped.
                DownloadApplicationInstallerThread(helper);
            }

            //Get the process results
            returnValue = helper.ReturnCode;
            fileName = helper.FileName;
            zipFileName = helper.ZipFileName;
            // A worker exception is rethrown here as a plain Exception whose message joins the
            // original message, source and stack trace with newlines; the original exception type
            // and object are not carried along.
            if (helper.Exception != null)
            {
                throw new Exception(helper.Exception.Message + Environment.NewLine + helper.Exception.Source + Environment.NewLine + helper.Exception.StackTrace);
            }

            return returnValue;
        }

        /// <summary>
        /// Runs either on a thread pool thread or inline. It records its outcome in the helper
        /// instead of returning it, and its finally block sends the terminate request so the dialog
        /// in DownloadApplicationInstaller can close and its ShowDialog call can return.
        /// </summary>
        private void DownloadApplicationInstallerThread(object downloadApplicationInstallHelper)
        {
            DownloadApplicationInstallHelper helper = (DownloadApplicationInstallHelper)downloadApplicationInstallHelper;

            // The delegates stay null when no form exists; each later use is guarded by a null
            // check on the form, so they are never invoked while null.
            ApplicationInstallerDownloadStatus.NoParameterDelegate initializeDelegate = null;
            ApplicationInstallerDownloadStatus.NoParameterDelegate terminateDelegate = null;
            ApplicationInstallerDownloadStatus.UpdateControlDelegateInt setMaxDelegate = null;
            ApplicationInstallerDownloadStatus.UpdateControlDelegateInt setCurrentValueDelegate = null;
            ApplicationInstallerDownloadStatus.UpdateControlDelegateInt setMinDelegate = null;

            if (helper.ApplicationDownloadStatus != null)
            {
                initializeDelegate = new ApplicationInstallerDownloadStatus.NoParameterDelegate(helper.ApplicationDownloadStatus.InitializeByDelegateOnly);
                terminateDelegate = new ApplicationInstallerDownloadStatus.NoParameterDelegate(helper.ApplicationDownloadStatus.TerminateByDelegateOnly);
                setMaxDelegate = new ApplicationInstallerDownloadStatus.UpdateControlDelegateInt(helper.ApplicationDownloadStatus.SetMax);
                setCurrentValueDelegate = new ApplicationInstallerDownloadStatus.UpdateControlDelegateInt(helper.ApplicationDownloadStatus.SetCurrentValue);
                setMinDelegate = new ApplicationInstallerDownloadStatus.UpdateControlDelegateInt(helper.ApplicationDownloadStatus.SetMin);
            }

            try
            {
                //Give the status form up to two seconds to create its UI
                if (helper.ApplicationDownloadStatus != null)
                {
                    // After the wait, initialization is requested whether or not UICreated ever
                    // became true.
                    for (int wait = 0; wait < 20; wait++)
                    {
                        if (helper.ApplicationDownloadStatus.UICreated)
                        {
                            break;
                        }
                        Thread.Sleep(100);
                    }
                }

                if (helper.ApplicationDownloadStatus != null)
                {
                    ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, initializeDelegate, null);
                }

                // Path.GetFileName drops any directory part, so "Apps\Setup.msi" becomes
                // "Setup.msi"; that bare name is used for the files written below.
                string applicationFileName = Path.GetFileName(helper.ApplicationName);
                IAutoloaderServicesWCF wcfProxy = null;
                AutoloaderServices sProxy = null;
                // One proxy is created for the whole download and reused for every chunk request.
                if (this.UseWCF(helper.UpdateServer))
                {
                    wcfProxy = this.CreateAutoloaderServicesWCF(helper.UpdateServer, helper.SessionID, false);
                }
                else
                {
                    sProxy = this.CreateAutoloaderServices(helper.UpdateServer, helper.SessionID);
                }

                // GetTempFileName creates an empty file under the temp folder; SaveFile appends
                // each decoded chunk to it, and it is not removed here afterwards.
                string tempFile = Path.GetTempFileName();

                // A chunk count of zero or less ends with SystemError without requesting any
                // chunk, and the progress bar is never set up.
                if (helper.TotalFileChunks > 0)
                {
                    if (helper.ApplicationDownloadStatus != null)
                    {
                        // Minimum 1 and maximum TotalFileChunks let the bar position equal the
                        // chunk number; with 4 chunks the bar moves through 1, 2, 3 and 4.
                        ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, setMinDelegate, 1);
                        ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, setMaxDelegate, helper.TotalFileChunks);
                    }

                    // The extension is replaced by ".zip", so "Setup.msi" becomes "Setup.zip";
                    // only the zip name is written to disk by this method.
                    helper.ZipFileName = applicationFileName.Replace(Path.GetExtension(applicationFileName), ".zip");

                    //Remove anything left from a previous download
                    if (File.Exists(helper.PathToSaveFileTo + "\\" + applicationFileName))
                    {
                        File.Delete(helper.PathToSaveFileTo + "\\" + applicationFileName);
                    }
                    if (File.Exists(helper.PathToSaveFileTo + "\\" + helper.ZipFileName))
                    {
                        File.Delete(helper.PathToSaveFileTo + "\\" + helper.ZipFileName);
                    }

                    // Chunks are numbered from 1 through TotalFileChunks inclusive and must be
                    // fetched in order, because SaveFile appends each one to the end of the temp
                    // file.
                    for (int chunk = 1; chunk <= helper.TotalFileChunks; chunk++)
                    {
                        string chunkData;
                        if (this.UseWCF(helper.UpdateServer))
                        {
                            chunkData = wcfProxy.GetFileChunkForApplicationInstall(helper.ApplicationID, chunk);
                        }
                        else
                        {
                            chunkData = sProxy.GetFileChunkForApplicationInstall(helper.ApplicationID, chunk);
                        }

                        // A null or empty chunk stops the download with ServerError; the finally
                        // block still closes the dialog, the temp file keeps whatever was already
                        // appended, and nothing is copied to the destination.
                        if (chunkData != null && chunkData.Length > 0)
                        {
                            this.SaveFile(tempFile, Convert.FromBase64String(chunkData));
                        }
                        else
                        {
                            helper.ReturnCode = AutoloaderReturnCode.ServerError;
                            return;
                        }

                        if (helper.ApplicationDownloadStatus != null)
                        {
                            ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, setCurrentValueDelegate, chunk);
                        }
                    }

                    // File.Copy is called without overwrite, so it throws IOException if the
                    // target exists; the deletions above clear it first. FileName is set to the
                    // name without ".zip", while the file written is the zip.
                    File.Copy(tempFile, helper.PathToSaveFileTo + "\\" + helper.ZipFileName);
                    helper.FileName = applicationFileName;
                    helper.ReturnCode = AutoloaderReturnCode.Success;
                }
                else
                {
                    helper.ReturnCode = AutoloaderReturnCode.SystemError;
                }
            }
            catch (Exception ex)
            {
                // Recording the exception lets the caller rethrow it on its own thread; an
                // exception left unhandled on a thread pool thread would end the process.
                helper.Exception = ex;
                helper.ReturnCode = AutoloaderReturnCode.SystemError;
            }
            finally
            {
                // Runs on every exit, including the early return for an empty chunk and the
                // exception path, so the dialog is always asked to close when one exists.
                if (helper.ApplicationDownloadStatus != null)
                {
                    ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, terminateDelegate, null);
                }
            }
        }

        /// <summary>
        /// Data passed between DownloadApplicationInstaller and its worker. The caller reads
        /// ReturnCode, FileName, ZipFileName and Exception only after the worker has finished,
        /// either when ShowDialog returns or when the synchronous call completes.
        /// </summary>
        private class DownloadApplicationInstallHelper
        {
            int m_iApplicationID;

            string m_sZipFileName;
            string m_sFileName;

            string m_sPathToSaveFileTo;

            string m_sSessionID;
            string m_sUpdateServer;

            Exception m_eException;

            AutoloaderReturnCode m_eReturnCode;

            /// <summary>
            /// Null when no dialog is shown; the worker checks it before every UI call.
            /// </summary>
            ApplicationInstallerDownloadStatus m_oApplicationInstallerDownloadStatus;
            public ApplicationInstallerDownloadStatus ApplicationDownloadStatus
            {
                get { return this.m_oApplicationInstallerDownloadStatus; }
                set { this.m_oApplicationInstallerDownloadStatus = value; }
            }

            public int ApplicationID
            {
                get { return this.m_iApplicationID; }
                set { this.m_iApplicationID = value; }
            }

            public string UpdateServer
            {
                get { return this.m_sUpdateServer; }
                set { this.m_sUpdateServer = value; }
            }

            public string SessionID
            {
                get { return this.m_sSessionID; }
                set { this.m_sSessionID = value; }
            }

            public string PathToSaveFileTo
            {
                get { return this.m_sPathToSaveFileTo; }
                set { this.m_sPathToSaveFileTo = value; }
            }

            public string FileName
            {
                get { return this.m_sFileName; }
                set { this.m_sFileName = value; }
            }

            public string ZipFileName
            {
                get { return this.m_sZipFileName; }
                set { this.m_sZipFileName = value; }
            }

            public Exception Exception
            {
                get { return this.m_eException; }
                set { this.m_eException = value; }
            }

            public AutoloaderReturnCode ReturnCode
            {
                get { return this.m_eReturnCode; }
                set { this.m_eReturnCode = value; }
            }

            /// <summary>
            /// Defaults to 0, which makes the worker return SystemError if the caller never sets a
            /// positive count.
            /// </summary>
            int m_iTotalFileChunks = 0;
            public int TotalFileChunks
            {
                get { return this.m_iTotalFileChunks; }
                set { this.m_iTotalFileChunks = value; }
            }

            string m_sApplicationName;
            public string ApplicationName
            {
                get { return this.m_sApplicationName; }
                set { this.m_sApplicationName = value; }
            }


        }


        /// <summary>
        /// Known older servers fall through to the original operation on either transport; a server
        /// below DotNetFrameworkInstallChanges gets GetRequiredDotNetVersions, while an unknown
        /// version gets GetRequiredDotNetVersions2.
        /// </summary>
        public AutoloaderReturnCode GetRequiredDotNetVersions(string UpdateServer, string SessionID, out string VersionData)
        {
            //Check to see if we are using a newer version of the services web that supports this function
            if (!this.m_eAutoloaderServicesVersion.HasValue ||
                this.m_eAutoloaderServicesVersion >= AutoloaderServicesVersion.DotNetFrameworkInstallChanges)
            {
                if (this.UseWCF(UpdateServer))
                {
                    //Use the new WCF web service
                    return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetRequiredDotNetVersions2(out VersionData);
                }

                //Use the new web service
                return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetRequiredDotNetVersions2(out VersionData);
            }

            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetRequiredDotNetVersions(out VersionData);
            }

            //Old way
            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetRequiredDotNetVersions(out VersionData);
        }

        /// <summary>
        /// Same structure as DownloadApplicationInstaller, but the chunk count and installer file
        /// name come from the server instead of from the caller.
        /// </summary>
        public AutoloaderReturnCode DownloadDotNetFrameworkInstaller(string DotNetVersion, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.AccessServerDatabaseError;

            //Create the information to send into the thread
            DownloadDotNetFrameworkHelper helper = new DownloadDotNetFrameworkHelper();
            helper.DotNetVersion = DotNetVersion;
            helper.PathToSaveFileTo = pathToSaveFileTo;
            helper.SessionID = SessionID;
            helper.UpdateServer = UpdateServer;

            fileName = null;
            zipFileName = null;

            //Should the update status form be showed
            if (UseThreadedDialog)
            {
                // The status form receives the requested version string when it is created on the
                // calling thread.
                helper.DotNetUpdateStatus = new DotNetUpdateStatus(helper.DotNetVersion);
                ThreadPool.QueueUserWorkItem(new WaitCallback(DownloadDotNetFrameworkInstallerThread), helper); //Start a thread to run the actual downloading
                helper.DotNetUpdateStatus.ShowDialog(); //Show the download status form, window closes when thread is done
                helper.DotNetUpdateStatus.Dispose();
                helper.DotNetUpdateStatus = null;
            }
            else
            {
                // Inline execution leaves DotNetUpdateStatus null, so the worker makes no UI
                // calls.
                DownloadDotNetFrameworkInstallerThread(helper);
            }

            //Get the process results
            returnValue = helper.ReturnCode;
            fileName = helper.FileName;
            zipFileName = helper.ZipFileName;
            if (helper.Exception != null)
            {
                // Rethrown as a plain Exception with message, source and stack trace joined by
                // newlines, as in DownloadApplicationInstaller.
                throw new Exception(helper.Exception.Message + Environment.NewLine + helper.Exception.Source + Environment.NewLine + helper.Exception.StackTrace);
            }

            return returnValue;
        }

        /// <summary>
        /// Worker for the framework download: it asks the server for the chunk count, file name and
        /// file ID, appends each chunk to a temp file, then copies the result into place, recording
        /// the outcome in the helper.
        /// </summary>
        private void DownloadDotNetFrameworkInstallerThread(object downloadDotNetFrameworkHelper)
        {
            DownloadDotNetFrameworkHelper helper = (DownloadDotNetFrameworkHelper)downloadDotNetFrameworkHelper;

            DotNetUpdateStatus.NoParameterDelegate initializeDelegate = null;
            DotNetUpdateStatus.NoParameterDelegate terminateDelegate = null;
            DotNetUpdateStatus.UpdateControlDelegateInt setMaxDelegate = null;
            DotNetUpdateStatus.UpdateControlDelegateInt setCurrentValueDelegate = null;
            DotNetUpdateStatus.UpdateControlDelegateInt setMinDelegate = null;

            if (helper.DotNetUpdateStatus != null)
            {
                initializeDelegate = new DotNetUpdateStatus.NoParameterDelegate(helper.DotNetUpdateStatus.InitializeByDelegateOnly);
                terminateDelegate = new DotNetUpdateStatus.NoParameterDelegate(helper.DotNetUpdateStatus.TerminateByDelegateOnly);
                setMaxDelegate = new DotNetUpdateStatus.UpdateControlDelegateInt(helper.DotNetUpdateStatus.SetMax);
                setCurrentValueDelegate = new DotNetUpdateStatus.UpdateControlDelegateInt(helper.DotNetUpdateStatus.SetCurrentValue);
                setMinDelegate = new DotNetUpdateStatus.UpdateControlDelegateInt(helper.DotNetUpdateStatus.SetMin);
            }

            try
            {
                //Give the status form up to two seconds to create its UI
                if (helper.DotNetUpdateStatus != null)
                {
                    // Up to 20 checks 100 ms apart; initialization is requested afterwards whether
                    // or not the form reported its UI as created.
                    for (int wait = 0; wait < 20; wait++)
                    {
                        if (helper.DotNetUpdateStatus.UICreated)
                        {
                            break;
                        }
                        Thread.Sleep(100);
                    }
                }

                if (helper.DotNetUpdateStatus != null)
                {
                    DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, initializeDelegate, null);
                }

                string installerFileName = string.Empty;
                int fileID = 0;
                IAutoloaderServicesWCF wcfProxy = null;
                AutoloaderServices sProxy = null;
                // The transport is decided once here and reused for the count request and each
                // chunk request.
                bool useWCF = this.UseWCF(helper.UpdateServer);
                if (useWCF)
                {
                    wcfProxy = this.CreateAutoloaderServicesWCF(helper.UpdateServer, helper.SessionID, false);
                }
                else
                {
                    sProxy = this.CreateAutoloaderServices(helper.UpdateServer, helper.SessionID);
                }

                string tempFile = Path.GetTempFileName();

                int totalChunks;
                if (useWCF)
                {
                    // One call returns the number of chunks, the installer file name and a numeric
                    // file ID; chunks are then requested by that file ID, not by the version
                    // string.
                    totalChunks = wcfProxy.GetTotalFileChunksForDotNetFrameWork(helper.DotNetVersion, out installerFileName, out fileID);
                }
                else
                {
                    totalChunks = sProxy.GetTotalFileChunksForDotNetFrameWork(helper.DotNetVersion, out installerFileName, out fileID);
                }

                // Keeps only the file name part of whatever path the server returned.
                installerFileName = Path.GetFileName(installerFileName);

                if (totalChunks > 0)
                {
                    if (helper.DotNetUpdateStatus != null)
                    {
                        DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, setMinDelegate, 1);
                        DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, setMaxDelegate, totalChunks);
                    }

                    // Replace is case-sensitive, so "Installer.exe" becomes "Installer.zip", but a
                    // name without ".exe" is left unchanged and ZipFileName then equals
                    // installerFileName.
                    helper.ZipFileName = installerFileName.Replace(".exe", ".zip");

                    //Remove anything left from a previous download
                    if (File.Exists(helper.PathToSaveFileTo + "\\" + installerFileName))
                    {
                        File.Delete(helper.PathToSaveFileTo + "\\" + installerFileName);
                    }
                    if (File.Exists(helper.PathToSaveFileTo + "\\" + helper.ZipFileName))
                    {
                        File.Delete(helper.PathToSaveFileTo + "\\" + helper.ZipFileName);
                    }

                    // Chunks 1 through totalChunks are fetched in order and appended, as in the
                    // application installer download.
                    for (int chunk = 1; chunk <= totalChunks; chunk++)
                    {
                        string chunkData = null;
                        if (useWCF)
                        {
                            chunkData = wcfProxy.GetFileChunkForDotNetFrameWork(fileID, chunk);
                        }
                        else
                        {
                            chunkData = sProxy.GetFileChunkForDotNetFrameWork(fileID, chunk);
                        }

                        // A null or empty chunk ends the download with ServerError before anything
                        // is copied; the finally block still closes the dialog.
                        if (chunkData != null && chunkData.Length > 0)
                        {
                            this.SaveFile(tempFile, Convert.FromBase64String(chunkData));
                        }
                        else
                        {
                            helper.ReturnCode = AutoloaderReturnCode.ServerError;
                            return;
                        }

                        if (helper.DotNetUpdateStatus != null)
                        {
                            DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, setCurrentValueDelegate, chunk);
                        }
                    }

                    // The copy does not overwrite; the earlier deletions make room for it.
                    // FileName holds the installer name, while the file written is the zip.
                    File.Copy(tempFile, helper.PathToSaveFileTo + "\\" + helper.ZipFileName);
                    helper.FileName = installerFileName;
                    helper.ReturnCode = AutoloaderReturnCode.Success;
                }
                else
                {
                    // A count of zero or less from the server is reported as SystemError.
                    helper.ReturnCode = AutoloaderReturnCode.SystemError;
                }
            }
            catch (Exception ex)
            {
                // Stored so DownloadDotNetFrameworkInstaller can rethrow it on the calling thread.
                helper.Exception = ex;
                helper.ReturnCode = AutoloaderReturnCode.SystemError;
            }
            finally
            {
                // Ensures the status dialog is asked to close on every exit path, so the caller's
                // ShowDialog returns.
                if (helper.DotNetUpdateStatus != null)
                {
                    DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, terminateDelegate, null);
                }
            }
        }

        /// <summary>
        /// Carries the framework download inputs to the worker and the results back to
        /// DownloadDotNetFrameworkInstaller, which reads them only after the worker has finished.
        /// </summary>
        private class DownloadDotNetFrameworkHelper
        {
            string m_sDotNetVersion;

            string m_sZipFileName;
            string m_sFileName;

            string m_sPathToSaveFileTo;

            string m_sSessionID;
            string m_sUpdateServer;

            Exception m_eException;

            AutoloaderReturnCode m_eReturnCode;

            DotNetUpdateStatus m_oDotNetUpdateStatus;
            public DotNetUpdateStatus DotNetUpdateStatus
            {
                get { return this.m_oDotNetUpdateStatus; }
                set { this.m_oDotNetUpdateStatus = value; }
            }

            public string DotNetVersion
            {
                get { return this.m_sDotNetVersion; }
                set { this.m_sDotNetVersion = value; }
            }

            public string UpdateServer
            {
                get { return this.m_sUpdateServer; }
                set { this.m_sUpdateServer = value; }
            }

            public string SessionID
            {
                get { return this.m_sSessionID; }
                set { this.m_sSessionID = value; }
            }

            public string PathToSaveFileTo
            {
                get { return this.m_sPathToSaveFileTo; }
                set { this.m_sPathToSaveFileTo = value; }
            }

            public string FileName
            {
                get { return this.m_sFileName; }
                set { this.m_sFileName = value; }
            }

            public string ZipFileName
            {
                get { return this.m_sZipFileName; }
                set { this.m_sZipFileName = value; }
            }

            public Exception Exception
            {
                get { return this.m_eException; }
                set { this.m_eException = value; }
            }

            public AutoloaderReturnCode ReturnCode
            {
                get { return this.m_eReturnCode; }
                set { this.m_eReturnCode = value; }
            }
        }

        /// <summary>
        /// The manifest data is sent and the list of updates comes back through sUpdatesXML.
        /// </summary>
        public AutoloaderReturnCode CheckDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).CheckDatabaseUpdate(ref sUpdatesXML, sManifestData);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).CheckDatabaseUpdate(ref sUpdatesXML, sManifestData);
        }

        /// <summary>
        /// Same shape as CheckDatabaseUpdate, calling the branded operation on the server.
        /// </summary>
        public AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).CheckBrandedDatabaseUpdate(ref sUpdatesXML, sManifestData);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).CheckBrandedDatabaseUpdate(ref sUpdatesXML, sManifestData);
        }

        #region CheckSqlToAccessUpdate tier auto-generated methods

        /// <summary>
        /// Both transports call revision 2 of the check, forwarding the manifest data and
        /// IsCachePopulator.
        /// </summary>
        public AutoloaderReturnCode CheckSqlToAccessUpdate(ref string sUpdatesXML, string sManifestData, bool IsInternalUser, string UpdateServer, string SessionID, bool IsCachePopulator)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).CheckSqlToAccessUpdate2(ref sUpdatesXML, sManifestData, IsCachePopulator);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).CheckSqlToAccessUpdate2(ref sUpdatesXML, sManifestData, IsCachePopulator);
        }

        #endregion CheckSqlToAccessUpdate tier auto-generated methods

        #region GetAllRelatedVersions tier auto-generated methods

        /// <summary>
        /// The service takes PKVersions before ConfiguratorID, the reverse of this method's order.
        /// The result string comes back through VersionIDList; InvalidSessionID is only an initial
        /// value that each path overwrites.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions3(ref string VersionIDList, Guid ConfiguratorID, Int32[] PKVersions, string UpdateServer, string SessionID, bool RetrieveVersionIDs, Int32[] BrandsToCheck)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetAllRelatedVersions3(ref VersionIDList, PKVersions, ConfiguratorID, RetrieveVersionIDs, BrandsToCheck);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetAllRelatedVersions3(ref VersionIDList, PKVersions, ConfiguratorID, RetrieveVersionIDs, BrandsToCheck);
            }

            return returnValue;
        }

        /// <summary>
        /// The one-element array is passed by ref and whatever array comes back is appended to the
        /// caller's list only on Success. The list is not cleared first, so calling twice with the
        /// same list adds the results twice.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions(ref List<int> VersionIDList, Guid ConfiguratorID, int RootPKVersionNumber, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;
            int[] Versions = new int[1];

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetAllRelatedVersions(ref Versions, RootPKVersionNumber, ConfiguratorID);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetAllRelatedVersions(ref Versions, RootPKVersionNumber, ConfiguratorID);
            }


            if (returnValue == AutoloaderReturnCode.Success)
            {
                foreach (int v in Versions)
                {
                    VersionIDList.Add(v);
                }
            }

            return returnValue;
        }
        /// <summary>
        /// WCF exchanges lists while SOAP exchanges arrays, so VersionsToProcess is converted with
        /// ToArray only on the SOAP path. In both cases results are appended to the caller's list
        /// on Success without clearing it.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions(ref List<Guid> VersionIDList, Guid ConfiguratorID, List<Guid> VersionsToProcess, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                List<Guid> VersionList = new List<Guid>();

                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetAllRelatedVersions2(ref VersionList, VersionsToProcess, ConfiguratorID);

                if (returnValue == AutoloaderReturnCode.Success)
                {
                    foreach (Guid v in VersionList)
                    {
                        VersionIDList.Add(v);
                    }
                }
            }
            else
            {
                Guid[] guids = VersionsToProcess.ToArray();
                Guid[] outguids = new Guid[1];

                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetAllRelatedVersions2(ref outguids, guids, ConfiguratorID);

                if (returnValue == AutoloaderReturnCode.Success)
                {
                    foreach (Guid v in outguids)
                    {
                        VersionIDList.Add(v);
                    }
                }
            }

            return returnValue;
        }
        #endregion GetAllRelatedVersions tier auto-generated methods

        #region IsAlive tier auto-generated methods

        /// <summary>
        /// The WCF path passes an empty session ID, so a header behavior is attached only when a
        /// SessionCookie already exists; the SOAP path uses the overload that sets no session
        /// header.
        /// </summary>
        public bool IsAlive(string bestserver)
        {
            if (this.UseWCF(bestserver))
            {
                return this.CreateAutoloaderServicesWCF(bestserver, "", false).IsAlive();
            }

            return this.CreateAutoloaderServices(bestserver).IsAlive();
        }

        #endregion IsAlive tier auto-generated methods

        #region GetCustomDBLastUpdate tier auto-generated methods

        /// <summary>
        /// LastUpdate is filled through ref for the user given as a string ID.
        /// </summary>
        public AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref System.DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCustomDBLastUpdate(UserID, ref LastUpdate);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCustomDBLastUpdate(UserID, ref LastUpdate);
            }

            return returnValue;
        }

        /// <summary>
        /// Machine-keyed counterpart of GetCustomDBLastUpdate.
        /// </summary>
        public AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCustomDBLastUpdateForMachine(MachineID, ref LastUpdate);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCustomDBLastUpdateForMachine(MachineID, ref LastUpdate);
            }

            return returnValue;
        }

        #endregion GetCustomDBLastUpdate tier auto-generated methods

        #region SetCustomDBLastUpdate tier auto-generated methods

        /// <summary>
        /// Writes the timestamp for the user; the service's code is returned on both paths.
        /// </summary>
        public AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, System.DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).SetCustomDBLastUpdate(UserID, LastUpdate);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).SetCustomDBLastUpdate(UserID, LastUpdate);
            }

            return returnValue;
        }

        /// <summary>
        /// Machine-keyed counterpart of SetCustomDBLastUpdate.
        /// </summary>
        public AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).SetCustomDBLastUpdateForMachine(MachineID, LastUpdate);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).SetCustomDBLastUpdateForMachine(MachineID, LastUpdate);
            }

            return returnValue;
        }

        #endregion SetCustomDBLastUpdate tier auto-generated methods

        #region Internal User Code

        /// <summary>
        /// The internal-user flag returns through ref from the update server.
        /// </summary>
        public AutoloaderReturnCode IsUserInternal(string UserID, ref bool InternalUser, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).IsUserInternal(UserID, ref InternalUser);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).IsUserInternal(UserID, ref InternalUser);
            }

            return returnValue;
        }

        #endregion Internal User Code

        #region DoesDotNetVersionExist tier auto-generated methods

        /// <summary>
        /// Returns the service's boolean answer directly; there is no return code on either
        /// transport.
        /// </summary>
        public bool DoesDotNetVersionExist(string DotNetVersion, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).DoesDotNetVersionExist(DotNetVersion);
            }

            return this.CreateAutoloaderServices(UpdateServer, SessionID).DoesDotNetVersionExist(DotNetVersion);
        }

        #endregion DoesDotNetVersionExist tier auto-generated methods

        #region UpdateMachinesAutoloaderLastStarted tier auto-generated methods

        /// <summary>
        /// Sends only the machine ID; the time is not passed from here.
        /// </summary>
        public AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(string UpdateServer, string SessionID, Guid MachineID)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.InvalidSessionID;

            if (this.UseWCF(UpdateServer))
            {
                returnValue = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).UpdateMachinesAutoloaderLastStarted(MachineID);
            }
            else
            {
                returnValue = (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).UpdateMachinesAutoloaderLastStarted(MachineID);
            }

            return returnValue;
        }

        #endregion UpdateMachinesAutoloaderLastStarted tier auto-generated methods

        #region Authentication

        /// <summary>
        /// Same as AuthenticateUserSimple2 without recording server time synchronization
        /// information.
        /// </summary>
        public bool AuthenticateUserSimple(string username, string password, ref Guid userID, ref string sessionID, string AuthenticationKey, ref DateTime passwordExpirationDate)
        {
            return this.AuthenticateUserSimple2(username, password, ref userID, ref sessionID, AuthenticationKey, ref passwordExpirationDate, null);
        }

        /// <summary>
        /// Locates a secure server, then authenticates either with plain parameters for older
        /// servers or with encrypted credentials after a key exchange. Only the encrypted path
        /// creates the SessionCookie that later proxies attach, and it fills
        /// ServerTimeSynchronizationInformation when one is given.
        /// </summary>
        public bool AuthenticateUserSimple2(string username, string password, ref Guid userID, ref string sessionID, string AuthenticationKey, ref DateTime passwordExpirationDate, ServerTimeSynchronizationInformation ServerTimeSynchronizationInformation)
        {
            bool authenticated = false;
            sSecureServices.SecureServices ws = this.CreateSecureServices();

            // With no responding server the method throws instead of returning false, so callers
            // can tell a network failure from rejected credentials.
            if (ws == null)
            {
                throw new Exception("NoServerFound");
            }

            // When the version is null, this lifted comparison is false, so an unknown server
            // takes the encrypted path.
            if (this.m_eSecureServicesVersion < SecureServicesVersion.EncryptionChanges)
            {
                //Older servers take the credentials as plain parameters
                authenticated = ws.AuthenticateUserSimple(username, password, ref userID, ref sessionID, AuthenticationKey, ref passwordExpirationDate);
            }
            else
            {
                // A new client key pair is created for every login attempt and its public key is
                // sent to the server in the exchange.
                AsymmetricServerAndClientKeys keys = new AsymmetricServerAndClientKeys(new AsymmetricKeyContainer());
                KeyExchangeOutputParams keyExchange = this.ExchangeKeysWithServer(ws, keys.ClientKeys.PublicKey);
                byte[] encryptedSessionKey = null;

                // ExchangeKeysWithServer returns null for an empty or unsuccessful reply, and both
                // cases end here with an exception.
                if (keyExchange == null || keyExchange.ReturnCode != AutoloaderReturnCode.Success)
                {
                    throw new Exception("Error exchanging keys with server");
                }

                DateTime serverTime = keyExchange.ServerTimestamp;
                // The offset is server time minus local UTC; a server at 10:00:05 and a local
                // clock at 10:00:00 give +5 seconds. The started stopwatch lets the caller add
                // elapsed time to the recorded server time later.
                TimeSpan serverTimeOffset = serverTime - DateTime.UtcNow;
                if (ServerTimeSynchronizationInformation != null)
                {
                    ServerTimeSynchronizationInformation.GoldStandardUTCTime = serverTime;
                    ServerTimeSynchronizationInformation.LocalOffsetWithGoldStandardTime = serverTimeOffset;
                    ServerTimeSynchronizationInformation.StartingAtGoldStandardTimer = System.Diagnostics.Stopwatch.StartNew();
                }

                // Code page 1252 is used only when the version is known and older than
                // UTF8WithBOMInsteadOfDefaultEncoding; an unknown version uses UTF-8. The same
                // choice selects the server operation below, so the encoding and the operation
                // always match.
                bool useCodePage1252 = this.m_eSecureServicesVersion.HasValue && this.m_eSecureServicesVersion.Value < SecureServicesVersion.UTF8WithBOMInsteadOfDefaultEncoding;
                Encoding encoding = useCodePage1252 ? Data.CODE_PAGE_1252 : Encoding.UTF8;

                keys.ServerPublicKey = keyExchange.ServerPublicKey;
                // Each credential is encrypted separately with the server's public key from the
                // exchange; KeyID is sent alongside so the server can use the matching private
                // key.
                byte[] encryptedUserName = keys.ClientKeys.Engine.Encrypt(new Data(username, encoding), keyExchange.ServerPublicKey).Bytes;
                byte[] encryptedPassword = keys.ClientKeys.Engine.Encrypt(new Data(password, encoding), keyExchange.ServerPublicKey).Bytes;
                byte[] encryptedAuthenticationKey = keys.ClientKeys.Engine.Encrypt(new Data(AuthenticationKey, encoding), keyExchange.ServerPublicKey).Bytes;

                if (useCodePage1252)
                {
                    authenticated = ws.AuthenticateUserSimple2(encryptedUserName, encryptedPassword, encryptedAuthenticationKey, keyExchange.KeyID, out userID, out sessionID, out passwordExpirationDate, out encryptedSessionKey);
                }
                else
                {
                    authenticated = ws.AuthenticateUserSimple3(encryptedUserName, encryptedPassword, encryptedAuthenticationKey, keyExchange.KeyID, out userID, out sessionID, out passwordExpirationDate, out encryptedSessionKey);
                }

                if (authenticated)
                {
                    // The server returns the session key encrypted for the client; it is decrypted
                    // with the client's private key and stored with the session ID. SetKeys also
                    // stores the key pair and the server time offset.
                    this.m_oSessionCookie = new SessionCookie(sessionID, keys.ClientKeys.Engine.Decrypt(new Data(encryptedSessionKey), keys.ClientKeys.PrivateKey).Bytes);
                    this.m_oSessionCookie.SetKeys(keys, serverTimeOffset);
                }
            }

            return authenticated;
        }

        /// <summary>
        /// Sends the client public key in serialized form and parses the reply. It returns null
        /// both for an empty reply and for a reply whose return code is not Success, so callers
        /// test only for null.
        /// </summary>
        private KeyExchangeOutputParams ExchangeKeysWithServer(sSecureServices.SecureServices secureservices, Asymmetric.PublicKey publicClientKey)
        {
            KeyExchangeInputParams inputParams = new KeyExchangeInputParams();
            inputParams.ClientPublicKey = publicClientKey;

            string serializedOutput = secureservices.KeyExchange(inputParams.GetSerialization());
            if (serializedOutput != null && serializedOutput.Length > 0)
            {
                KeyExchangeOutputParams outputParams = new KeyExchangeOutputParams(serializedOutput);
                if (outputParams.ReturnCode == AutoloaderReturnCode.Success)
                {
                    return outputParams;
                }
            }

            return null;
        }

        /// <summary>
        /// Authenticates for a named application. The out values start empty, so a caller sees
        /// Guid.Empty, an empty session ID and an empty reason when no secure server responds and
        /// false is returned.
        /// </summary>
        public bool AuthenticateUserApp(string username, string password, Guid machineID, string AuthenticationKey, string applicationToAuthenticate, out Guid userID, out string sessionID, out string reasonForError)
        {
            bool authenticated = false;
            userID = Guid.Empty;
            sessionID = string.Empty;
            reasonForError = string.Empty;

            sSecureServices.SecureServices ws = this.CreateSecureServices();
            if (ws != null)
            {
                sSecureServices.ReturnCodes returnCode = sSecureServices.ReturnCodes.SystemError;
                // Enum.Parse with this overload matches member names case-sensitively and throws
                // ArgumentException for a string that names no member; this happens after the
                // server probe but before any authentication request.
                sSecureServices.AuthApplications application = (sSecureServices.AuthApplications)Enum.Parse(typeof(sSecureServices.AuthApplications), applicationToAuthenticate);

                // As in AuthenticateUserSimple2, a null version compares as not less, so an
                // unknown server uses the encrypted path.
                if (this.m_eSecureServicesVersion < SecureServicesVersion.EncryptionChanges)
                {
                    sSecureServices.UserData userData = new sSecureServices.UserData();
                    userData.UserName = username;
                    userData.Password = password;
                    userData.MachineID = machineID;

                    // The older operation fills userID and sessionID back into the same UserData
                    // object passed by ref.
                    returnCode = ws.AuthenticateUserApp(ref userData, AuthenticationKey, application);
                    userID = userData.UserID;
                    sessionID = userData.SessionID;
                }
                else
                {
                    AsymmetricServerAndClientKeys keys = new AsymmetricServerAndClientKeys(new AsymmetricKeyContainer());
                    KeyExchangeOutputParams keyExchange = this.ExchangeKeysWithServer(ws, keys.ClientKeys.PublicKey);
                    // Only a null exchange result is checked here, since ExchangeKeysWithServer
                    // already returns null for a non-Success reply.
                    if (keyExchange == null)
                    {
                        throw new Exception("Unable to obtain the public key from the server");
                    }
                    keys.ServerPublicKey = keyExchange.ServerPublicKey;

                    AuthenticateUserAppInputParams inputParams = new AuthenticateUserAppInputParams();
                    inputParams.Password = password;
                    inputParams.UserName = username;
                    inputParams.MachineID = machineID;
                    inputParams.AuthenticationKey = AuthenticationKey;
                    inputParams.KeyID = keyExchange.KeyID;
                    inputParams.Application = application;
                    // UTF-8 is requested when the version is unknown or new enough, matching the
                    // encoding rule in AuthenticateUserSimple2.
                    inputParams.UseUTF8Encoding = !this.m_eSecureServicesVersion.HasValue ||
                                                  this.m_eSecureServicesVersion >= SecureServicesVersion.UTF8WithBOMInsteadOfDefaultEncoding;

                    // GetSerialization receives the key set, which the serialization uses together
                    // with KeyID for the protected request.
                    string serializedOutput = ws.AuthenticateUserAppVersioned(inputParams.GetSerialization(keys));
                    // An empty reply leaves returnCode at SystemError, so the caller gets false
                    // with "SystemError" as the reason.
                    if (!string.IsNullOrEmpty(serializedOutput))
                    {
                        AuthenticateUserAppOutputParams outputParams = new AuthenticateUserAppOutputParams();
                        outputParams.LoadSerialization(serializedOutput);

                        if (outputParams.ReturnCode == sSecureServices.ReturnCodes.Success)
                        {
                            // The same server-time offset calculation as in
                            // AuthenticateUserSimple2, taken from the key exchange timestamp.
                            TimeSpan serverTimeOffset = keyExchange.ServerTimestamp - DateTime.UtcNow;
                            this.m_oSessionCookie = new SessionCookie(outputParams.Session.SessionID, keys.ClientKeys.Engine.Decrypt(new Data(outputParams.Session.EncryptionKey), keys.ClientKeys.PrivateKey).Bytes);
                            this.m_oSessionCookie.SetKeys(keys, serverTimeOffset);
                            // The proxy already in hand gets the new cookie directly; proxies
                            // created later receive it from the factory methods.
                            ws.SetSessionCookie(this.m_oSessionCookie.ObtainSessionToken(), this.m_oSessionCookie.SessionID);

                            userID = outputParams.UserID;
                            sessionID = this.m_oSessionCookie.SessionID;
                        }

                        returnCode = outputParams.ReturnCode;
                    }
                }

                if (returnCode == sSecureServices.ReturnCodes.Success)
                {
                    authenticated = true;
                }
                else
                {
                    // The reason is the enum member name of the failing code, for example
                    // "SystemError".
                    reasonForError = returnCode.ToString();
                }
            }

            return authenticated;
        }

        #endregion Authentication

        public string GetUserSettings(string sUpdateServer, string sSessionID, string userID)
        {
            string ret = string.Empty;

            // The WCF path returns the settings string from the text client.
            if (this.UseWCF(sUpdateServer))
            {
                ret = this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).GetUserSettings(userID);
            }
            else
            {
                this.CreateAutoloaderServices(sUpdateServer, sSessionID);
            }

            return ret;
        }

        /// <summary>
        /// oC is written only when a secure server responds; otherwise the caller's value is left
        /// as it was.
        /// </summary>
        public void GetClients(Guid UserID, ref string oC)
        {
            sSecureServices.SecureServices ws = this.CreateSecureServices();

            if (ws != null)
            {
                sSecureServices.UserXml userXml = new sSecureServices.UserXml();
                ws.GetClients(UserID, ref userXml);
                oC = userXml.sUserToClientXml;
            }
        }

        /// <summary>
        /// Returns false when no server in the list responds. When one does, FindBestServer has
        /// already probed it once and this sends a second IsAlive to the same server.
        /// </summary>
        public bool IsAlive()
        {
            bool alive = false;
            sSecureServices.SecureServices ws = this.CreateSecureServices();

            if (ws != null)
            {
                alive = ws.IsAlive();
            }

            return alive;
        }

        /// <summary>
        /// Returns an empty string when no secure server responds; otherwise the service fills
        /// options through ref.
        /// </summary>
        public string GetDataCacheOptions(Guid UserID, Guid MachineID)
        {
            string options = string.Empty;
            sSecureServices.SecureServices ws = this.CreateSecureServices();

            if (ws != null)
            {
                ws.GetUserCacheOptions(ref options, UserID, MachineID);
            }

            return options;
        }

        /// <summary>
        /// outputParams is set to empty and NetworkProblems returned when no secure server
        /// responds.
        /// </summary>
        public AutoloaderReturnCode InitializeVersioning(string inputParams, out string outputParams)
        {
            sSecureServices.SecureServices ws = this.CreateSecureServices();

            if (ws != null)
            {
                return (AutoloaderReturnCode)ws.InitializeVersioning(inputParams, out outputParams);
            }

            outputParams = string.Empty;
            return AutoloaderReturnCode.NetworkProblems;
        }

        /// <summary>
        /// Probes the servers in list order and returns 0 for the first one that answers IsAlive,
        /// after moving it to the front of m_lServers, or -1 when none answers. Because the list is
        /// reordered, the last responding server is probed first on the next call. Empty entries
        /// are skipped.
        /// </summary>
        private int FindBestServer(string sServiceType)
        {
            int serverNumber = -1;
            string server = "";
            // One proxy object is reused for all probes; only its Url changes between servers.
            sSecureServices.SecureServices ws = new sSecureServices.SecureServices();

            for (int i = 0; i < this.m_lServers.Count; i++)
            {
                // Any exception from a probe, such as a timeout or an unreachable host, is
                // swallowed, and the loop moves on to the next server.
                try
                {
                    if (this.m_lServers[i].Length > 0)
                    {
                        ws.Url = this.m_lServers[i] + sServiceType;
                        // The timeout is in milliseconds, so each probe waits at most 10 seconds;
                        // three unresponsive servers can delay the result by about 30 seconds
                        // before -1 is returned.
                        ws.Timeout = 10000;
                        if (ws.IsAlive())
                        {
                            //Move the responding server to the front of the list
                            server = this.m_lServers[i];
                            // Removing and reinserting at index 0 keeps every other server in its
                            // relative order; for example [A, B, C] with B answering becomes [B,
                            // A, C].
                            this.m_lServers.RemoveAt(i);
                            this.m_lServers.Insert(0, server);
                            serverNumber = 0;
                            break;
                        }
                    }
                }
                catch
                {
                }
            }

            return serverNumber;
        }

        /// <summary>
        /// Builds a new SOAP proxy on each call; Server must be the full service URL, with nothing
        /// appended. The session ID goes into the SOAP header, and the cookie token is added when a
        /// cookie exists.
        /// </summary>
        private AutoloaderServices CreateAutoloaderServices(string Server, string SessionID)
        {
            AutoloaderServices wsAs = new AutoloaderServices();

            wsAs.Url = Server;
            wsAs.ZALDETIASoapHeaderValue = new sAutoloader.ZALDETIASoapHeader();
            wsAs.ZALDETIASoapHeaderValue.SessionID = SessionID;
            if (this.m_oSessionCookie != null)
            {
                wsAs.SetSessionCookie(this.m_oSessionCookie.ObtainSessionToken(),
                                      this.m_oSessionCookie.SessionID);
            }

            return wsAs;
        }
        /// <summary>
        /// Same as the overload above but without the SOAP session header; used for IsAlive.
        /// </summary>
        private AutoloaderServices CreateAutoloaderServices(string Server)
        {
            AutoloaderServices wsAs = new AutoloaderServices();

            wsAs.Url = Server;
            if (this.m_oSessionCookie != null)
            {
                wsAs.SetSessionCookie(this.m_oSessionCookie.ObtainSessionToken(),
                                      this.m_oSessionCookie.SessionID);
            }

            return wsAs;
        }

        /// <summary>
        /// Opens or creates the file and moves to its end before writing, so each call appends;
        /// calling it with chunks out of order would put them out of order in the file.
        /// </summary>
        private void SaveFile(string FileAndPath, byte[] Data)
        {
            FileStream newFile = new FileStream(FileAndPath, FileMode.OpenOrCreate);
            newFile.Position = newFile.Length;

            BinaryWriter bWriter = new BinaryWriter(newFile);
            bWriter.Write(Data);

            bWriter.Close();
            newFile.Close();
        }

        /// <summary>
        /// Old servers, meaning a known version below InitialChanges, only answer yes or no, so
        /// returnValue stays Success and only canAutoload changes. Unknown or newer versions use
        /// the improved call, which also returns a code.
        /// </summary>
        public AutoloaderReturnCode CanAutoloaderDownload(string sUpdateServer, string sSessionID, out bool canAutoload)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.Success;
            canAutoload = true;

            if (this.UseWCF(sUpdateServer))
            {
                IAutoloaderServicesWCF proxy = this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);

                if (this.m_eAutoloaderServicesVersion.HasValue && this.m_eAutoloaderServicesVersion < AutoloaderServicesVersion.InitialChanges)
                {
                    //Use the old call just return is autoloader up or not
                    canAutoload = proxy.CanAutoloaderDownload();
                }
                else
                {
                    //Return error code if server down and out param with same value
                    returnValue = proxy.CanAutoloaderDownloadImproved(out canAutoload);
                }
            }
            else
            {
                AutoloaderServices proxy = this.CreateAutoloaderServices(sUpdateServer, sSessionID);

                if (this.m_eAutoloaderServicesVersion.HasValue && this.m_eAutoloaderServicesVersion < AutoloaderServicesVersion.InitialChanges)
                {
                    //Use the old call just return is autoloader up or not
                    canAutoload = proxy.CanAutoloaderDownload();
                }
                else
                {
                    //Return error code if server down and out param with same value
                    returnValue = (AutoloaderReturnCode)proxy.CanAutoloaderDownloadImproved(out canAutoload);
                }
            }

            return returnValue;
        }

        #region Secure Services
        /// <summary>
        /// Every call runs FindBestServer, so each SecureServices request first costs one probe per
        /// unresponsive server. The proxy URL is the chosen server base plus m_sSecureService; with
        /// no responding server the result is null.
        /// </summary>
        private sSecureServices.SecureServices CreateSecureServices()
        {
            sSecureServices.SecureServices wsSs = null;
            int serverNumber = this.FindBestServer(this.m_sSecureService);

            if (serverNumber > -1)
            {
                wsSs = new ZALDETIA.AutoloaderLib.sSecureServices.SecureServices();
                wsSs.Url = this.m_lServers[serverNumber] + this.m_sSecureService;
                if (this.m_oSessionCookie != null)
                {
                    wsSs.SetSessionCookie(this.m_oSessionCookie.ObtainSessionToken(),
                                          this.m_oSessionCookie.SessionID);
                }
            }

            return wsSs;
        }

        /// <summary>
        /// Same as the overload above, and additionally puts SessionID in the SOAP header.
        /// </summary>
        private sSecureServices.SecureServices CreateSecureServices(string SessionID)
        {
            sSecureServices.SecureServices wsSs = null;
            int serverNumber = this.FindBestServer(this.m_sSecureService);

            if (serverNumber > -1)
            {
                wsSs = new ZALDETIA.AutoloaderLib.sSecureServices.SecureServices();
                wsSs.Url = this.m_lServers[serverNumber] + this.m_sSecureService;

                wsSs.ZALDETIASoapHeaderValue = new sSecureServices.ZALDETIASoapHeader();
                wsSs.ZALDETIASoapHeaderValue.SessionID = SessionID;

                if (this.m_oSessionCookie != null)
                {
                    wsSs.SetSessionCookie(this.m_oSessionCookie.ObtainSessionToken(),
                                          this.m_oSessionCookie.SessionID);
                }
            }

            return wsSs;
        }

        /// <summary>
        /// The URL is used exactly as given, without the server list or any session data.
        /// </summary>
        private sBaseCamp.Service1 CreateBaseCampServices(string WebServicesURL)
        {
            sBaseCamp.Service1 wsBc = new ZALDETIA.AutoloaderLib.sBaseCamp.Service1();
            wsBc.Url = WebServicesURL;

            return wsBc;
        }

        #endregion Secure Services

        #region Begin WCF Code

        /// <summary>
        /// When true, the binding's HTTPS transport element is replaced with
        /// HttpsViaProxyTransportBindingElement in newly built WCF clients.
        /// </summary>
        public bool WCFHttpsViaProxy { get; set; }

        /// <summary>
        /// Applied to the string, array and received-message limits of each newly built WCF
        /// binding; cached clients keep the value they were built with, so it must be set before
        /// the first WCF call.
        /// </summary>
        public int WCFMaxMessageSize { get; set; }

        /// <summary>
        /// Applied only to MTOM clients and only when greater than 1; a value of 5 gives a
        /// five-minute send timeout, while 0 or 1 leaves the binding default.
        /// </summary>
        public int WCFTimeOutMinutes { get; set; }

        /// <summary>
        /// One text-encoded and one MTOM client are cached per instance and reused for later calls
        /// to the same UpdateServer while the client has not faulted or closed; otherwise a new one
        /// is built. The binding and message-size settings used when a client was built stick, and
        /// only the session header is refreshed.
        /// </summary>
        private IAutoloaderServicesWCF CreateAutoloaderServicesWCF(string UpdateServer, string SessionID, bool UseMTOM)
        {
            // The MTOM client is reused only if it has not faulted or closed and its endpoint
            // equals UpdateServer plus "/MTOM"; reuse refreshes the session header and returns the
            // same channel.
            if (UseMTOM && this.oMTOMWCF != null && IsClientUsable(this.oMTOMWCF, UpdateServer + "/MTOM"))
            {
                this.UpdateSessionOnProxy(this.oMTOMWCF, SessionID);
                return this.oMTOMWCF.Channel;
            }

            // The text client is reused under the same conditions, comparing against the bare
            // UpdateServer address.
            if (!UseMTOM && this.oTextWCF != null && IsClientUsable(this.oTextWCF, UpdateServer))
            {
                this.UpdateSessionOnProxy(this.oTextWCF, SessionID);
                return this.oTextWCF.Channel;
            }

            // using http
            WSHttpBinding myWSHttpBinding = new WSHttpBinding();

            // All three limits receive the same value.
            myWSHttpBinding.ReaderQuotas.MaxStringContentLength = this.WCFMaxMessageSize;
            myWSHttpBinding.ReaderQuotas.MaxArrayLength = this.WCFMaxMessageSize;
            myWSHttpBinding.MaxReceivedMessageSize = this.WCFMaxMessageSize;

            // The prefix test ignores case, so an address starting with "https" or "HTTPS" gets
            // transport security; any other address gets none.
            if (UpdateServer.ToUpper().StartsWith("HTTPS"))
            {
                myWSHttpBinding.Security.Mode = SecurityMode.Transport;
            }
            else
            {
                myWSHttpBinding.Security.Mode = SecurityMode.None;
            }

            EndpointAddress myEndpointAddress;
            if (UseMTOM)
            {
                myWSHttpBinding.MessageEncoding = WSMessageEncoding.Mtom;
                if (this.WCFTimeOutMinutes > 1)
                {
                    myWSHttpBinding.SendTimeout = new TimeSpan(0, this.WCFTimeOutMinutes, 0);
                }

                // The MTOM endpoint is a separate address under the same service, with "/MTOM"
                // appended.
                myEndpointAddress = new EndpointAddress(UpdateServer + "/MTOM");
            }
            else
            {
                myWSHttpBinding.MessageEncoding = WSMessageEncoding.Text;
                myEndpointAddress = new EndpointAddress(UpdateServer);
            }


            // for some reason it is only valid to do this when you instantiate the object
            WcfClient<IAutoloaderServicesWCF> myWcfClient;
            if (this.WCFHttpsViaProxy)
            {
                // CustomBinding copies the binding elements, so swapping the transport element
                // here leaves myWSHttpBinding itself unchanged.
                CustomBinding tempCustomBinding = new CustomBinding(myWSHttpBinding);
                tempCustomBinding.Elements.Remove<HttpsTransportBindingElement>();
                tempCustomBinding.Elements.Add(new HttpsViaProxyTransportBindingElement());

                myWcfClient = new WcfClient<IAutoloaderServicesWCF>(tempCustomBinding, myEndpointAddress);
            }
            else
            {
                myWcfClient = new WcfClient<IAutoloaderServicesWCF>(myWSHttpBinding, myEndpointAddress);
            }

            // The header behavior is added only when there is a session ID or a cookie; a client
            // built with neither has no behavior, so later reuse through UpdateSessionOnProxy
            // finds nothing to refresh on it.
            if (!string.IsNullOrEmpty(SessionID) || this.m_oSessionCookie != null)
            {
                ZALDETIAHeaderInjectionBehavior zaldetiaHeaderBehavior = null;

                //Add session cookie for WAP webservice
                if (this.m_oSessionCookie != null)
                {
                    // When a cookie exists, its session ID and token take precedence over the
                    // SessionID argument.
                    zaldetiaHeaderBehavior = new ZALDETIAHeaderInjectionBehavior(this.m_oSessionCookie.SessionID, this.m_oSessionCookie.ObtainSessionToken().FENMEROSessionCookie);
                }
                else
                {
                    zaldetiaHeaderBehavior = new ZALDETIAHeaderInjectionBehavior(SessionID, string.Empty);
                }
                myWcfClient.Endpoint.Behaviors.Add(zaldetiaHeaderBehavior);
            }

            // The new client replaces the cached one for its encoding; a replaced client is not
            // closed here.
            if (UseMTOM)
            {
                this.oMTOMWCF = myWcfClient;
            }
            else
            {
                this.oTextWCF = myWcfClient;
            }

            // The channel comes from ClientBase and is reused for every call returned from this
            // client.
            return myWcfClient.Channel;
        }

        /// <summary>
        /// Faulted and closed clients are rejected; for the address check, the requested string is
        /// parsed into a Uri and compared with the client's endpoint Uri.
        /// </summary>
        private static bool IsClientUsable(WcfClient<IAutoloaderServicesWCF> client, string address)
        {
            return client.State != CommunicationState.Faulted && client.State != CommunicationState.Closed
                && client.Endpoint.Address.Uri == new Uri(address);
        }

        /// <summary>
        /// Updates each header injection behavior found on the cached client. The cookie, when
        /// present, supplies both the session ID and the token; otherwise the sessionID argument is
        /// used with an empty token.
        /// </summary>
        private void UpdateSessionOnProxy(WcfClient<IAutoloaderServicesWCF> proxy, string sessionID)
        {
            foreach (IEndpointBehavior behavior in proxy.Endpoint.Behaviors)
            {
                if (behavior is ZALDETIAHeaderInjectionBehavior)
                {
                    ZALDETIAHeaderInjectionBehavior myBehavior = (ZALDETIAHeaderInjectionBehavior)behavior;

                    if (this.m_oSessionCookie != null)
                    {
                        myBehavior.SetSessionID(this.m_oSessionCookie.SessionID, this.m_oSessionCookie.ObtainSessionToken().FENMEROSessionCookie);
                    }
                    else
                    {
                        myBehavior.SetSessionID(sessionID, string.Empty);
                    }
                }
            }
        }

        #region GetClientsForUser tier auto-generated methods

        /// <summary>
        /// Returns the client list string for the user from the update server, with an empty string
        /// as the starting value.
        /// </summary>
        public string GetClientsForUser(string sUpdateServer, string sSessionID, Guid gUserID)
        {
            string ret = "";

            if (this.UseWCF(sUpdateServer))
            {
                ret = this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).GetClientsForUser(gUserID);
            }
            else
            {
                ret = this.CreateAutoloaderServices(sUpdateServer, sSessionID).GetClientsForUser(gUserID);
            }

            return ret;
        }

        #endregion GetClientsForUser tier auto-generated methods

        #region Throttling tier auto-generated methods

        /// <summary>
        /// All four throttle values return through ref parameters; nothing is returned by the
        /// method itself.
        /// </summary>
        public void GetAutoloaderThrottleSettings(string sUpdateServer, string sSessionID, ref Int32 iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled)
        {
            if (this.UseWCF(sUpdateServer))
            {
                this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).GetAutoloaderThrottleSettings(ref iMaxSimultaneousConnections, ref sEmail, ref sProfile, ref bIsThrottled);
            }
            else
            {
                this.CreateAutoloaderServices(sUpdateServer, sSessionID).GetAutoloaderThrottleSettings(ref iMaxSimultaneousConnections, ref sEmail, ref sProfile, ref bIsThrottled);
            }
        }

        /// <summary>
        /// Records the progress value for one MAC address; the server decides whether that inserts
        /// or updates.
        /// </summary>
        public void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMacAddress, Int32 iProgress)
        {
            if (this.UseWCF(sUpdateServer))
            {
                this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).InsertOrUpdateAutoloaderThrottleRecord(sMacAddress, iProgress);
            }
            else
            {
                this.CreateAutoloaderServices(sUpdateServer, sSessionID).InsertOrUpdateAutoloaderThrottleRecord(sMacAddress, iProgress);
            }
        }

        /// <summary>
        /// Sends the serialized records unchanged; no result is returned.
        /// </summary>
        public void InsertAutoloaderServerSideRecords(string updateServer, string sessionID, string recordsXml)
        {
            if (this.UseWCF(updateServer))
            {
                this.CreateAutoloaderServicesWCF(updateServer, sessionID, false).InsertAutoloaderServerSideRecords(recordsXml);
            }
            else
            {
                this.CreateAutoloaderServices(updateServer, sessionID).InsertAutoloaderServerSideRecords(recordsXml);
            }
        }

        #endregion Throttling tier auto-generated methods

        #region InsertAutoloaderSession tier auto-generated methods

        /// <summary>
        /// Both transports check the version before sending. Without UpdateLoggingChanges support,
        /// or when the version is null, no request is made and SupportIssue is returned. A sent
        /// request returns Success here, whatever the server does with the records.
        /// </summary>
        public AutoloaderReturnCode SaveAutoLoaderUpdateLogging(string UpdateServer, string SessionID, string RecordXml)
        {
            AutoloaderReturnCode returnValue = AutoloaderReturnCode.Success;
            if (this.UseWCF(UpdateServer))
            {
                IAutoloaderServicesWCF wcfProxy = this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);

                //Check for new call capability
                if (this.m_eAutoloaderServicesVersion >= AutoloaderServicesVersion.UpdateLoggingChanges)
                {
                    wcfProxy.SaveAutoloaderUpdateLogging(RecordXml);
                }
                else
                {
                    returnValue = AutoloaderReturnCode.SupportIssue;
                }
            }
            else
            {
                AutoloaderServices sProxy = this.CreateAutoloaderServices(UpdateServer, SessionID);

                //Check for new call capability
                if (this.m_eAutoloaderServicesVersion >= AutoloaderServicesVersion.UpdateLoggingChanges)
                {
                    sProxy.SaveAutoLoaderUpdateLogging(RecordXml);
                }
                else
                {
                    returnValue = AutoloaderReturnCode.SupportIssue;
                }
            }

            return returnValue;
        }

        /// <summary>
        /// SessionID is sent both in the proxy header and as an explicit argument to the server
        /// operation.
        /// </summary>
        public void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime)
        {
            if (this.UseWCF(UpdateServer))
            {
                this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).InsertAutoloaderSession(SessionID, UserID, MachineID, StartTime);
            }
            else
            {
                this.CreateAutoloaderServices(UpdateServer, SessionID).InsertAutoloaderSession(SessionID, UserID, MachineID, StartTime);
            }
        }

        /// <summary>
        /// Closes the session record with status and end time, passing SessionID as an argument as
        /// well as in the header.
        /// </summary>
        public void UpdateAutoloaderSession(string UpdateServer, string SessionID, int Status, DateTime EndTime)
        {
            if (this.UseWCF(UpdateServer))
            {
                this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).UpdateAutoloaderSession(SessionID, Status, EndTime);
            }
            else
            {
                this.CreateAutoloaderServices(UpdateServer, SessionID).UpdateAutoloaderSession(SessionID, Status, EndTime);
            }
        }

        #endregion InsertAutoloaderSession tier auto-generated methods

        #region AutoloaderClientException tier auto-generated methods

        /// <summary>
        /// Returns the server's boolean for the comma or list form of client IDs given as one
        /// string.
        /// </summary>
        public bool GetAutoloaderThrottleClientExceptions(string sUpdateServer, string sSessionID, string sClientIDs)
        {
            bool ret = false;

            if (this.UseWCF(sUpdateServer))
            {
                ret = this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).GetAutoloaderThrottleClientExceptions(sClientIDs);
            }
            else
            {
                ret = this.CreateAutoloaderServices(sUpdateServer, sSessionID).GetAutoloaderThrottleClientExceptions(sClientIDs);
            }

            return ret;
        }

        /// <summary>
        /// Returns the server's count, starting from 0 before the call.
        /// </summary>
        public Int32 GetAutoloaderThrottleRecordCount(string sUpdateServer, string sSessionID)
        {
            Int32 ret = 0;

            if (this.UseWCF(sUpdateServer))
            {
                ret = this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).GetAutoloaderThrottleRecordCount();
            }
            else
            {
                ret = this.CreateAutoloaderServices(sUpdateServer, sSessionID).GetAutoloaderThrottleRecordCount();
            }

            return ret;
        }

        #endregion AutoloaderClientException tier auto-generated methods

        #region GetListOfAllowablePK tier auto-generated methods

        /// <summary>
        /// On WCF the out list is replaced by the one the service returns. On SOAP the returned
        /// array is copied element by element into a new list.
        /// </summary>
        public void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<Int32> lAllowable)
        {
            lAllowable = new List<int>();
            Int32[] allowable = new Int32[1];

            if (this.UseWCF(sUpdateServer))
            {
                this.CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false).GetListOfAllowablePK(out lAllowable);
            }
            else
            {
                allowable = this.CreateAutoloaderServices(sUpdateServer, sSessionID).GetListOfAllowablePK();

                if (lAllowable == null)
                {
                    lAllowable = new List<int>();
                }

                foreach (Int32 v in allowable)
                {
                    lAllowable.Add(v);
                }
            }
        }

        #endregion GetListOfAllowablePK tier auto-generated methods

        /// <summary>
        /// Sends the XML to the service at WebServicesURL; no session data or server list is
        /// involved.
        /// </summary>
        public void ProcessPerformanceData(string WebServicesURL, string XML)
        {
            sBaseCamp.Service1 ws = this.CreateBaseCampServices(WebServicesURL);
            ws.SendPerformanceData(XML);
        }

        #region GetImageReleaseVersions tier auto-generated methods

        /// <summary>
        /// The zip file names are sent as one string and the serialized mapping list comes back
        /// through ref.
        /// </summary>
        public AutoloaderReturnCode GetImageReleaseVersions(string zipFileNames, ref string serializedImageReleaseMappingList, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetImageReleaseVersions(zipFileNames, ref serializedImageReleaseMappingList);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetImageReleaseVersions(zipFileNames, ref serializedImageReleaseMappingList);
        }

        #endregion GetImageReleaseVersions tier auto-generated methods

        #region GetCacheManagerPKTargets tier auto-generated methods

        /// <summary>
        /// Serialized input goes out and serialized output returns through ref.
        /// </summary>
        public AutoloaderReturnCode GetCacheManagerPKTargets(string inputParams, ref string outputParams, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).GetCacheManagerPKTargets(inputParams, ref outputParams);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).GetCacheManagerPKTargets(inputParams, ref outputParams);
        }

        #endregion GetCacheManagerPKTargets tier auto-generated methods

        #region WriteCacheManagerSessionData tier auto-generated methods

        /// <summary>
        /// Records the start and end times, user, machine and cache path of one cache manager
        /// session.
        /// </summary>
        public AutoloaderReturnCode WriteCacheManagerSessionData(DateTime startTime, DateTime endTime, Guid userID, Guid machineID, string cachePath, string UpdateServer, string SessionID)
        {
            if (this.UseWCF(UpdateServer))
            {
                return this.CreateAutoloaderServicesWCF(UpdateServer, SessionID, false).WriteCacheManagerSessionData(startTime, endTime, userID, machineID, cachePath);
            }

            return (AutoloaderReturnCode)this.CreateAutoloaderServices(UpdateServer, SessionID).WriteCacheManagerSessionData(startTime, endTime, userID, machineID, cachePath);
        }

        #endregion WriteCacheManagerSessionData tier auto-generated methods

        /// <summary>
        /// Minimal ClientBase subclass built from a binding and endpoint address, so the code above
        /// can create clients without a generated proxy class.
        /// </summary>
        private class WcfClient<T> : System.ServiceModel.ClientBase<T>

            where T : class
        {
            public WcfClient(System.ServiceModel.Channels.Binding binding, EndpointAddress endpointAddress)
                : base(binding, endpointAddress)
            {
            }

            /// <summary>
            /// ClientBase exposes Channel only to derived classes; this property makes it available
            /// to the methods above.
            /// </summary>
            public T Channel
            {
                get
                { return base.Channel; }
            }
        }
        #endregion Begin WCF Code

        #region Static Methods Used For Updater

        #region AutoloaderUpdaterGetFileChunkNCompress hierarchy auto-generated methods

        /// <summary>
        /// Static and session-free; it always uses the SOAP proxy at the given URL and decodes the
        /// Base64 reply into bytes, with FileZipType returned by ref.
        /// </summary>
        public static byte[] AutoloaderUpdaterGetFileChunkNCompress(string Filename, int Index, ref int FileZipType, string UpdateServer)
        {
            AutoloaderServices wsAs = new AutoloaderServices();

            wsAs.Url = UpdateServer;
            return Convert.FromBase64String(wsAs.AutoloaderUpdaterGetFileChunkNCompress3(Filename, Index, ref FileZipType));
        }

        #endregion AutoloaderUpdaterGetFileChunkNCompress hierarchy auto-generated methods

        #region AutoloaderUpdaterGetTotalFileChunk hierarchy auto-generated methods

        /// <summary>
        /// Get the total number of chunks for this file.
        /// </summary>
        /// <param name="totalChunk">out - total number of chunks for this file.</param>
        /// <param name="filename">filename to get information for.</param>
        /// <returns>See list of ReturnCodes.</returns>
        public static AutoloaderReturnCode AutoloaderUpdaterGetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer)
        {
            // Static and session-free like the other updater helpers; the SOAP proxy is used
            // regardless of the address ending.
            AutoloaderServices wsAs = new AutoloaderServices();

            wsAs.Url = UpdateServer;
            return (AutoloaderReturnCode)wsAs.AutoloaderUpdaterGetTotalFileChunk(ref totalChunk, filename);
        }

        #endregion AutoloaderUpdaterGetTotalFileChunk hierarchy auto-generated methods
        #endregion Static Methods Used For Updater
    }
}
