/*
 * Routes each autoloader request to one of two remote back ends. When the server URL ends in
 * ".svc", the request goes over a WCF channel built on a WSHttpBinding. Any other URL gets a SOAP
 * proxy that carries the session ID in a header. Most public methods are thin wrappers: they pick
 * the transport with UseWCF, build or reuse a client, and pass the service's results back through
 * ref or out parameters. WCF channels are cached per encoding (MTOM for manifest and file-chunk
 * calls, text for the rest) and keyed by server and session. Secure-service calls instead probe
 * the server list given to Init and use the first server that answers, and installer downloads
 * append Base64 chunks to a temp file, optionally on a thread-pool worker behind a modal progress
 * dialog.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using ZALDETIA.Autoloader.sAutoloader;
using ZALDETIA.Autoloader.sSecureServices;
using ZALDETIA.Autoloader.sBaseCamp;
using System.Threading;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Implements IAutoloaderDataAccess. Between calls it keeps only the server list, the
    /// secure-service path, the two version flags, the WCF binding settings and the two cached
    /// channels with their keys; every SOAP proxy is built fresh for each call.
    /// </summary>
    public class AutoloaderWebDataAccess : IAutoloaderDataAccess
    {
        /// <summary>
        /// Path suffix appended to each server base URL, both when FindBestServer probes a server
        /// and when CreateSecureServices builds the final client, so base "A" and suffix "S" give
        /// the URL "AS".
        /// </summary>
        private string m_sSecureService;

        /// <summary>
        /// Holds the caller's own list object passed to Init, not a copy, so the front-moving done
        /// by FindBestServer is visible to whoever supplied the list.
        /// </summary>
        private List<string> m_lServers;

        /// <summary>
        /// Stays null until SetWebServiceVersion is called with "AutoloaderServices".
        /// CanAutoloaderDownload reads it, and a null value sends it down the Improved call path.
        /// </summary>
        public Nullable<AutoloaderServicesVersion> m_eAutoloaderServicesVersion;

        /// <summary>
        /// Assigned by SetWebServiceVersion when the name is "SecureServices"; it is not read
        /// anywhere in the code shown here.
        /// </summary>
        public Nullable<SecureServicesVersion> m_eSecureServicesVersion;

        /// <summary>
        /// Read only when a WCF channel is built; when true, the binding's HTTPS transport element
        /// is swapped for the proxy-aware one. Changing it later does not affect a channel that is
        /// already cached.
        /// </summary>
        public bool WCFHttpsViaProxy { get; set; }
        /// <summary>
        /// Copied into MaxStringContentLength, MaxArrayLength and MaxReceivedMessageSize of every
        /// new WCF binding. Because it is an int, the received-message limit can never exceed
        /// int.MaxValue.
        /// </summary>
        public int WCFMaxMessageSize { get; set; }
        /// <summary>
        /// Used only for MTOM channels, and only when greater than 1, as their SendTimeout in whole
        /// minutes; text channels always keep the binding's default timeout.
        /// </summary>
        public int WCFTimeOutMinutes { get; set; }

        /// <summary>
        /// Cached MTOM channel, reused while m_sMTOMWCFKey still matches the requested server and
        /// session and the channel is not faulted, closing or closed.
        /// </summary>
        private ZALDETIA.WCF.IAutoloaderServicesWCF oMTOMWCF = null;
        /// <summary>
        /// Cached text-encoded channel, with the same reuse rule as the MTOM one but checked
        /// against m_sTextWCFKey.
        /// </summary>
        private ZALDETIA.WCF.IAutoloaderServicesWCF oTextWCF = null;
        /// <summary>
        /// Key of the cached MTOM channel, formed as server + "|" + session ID; it is null until
        /// the first MTOM channel is built.
        /// </summary>
        private string m_sMTOMWCFKey = null;
        /// <summary>
        /// Key of the cached text channel, in the same "server|session" form; it is null until the
        /// first text channel is built.
        /// </summary>
        private string m_sTextWCFKey = null;


        /// <summary>
        /// Matches the service name exactly and case-sensitively; any other name is ignored without
        /// error. The int is cast straight to the enum, so a number with no named member is stored
        /// as it is.
        /// </summary>
        public void SetWebServiceVersion(string serviceName, int serviceVersion)
        {
            // Only these two names are recognised; "autoloaderservices" or any other spelling
            // leaves both version fields untouched.
            switch (serviceName)
            {
                case("AutoloaderServices"):
                    m_eAutoloaderServicesVersion = (AutoloaderServicesVersion)serviceVersion;
                    break;
                case("SecureServices"):
                    m_eSecureServicesVersion = (SecureServicesVersion)serviceVersion;
                    break;
            }
        }

        /// <summary>
        /// Must run before any secure-service call. FindBestServer reads m_lServers.Count, so
        /// calling those methods with no list stored throws a NullReferenceException.
        /// </summary>
        public void Init(List<string> WebServers, string secureService)
        {
            // Keeps a reference to the list, so later reordering by FindBestServer also changes
            // the caller's list, and caller edits are seen here.
            m_lServers = WebServers;
            m_sSecureService = secureService;
        }

        /// <summary>
        /// Picks WCF when the URL ends in ".svc" in any letter case: ".../Service.SVC" counts as
        /// WCF, and any other ending uses the SOAP proxy. A null URL throws a
        /// NullReferenceException from ToLower.
        /// </summary>
        private bool UseWCF(string UpdateServer)
        {
            return UpdateServer.ToLower().EndsWith(".svc");
        }
        #region IsLoggedInRemotely
        /// <summary>
        /// Asks the chosen server whether the session is logged in elsewhere, using the
        /// text-encoded WCF channel or a SOAP proxy with the session header.
        /// </summary>
        public bool IsLoggedInRemotely(string bestServer, string SessionID)
        {
            // The catch rethrows with throw; so any exception reaches the caller unchanged and its
            // stack trace is kept.
            try
            {
                if (UseWCF(bestServer))
                {
                    ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(bestServer, SessionID,false);
                    return oWCF.IsLoggedInRemotely();
                }
                else
                {
                    AutoloaderServices darService = CreateAutoloaderServices(bestServer, SessionID);
                    return darService.IsLoggedInRemotely();
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
        #endregion

        #region GetServerManifestForUser
        /// <summary>
        /// First asks CanAutoloaderDownload for the same server and session. Only when that call
        /// reports success and permission does it fetch the user's manifest. Otherwise
        /// xmlApplications is either left as it was (error code) or set to null (permission
        /// denied).
        /// </summary>
        public AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, Guid userID, string UpdateServer, string SessionID)
        {
            // These starting values are overwritten by the very next call, which assigns both the
            // return code and the out flag.
            bool bCanDownload = true;
            AutoloaderReturnCode iReturn = AutoloaderReturnCode.XMLProcessingError;
            iReturn = CanAutoloaderDownload(UpdateServer, SessionID, out bCanDownload);
            // Across this class SuccessfulDownloadOfDotNetFrameworkUpdateFile is the value
            // compared against as the general success code, not only for framework downloads.
            if (iReturn == AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile)
            {
                if (bCanDownload)
                {
                    // The user manifest goes over the text channel, unlike GetServerManifest,
                    // which uses MTOM.
                    if (UseWCF(UpdateServer))
                    {
                        ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID,false);
                        iReturn = oWCF.GetServerManifestForUser(out xmlApplications, userID);
                    }
                    else
                    {
                        AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                        iReturn = darService.GetServerManifestForUser(out xmlApplications, userID);
                    }
                }
                else
                {
                    // Clearing the ref string makes a denied request distinct from one that failed
                    // earlier, which leaves the caller's value as it was.
                    xmlApplications = null;
                    iReturn = AutoloaderReturnCode.UserIsNotAllowedToDownload;
                }
            }
            // Returns either the error from the permission check, UserIsNotAllowedToDownload, or
            // whatever code the manifest call produced.
            return iReturn;
        }
        #endregion

        #region DownloadListOfApplicationInstalls
        /// <summary>
        /// Performs no permission check. Note that the two proxies take the arguments in a
        /// different order: WCF expects (out installs, userID) and SOAP expects (userID, out
        /// installs).
        /// </summary>
        public AutoloaderReturnCode DownloadListOfApplicationInstalls(string UpdateServer, string SessionID, Guid userID, out string installs)
        {
                if (UseWCF(UpdateServer))
                {
                    ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                    return oWCF.DownloadListOfApplicationInstalls(out installs, userID);

                }
                else
                {
                    AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                    return darService.DownloadListOfApplicationInstalls(userID, out installs);
                }
        }
        #endregion

        #region GetServerManifest
        /// <summary>
        /// Uses the same permission gate as GetServerManifestForUser, but the manifest itself comes
        /// over the MTOM channel, whose endpoint is the server URL plus "/MTOM".
        /// </summary>
        public AutoloaderReturnCode GetServerManifest(ref string serverManifest, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode iReturn = AutoloaderReturnCode.XMLProcessingError;
            bool bCanDownload = true;
            iReturn = CanAutoloaderDownload(UpdateServer, SessionID, out bCanDownload);
            if (iReturn == AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile)
            {
                if (bCanDownload)
                {
                    if (UseWCF(UpdateServer))
                    {
                        // Passing true selects the MTOM-encoded channel, cached apart from the
                        // text channel under the same "server|session" key.
                        ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);
                        iReturn = oWCF.GetServerManifest(out serverManifest);
                    }
                    else
                    {
                        AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                        iReturn = darService.GetServerManifest(out serverManifest);
                    }
                }
                else
                {
                    // On denial the ref string is cleared and UserIsNotAllowedToDownload is
                    // returned; a failed permission check leaves serverManifest unchanged.
                    serverManifest = null;
                    iReturn = AutoloaderReturnCode.UserIsNotAllowedToDownload;
                }
            }
            return iReturn;
        }
        #endregion       

        #region GetServerZippedManifest
        /// <summary>
        /// Unlike GetServerManifest this call skips the permission check and goes straight to the
        /// MTOM channel or the SOAP proxy with the file name.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);
                return oWCF.GetServerZippedManifest(out serverManifest, fileName);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerZippedManifest(out serverManifest, fileName);
            }
        }
        #endregion

        #region GetServerConfiguratorManifest
        /// <summary>
        /// Because the service methods take out parameters, the incoming values of manifest,
        /// configuratorPath and configuratorVersionID are never read; all three are overwritten.
        /// </summary>
        public AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                // Uses the text channel; the argument order matches the SOAP proxy exactly, so
                // both branches pass the same list.
                return oWCF.GetServerConfiguratorManifest(out manifest, out configuratorPath, out configuratorVersionID, configuratorID, configuratorVersion, pkVersion);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerConfiguratorManifest(out manifest, out configuratorPath, out configuratorVersionID, configuratorID, configuratorVersion, pkVersion);
            }
        }
        #endregion

        #region GetServerPKManifest
        /// <summary>
        /// Returns the PK manifest without a brand argument. Note the parameter order:
        /// configuratorVersion comes before configuratorID, which differs from
        /// GetServerConfiguratorManifest.
        /// </summary>
        public AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
              ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetServerPKManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerPKManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion);
            }
        }
        #endregion

        #region GetServerUnzippedPKManifest
        /// <summary>
        /// Adds the brand string to the PK manifest request and is otherwise the same as
        /// GetServerPKManifest; the text channel is used.
        /// </summary>
        public AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetServerUnzippedPKManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerUnzippedPKManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }
        }
        #endregion

        #region GetServerZippedPKPatchManifest
        /// <summary>
        /// Same argument list as GetServerUnzippedPKManifest, including the brand, but it calls the
        /// patch-manifest operation on either transport.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetServerZippedPKPatchManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerZippedPKPatchManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }
        }
        #endregion

        #region GetServerZippedPKManifest
        /// <summary>
        /// Same argument list as the other brand-aware PK manifest calls, but it asks for the
        /// zipped manifest, over the text channel.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetServerZippedPKManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerZippedPKManifest(out serverPKManifest, configuratorVersion, configuratorID, pkVersion, sBrand);
            }
        }
        #endregion

        #region GetFileSize
        /// <summary>
        /// Returns the server-side size of the named file through the ref int; the caller's
        /// starting value is not sent to the service.
        /// </summary>
        public AutoloaderReturnCode GetFileSize(ref int size, string filename, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))            
            {
                //Get the file size
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetFileSize(out size, filename);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetFileSize(out size, filename);
            }
        }
        #endregion

        #region GetTotalFileChunk
        /// <summary>
        /// Returns how many chunks the server splits the named file into. Each of those chunks can
        /// then be fetched with GetFileChunkNCompress by index.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))            
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetTotalFileChunk(out totalChunk, filename);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetTotalFileChunk(out totalChunk, filename);
            }
        }
        #endregion

        #region GetTotalFileChunkForSQLToAccess

        /// <summary>
        /// Calls the "2" variant of the service operation on both transports. The Base64 out flag
        /// it returns is meant to be passed back unchanged as the Base64 argument of
        /// GetSqlToAccessFileChunkNZipFromServer.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, out bool Base64)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetTotalFileChunkForSQLToAccess2(out totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version, out Base64);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetTotalFileChunkForSQLToAccess2(out totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version,out Base64);
            }
        }

        #endregion

        #region GetXMLRowUpdates
        /// <summary>
        /// Always uses the SOAP proxy, even for a ".svc" URL. The ref list is replaced by a new
        /// list holding the returned strings in server order.
        /// </summary>
        [Obsolete]
        public AutoloaderReturnCode GetXMLRowUpdates(ref List<string> XMLUpdates, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID)
        {
            AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
            string[] updateArray = null;
            AutoloaderReturnCode iReturn = darService.GetXMLRowUpdates(out updateArray, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
            // A new list is assigned rather than the caller's list being cleared, so any other
            // reference to the old list keeps its old contents.
            XMLUpdates = new List<string>();
            foreach (string s in updateArray)
                XMLUpdates.Add(s);
            return iReturn;
        }
        #endregion

       
        #region GetListOfXMLRowUpdates
        /// <summary>
        /// Returns the incremental row updates between the two table versions as one string, rather
        /// than the per-row list that GetXMLRowUpdates builds.
        /// </summary>
        public AutoloaderReturnCode GetListOfXMLRowUpdates(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetListOfXMLRowUpdates(out IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetListOfXMLRowUpdates(out IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion);
            }
        }
        #endregion

        #region GetFileChunk
        /// <summary>
        /// Reads length bytes starting at offset. The WCF operation returns the bytes directly over
        /// MTOM, while the SOAP operation returns Base64 text that is decoded here.
        /// </summary>
        public byte[] GetFileChunk(string fileName, int offset, int length, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);
                byte[] result = null;
                // The service fills result through an out parameter and its return value is
                // discarded; this method returns whatever the service placed in result.
                oWCF.GetFileChunk(fileName, offset, length, out result);
                return result;
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                // The SOAP reply is Base64, so a 4-character reply such as "AAEC" decodes to the 3
                // bytes 0, 1 and 2.
                return (Convert.FromBase64String(darService.GetFileChunk(fileName, offset, length)));
            }
        }
        #endregion

        #region GetFileChunkNZip
        /// <summary>
        /// Fetches the whole named file as one compressed block. The WCF path receives bytes over
        /// MTOM, and the SOAP path decodes the Base64 reply.
        /// </summary>
        public byte[] GetFileChunkNZip(string fileName, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                 //Get the file chunks
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);
                byte[] result = null;
                oWCF.GetFileChunkNZip(fileName, out result);
                return result;
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return (Convert.FromBase64String(darService.GetFileChunkNZip(fileName)));
            }
        }
        #endregion

        #region GetSqlToAccessFileChunkNZipFromServer
        /// <summary>
        /// Both transports receive the Base64 flag and the chunk number. The WCF operation returns
        /// a byte array, and only the SOAP reply is Base64-decoded here.
        /// </summary>
        public byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, string TableName, bool IsForInternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, bool Base64)
        {
            if (UseWCF(UpdateServer))
            {
                 //Get the file chunks
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);
                return oWCF.GetSqlToAccessFileFileChunkNZip2(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, ChunkNumber, Base64);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return (Convert.FromBase64String(darService.GetSqlToAccessFileFileChunkNZip2(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, ChunkNumber, Base64)));
            }
        }
        #endregion

        #region GetSqlToAccessIncrementalUpdateChunkNZip
        /// <summary>
        /// Fetches one numbered chunk of an incremental update; the Base64 flag is forwarded to the
        /// service on both transports and the WCF call uses MTOM.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, bool Base64)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID,true);
                return oWCF.GetSqlToAccessIncrementalUpdateChunkNZip2(UpdateID, ChunkNumber, Base64);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return (Convert.FromBase64String(darService.GetSqlToAccessIncrementalUpdateChunkNZip2(UpdateID, ChunkNumber, Base64)));
            }
        }
        #endregion

        #region GetSqlToAccessIncrementalUpdateNoChunkNZip
        /// <summary>
        /// Both transports return a string and both use the text channel, not MTOM, even though the
        /// result is handed back as bytes.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, string UpdateServer, string SessionID)
        {
            byte[] oUpdateChunk = null;
            string strB64 = null;
             if (UseWCF(UpdateServer))
             {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                //Get the file chunks
                strB64 = oWCF.GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID);

            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                //Get the file chunks
                strB64 = darService.GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID);
            }

            // When the service returns null, the method returns null rather than an empty array.
            if (strB64 != null)
            {
                // The string is turned into its ASCII bytes as it stands; no Base64 decoding
                // happens here, unlike the other chunk methods.
                ASCIIEncoding oEncode = new ASCIIEncoding();
                oUpdateChunk = oEncode.GetBytes(strB64);
            }
            return oUpdateChunk;
        }
        #endregion

        #region GetFileChunkNCompress
        /// <summary>
        /// Calls the "3" variant of the service operation. FileZipType is filled through out on
        /// both transports, so its incoming value is never read, and the chunk body arrives as
        /// bytes (WCF, MTOM) or as Base64 (SOAP).
        /// </summary>
        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                 byte[] result = null;
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, true);
                //Get the file chunks
                oWCF.GetFileChunkNCompress3(fileName, index, out FileZipType, out result);
                return result;

            }
            else
            {
                AutoloaderServices webService = CreateAutoloaderServices(UpdateServer, SessionID);
                // The SOAP proxy returns the chunk as a Base64 string, which is decoded before it
                // is returned.
                return Convert.FromBase64String(webService.GetFileChunkNCompress3(fileName, index, out FileZipType));
            }
        }
        #endregion

       

        #region GetCurrentCenterpointDBVersion
        /// <summary>
        /// Returns the current database version through the ref int, using the text channel or the
        /// SOAP proxy according to the URL suffix.
        /// </summary>
        public AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion, string UpdateServer, string SessionID)
        {

            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetCurrentCenterpointDBVersion(out dbVersion);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetCurrentCenterpointDBVersion(out dbVersion);
            }
        }
        #endregion

        #region GetCurrentReportingDBVersion
        /// <summary>
        /// Always uses the SOAP proxy, whatever the URL suffix, and returns its reporting database
        /// version and code.
        /// </summary>
        [Obsolete]
        public AutoloaderReturnCode GetCurrentReportingDBVersion(ref int dbVersion, string UpdateServer, string SessionID)
        {
            AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
            return darService.GetCurrentReportingDBVersion(out dbVersion);
        }
        #endregion

        /// <summary>
        /// Takes no server argument: the secure service is located with FindBestServer over the
        /// list from Init, and every call probes the servers again.
        /// </summary>
        public AutoloaderReturnCode GetCenterpointDBPassword(out string Password, string SessionID)
        {
            // Gives the out parameter a value before the lookup, so the no-server path returns an
            // empty string and not an unassigned one.
            Password = string.Empty;
            SecureServices darService = CreateSecureServices(SessionID);
            if (darService != null)
            {
                return darService.GetCenterpointDBPassword(out Password);
            }
            // This code is returned when no listed server answered its IsAlive probe.
            return AutoloaderReturnCode.UnableToDownloadServerManifest;
        }

        /// <summary>
        /// Unlike the Centerpoint password, this one comes from the update server named by the
        /// caller and not from the secure service.
        /// </summary>
        public AutoloaderReturnCode GetReportingDBPassword(out string Password, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetReportingDBPassword(out Password);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetReportingDBPassword(out Password);
            }
        }

        /// <summary>
        /// Fills two independent results in one round trip: the reporting version with its code,
        /// and the vendor backend names with their own code.
        /// </summary>
        public void GetReportingDBVersionAndPKVendors(ref AutoloaderReturnCode reportingReturnCode,
            ref int reportingVersion,
            ref AutoloaderReturnCode vendorReturnCode,
            ref string[] vendorBackendNames,
            string updateServer,
            string sessionID)
        {
            if (UseWCF(updateServer))
            {
                // The WCF call works on the WCF enum type, so it gets its own locals seeded with
                // AutoloaderUnknown; if the service leaves them unchanged, that value reaches the
                // caller.
                ZALDETIA.WCF.AutoloaderReturnCode reportRetCode = WCF.AutoloaderReturnCode.AutoloaderUnknown;
                ZALDETIA.WCF.AutoloaderReturnCode vendorRetCode = WCF.AutoloaderReturnCode.AutoloaderUnknown;

                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(updateServer, sessionID, false);
                oWCF.GetReportingDBVersionAndPKVendors(ref reportRetCode, ref reportingVersion, ref vendorRetCode, ref vendorBackendNames);
                reportingReturnCode = reportRetCode;
                vendorReturnCode = vendorRetCode;
            }
            else
            {
                // On the SOAP path both codes start as InvalidSessionID and stay so unless the
                // service overwrites the ref values.
                AutoloaderReturnCode reportRetCode = AutoloaderReturnCode.InvalidSessionID;
                AutoloaderReturnCode vendorRetCode = AutoloaderReturnCode.InvalidSessionID;

                AutoloaderServices darService = CreateAutoloaderServices(updateServer, sessionID);
                darService.GetReportingDBVersionAndPKVendors(ref reportRetCode, ref reportingVersion, ref vendorRetCode, ref vendorBackendNames);
                reportingReturnCode = reportRetCode;
                vendorReturnCode = vendorRetCode;
            }
        }

        #region GetCurrentConfiguratorVersion
        /// <summary>
        /// Returns the configurator version and working path for a configurator and user; both ref
        /// values are overwritten via the services' out parameters.
        /// </summary>
        public AutoloaderReturnCode GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, Guid configuratorID, Guid UserID, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetCurrentConfiguratorVersion(out configuratorVersion, out  workingPath, configuratorID, UserID);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetCurrentConfiguratorVersion(out configuratorVersion, out workingPath, configuratorID, UserID);
            }
        }
        #endregion

        #region GetCurrentPKVersion
        /// <summary>
        /// Calls the "2" operation with the final argument fixed to true on both transports;
        /// CheckTestPK is forwarded as the caller gives it.
        /// </summary>
        public AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, Guid configuratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetCurrentPKVersion2(out pkVersion, configuratorID, UserID, CheckTestPK, true);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetCurrentPKVersion2(out pkVersion, configuratorID, UserID, CheckTestPK, true); 
            }
        }
        #endregion

        #region GetCurrentConfiguratorPKInformation2

        /// <summary>
        /// Returns the configurator version, working path, PK version and the user's brand access
        /// in one call. UserBrands is replaced by the service's array rather than filled in place.
        /// </summary>
        public AutoloaderReturnCode GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, Guid ConfiguratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetCurrentConfiguratorPKInformation(out configuratorVersion, out workingPath, out pkVersion, out UserHasAccessToAllBrands, out UserBrands, ConfiguratorID, UserID, CheckTestPK);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetCurrentConfiguratorPKInformation(out configuratorVersion, out workingPath, out pkVersion, out UserHasAccessToAllBrands, out UserBrands, ConfiguratorID, UserID, CheckTestPK);
            }
        }

        #endregion

        #region GetCurrentTransformationPKInformation
        /// <summary>
        /// Returns the synchronized PK brand version information as one serialized string through
        /// the ref parameter.
        /// </summary>
        public AutoloaderReturnCode GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetCurrentTransformationPKInformation(out SerializedSynchronizedPKBrandVersionInfoList);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetCurrentTransformationPKInformation(out SerializedSynchronizedPKBrandVersionInfoList);
            }
        }
        #endregion

        #region GetPKVersion2
        /// <summary>
        /// Returns the XML for a single version ID through the ref string, over the text channel or
        /// the SOAP proxy.
        /// </summary>
        public AutoloaderReturnCode GetPKVersion2(ref string VersionXML, Guid versionID, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetPKVersion2(out VersionXML, versionID);
            }
            else
            {

                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetPKVersion2(out VersionXML, versionID);
            }
        }
        #endregion

        #region GetVersionID2
        /// <summary>
        /// Fills four XML strings for the configurator, configurator version and PK version.
        /// PKDependenciesXML comes last in this method's parameter list but is the last out
        /// argument in both service calls.
        /// </summary>
        public AutoloaderReturnCode GetVersionID2(Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, string UpdateServer, string SessionID, ref string PKDependenciesXML)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetVersionID2(configuratorID, configuratorVersion, pkVersion, out VersionXML, out PKDLLListXML, out PKDLLVersionsXML, out PKDependenciesXML);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetVersionID2(configuratorID, configuratorVersion, pkVersion, out VersionXML, out PKDLLListXML, out PKDLLVersionsXML, out PKDependenciesXML);
            }
        }
        #endregion

        #region GetPKVersionInformation
        /// <summary>
        /// Passes InputParams as an opaque string and returns the service's reply string in
        /// OutputParams.
        /// </summary>
        public AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetPKVersionInformation(InputParams, out OutputParams);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetPKVersionInformation(InputParams, out OutputParams);
            }
        }
        #endregion

        #region GetPKDLLList
       
        /// <summary>
        /// Has the same shape as GetPKVersionInformation, but calls the PK DLL list operation.
        /// </summary>
        public AutoloaderReturnCode GetPKDLLList(string InputParams, ref string OutputParams, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetPKDLLList(InputParams, out OutputParams);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetPKDLLList(InputParams, out OutputParams);
            }
        }

        #endregion

        #region GetBrandVersions
        /// <summary>
        /// Returns the brand versions for a configurator, PK version and user as one serialized
        /// string.
        /// </summary>
        public AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, Guid gConfiguratorID, int iPKVersion, Guid gUserID, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetBrandVersions(out sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetBrandVersions(out sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID);
            }
        }
        #endregion

        #region GetApplicationName
        /// <summary>
        /// Looks up an application's name by its Guid and returns it through the ref string.
        /// </summary>
        public AutoloaderReturnCode GetApplicationName(ref string applicationName, Guid applicationID, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))            
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetApplicationName(out applicationName, applicationID);
            }
            else
            {

                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetApplicationName(out applicationName, applicationID);
            }
        }
        #endregion

        #region GetFile
        /// <summary>
        /// Returns the file as the string the service produces, with no decoding done here.
        /// </summary>
        public string GetFile(string fileName, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetFile(fileName);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetFile(fileName);
            }
            
        }
        #endregion

        #region AddMachineInfo
        /// <summary>
        /// Calls the "2" variant of the service operation on both transports, which takes the
        /// internal IP address as its last argument.
        /// </summary>
        public AutoloaderReturnCode AddMachineInfo(Guid userID, Guid machineID,
            string machineName, string machineInfo, string UpdateServer, string SessionID, string internalIPAddress)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.AddMachineInfo2(userID, machineID, machineName, machineInfo, internalIPAddress);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.AddMachineInfo2(userID, machineID, machineName, machineInfo, internalIPAddress);
            }
        }
        #endregion

        #region AddDownloadInfo
        /// <summary>
        /// Reports a machine's download status, average transfer rate, error detail, cache role and
        /// upgrader version in one call.
        /// </summary>
        public AutoloaderReturnCode AddDownloadInfo(Guid userID, Guid machineID,
            int autoloaderStatus, float avgTransferRate, string UpdateServer, string SessionID, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
            }
        }
        #endregion

        #region GetServerConfigurator
        /// <summary>
        /// Fetches one configurator's data as a string array, which replaces the caller's array.
        /// </summary>
        public AutoloaderReturnCode GetServerConfigurator(ref string[] data, Guid configuratorID, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetServerConfigurator(out data, configuratorID);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerConfigurator(out data, configuratorID);
            }
        }
        #endregion

        #region AreFilesExist
        /// <summary>
        /// Returns the service's answer for the whole array at once; the autoloderFiles flag is
        /// forwarded as given.
        /// </summary>
        public bool AreFilesExist(string[] arFiles, bool autoloderFiles, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.AreFilesExist(arFiles, autoloderFiles);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.AreFilesExist(arFiles, autoloderFiles);
            }
        }
        #endregion     
        
        #region GetServerConfigurators
        /// <summary>
        /// Fetches all configurators for a user as a string array, which replaces the caller's
        /// array.
        /// </summary>
        public AutoloaderReturnCode GetServerConfigurators(ref string[] data, Guid UserID, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetServerConfigurators(out data, UserID);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetServerConfigurators(out data, UserID);
            }
        }
        #endregion

        #region GetAuthenticationTicket
        /// <summary>
        /// Returns a ticket string from the update server, over the text channel or the SOAP proxy,
        /// through the ref string.
        /// </summary>
        public AutoloaderReturnCode GetAuthenticationTicket(ref string ticket, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetAuthenticationTicket(out ticket);
            }
            else
            {

                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetAuthenticationTicket(out ticket);
            }
        }
        #endregion

        #region GetListOfAutoloaderFiles
        /// <summary>
        /// Fetches the file names as a string array, which replaces the caller's array.
        /// </summary>
        public AutoloaderReturnCode GetListOfAutoloaderFiles(ref string[] autoloaderFiles, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetListOfAutoloaderFiles(out autoloaderFiles);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetListOfAutoloaderFiles(out autoloaderFiles);
            }
        }
        #endregion

        #region GetListOfAutoloaderFilesWithVersions
        /// <summary>
        /// Fills two arrays that the service returns side by side; the caller receives them exactly
        /// as the service orders them.
        /// </summary>
        public AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetListOfAutoloaderFilesWithVersions(out AutoloaderFiles, out Versions);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetListOfAutoloaderFilesWithVersions(out AutoloaderFiles, out Versions);
            }
        }
        #endregion

        #region DownloadApplicationInstaller
        /// <summary>
        /// Runs DownloadApplicationInstallerThread either on a thread-pool worker behind a modal
        /// progress dialog or on the calling thread. It then copies the results out of the shared
        /// helper object and rethrows any exception the worker stored.
        /// </summary>
        public AutoloaderReturnCode DownloadApplicationInstaller(int ApplicationID, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog, int TotalFileChunks, string ApplicationName)
        {
            // Overwritten from helper.ReturnCode after the worker finishes; every path in the
            // worker sets that field.
            AutoloaderReturnCode iReturn =  AutoloaderReturnCode.XMLProcessingError;
            DownloadApplicationInstallHelper helper = new DownloadApplicationInstallHelper();
            helper.ApplicationID = ApplicationID;
            helper.PathToSaveFileTo = pathToSaveFileTo;
            helper.SessionID = SessionID;
            helper.UpdateServer = UpdateServer;
            helper.TotalFileChunks = TotalFileChunks;
            helper.ApplicationName = ApplicationName;
            // The out values are set now so they are defined even if the worker leaves the
            // helper's names null.
            fileName = null;
            zipFileName = null;

            if (UseThreadedDialog)
            {
                // The dialog is created on the calling thread. The worker reaches it only through
                // RunDelegateOnThreadedUI with the delegates it builds.
                helper.ApplicationDownloadStatus = new ApplicationInstallerDownloadStatus();
                // The worker starts before ShowDialog, which is why the worker waits for UICreated
                // before it sends the first update.
                ThreadPool.QueueUserWorkItem(new WaitCallback(DownloadApplicationInstallerThread), helper);
                // ShowDialog blocks this thread until the dialog closes; the worker's finally
                // block sends the terminate delegate to the dialog.
                helper.ApplicationDownloadStatus.ShowDialog();
                helper.ApplicationDownloadStatus.Dispose();
                // Setting the field to null after Dispose keeps any later reader of the helper
                // from reaching the disposed dialog.
                helper.ApplicationDownloadStatus = null;
            }
            else
            {
                // Without the dialog the worker runs here. ApplicationDownloadStatus stays null,
                // so every progress call inside it is skipped.
                DownloadApplicationInstallerThread(helper);
            }

            // The results are read only after the worker has finished, either because ShowDialog
            // returned or because the direct call came back.
            iReturn = helper.ReturnCode;
            fileName = helper.FileName;
            zipFileName = helper.ZipFileName;
            if (helper.Exception != null)
            {
                // A new Exception is thrown carrying the original message, source and stack trace
                // joined by newlines; the original exception type is not kept.
                throw new Exception(helper.Exception.Message + Environment.NewLine + helper.Exception.Source + Environment.NewLine + helper.Exception.StackTrace);
            }
            return iReturn;
        }

        /// <summary>
        /// Worker body shared by both modes. The object argument is cast to
        /// DownloadApplicationInstallHelper, and every outcome is reported through the helper's
        /// fields rather than by throwing.
        /// </summary>
        private void DownloadApplicationInstallerThread(object downloadDotNetFrameworkHelper)
        {
            ApplicationInstallerDownloadStatus.NoParameterDelegate ApplicationInstallerDownloadStatusInitializeByDelegate = null;
            ApplicationInstallerDownloadStatus.NoParameterDelegate ApplicationInstallerDownloadStatusTerminateByDelegate = null;
            ApplicationInstallerDownloadStatus.UpdateControlDelegateInt ApplicationInstallerDownloadStatusSetMaxByDelegate = null;
            ApplicationInstallerDownloadStatus.UpdateControlDelegateInt ApplicationInstallerDownloadStatusSetCurrentValueDelegate = null;
            ApplicationInstallerDownloadStatus.UpdateControlDelegateInt ApplicationInstallerDownloadStatusSetMinDelegate = null;
            DownloadApplicationInstallHelper helper = (DownloadApplicationInstallHelper)downloadDotNetFrameworkHelper;
            // The delegates are built only when a dialog exists; with no dialog they stay null and
            // are never invoked.
            if (helper.ApplicationDownloadStatus != null)
            {
                ApplicationInstallerDownloadStatusInitializeByDelegate = new ApplicationInstallerDownloadStatus.NoParameterDelegate(helper.ApplicationDownloadStatus.InitializeByDelegateOnly);
                ApplicationInstallerDownloadStatusTerminateByDelegate = new ApplicationInstallerDownloadStatus.NoParameterDelegate(helper.ApplicationDownloadStatus.TerminateByDelegateOnly);
                ApplicationInstallerDownloadStatusSetMaxByDelegate = new ApplicationInstallerDownloadStatus.UpdateControlDelegateInt(helper.ApplicationDownloadStatus.SetMax);
                ApplicationInstallerDownloadStatusSetCurrentValueDelegate = new ApplicationInstallerDownloadStatus.UpdateControlDelegateInt(helper.ApplicationDownloadStatus.SetCurrentValue);
                ApplicationInstallerDownloadStatusSetMinDelegate = new ApplicationInstallerDownloadStatus.UpdateControlDelegateInt(helper.ApplicationDownloadStatus.SetMin);
            }
            
            try
            {
                // The dialog loop below waits up to 20 polls of 100 ms, so about 2 seconds, and
                // then carries on even if UICreated is still false.
                int i = 0;
                if (helper.ApplicationDownloadStatus != null)
                {
                    //Give the UI the change to create itself.
                    for (i = 0; i < 20; i++)
                    {
                        if (helper.ApplicationDownloadStatus.UICreated)
                        {
                            break;
                        }
                        else
                        {
                            System.Threading.Thread.Sleep(100);
                        }

                    }
                }
                if (helper.ApplicationDownloadStatus != null)
                {
                    // The dialog's initialize delegate runs on the dialog's thread; the null
                    // argument is passed for a delegate that takes no parameters.
                    ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, ApplicationInstallerDownloadStatusInitializeByDelegate, null);
                }
                // The target file name comes from the caller's ApplicationName, not from the
                // server.
                string sDotNetFilename = helper.ApplicationName;
                bool bWCF = UseWCF(helper.UpdateServer);
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = null; ;
                AutoloaderServices darService = null;
                if (bWCF)
                {
                    // Chunks arrive as Base64 strings, so the text channel is used here rather
                    // than MTOM.
                    oWCF = CreateAutoloaderServicesWCF(helper.UpdateServer, helper.SessionID, false);
                }
                else
                {
                    darService = CreateAutoloaderServices(helper.UpdateServer, helper.SessionID);
                }

                // GetTempFileName creates an empty file with a unique name, and SaveFile appends
                // each decoded chunk to it in order.
                string tempFile = System.IO.Path.GetTempFileName();

                // The chunk count is supplied by the caller. A value of 0 or below sets
                // UnableToDownloadDotNetFrameworkUpdateFile without requesting any chunk.
                if (helper.TotalFileChunks > 0)
                {
                    if (helper.ApplicationDownloadStatus != null)
                    {
                        // Progress runs from 1 to the chunk count, matching the 1-based chunk
                        // numbers in the loop.
                        ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, ApplicationInstallerDownloadStatusSetMinDelegate, 1);
                        ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, ApplicationInstallerDownloadStatusSetMaxByDelegate, helper.TotalFileChunks);
                    }

                    // Replaces the extension to form the zip name, so "setup.msi" becomes
                    // "setup.zip". Replace changes every occurrence, so "a.msi.msi" would become
                    // "a.zip.zip".
                    helper.ZipFileName = helper.ApplicationName.Replace(Path.GetExtension(helper.ApplicationName), ".zip");

                    // GetPathInFolder throws InvalidDataException for a name that resolves outside
                    // the folder. The catch below stores that exception, and
                    // DownloadApplicationInstaller rethrows it.
                    string sFilePath = GetPathInFolder(helper.PathToSaveFileTo, sDotNetFilename);
                    string sZipFilePath = GetPathInFolder(helper.PathToSaveFileTo, helper.ZipFileName);

                    // Old copies are deleted first because File.Copy without the overwrite flag
                    // throws IOException when the target already exists.
                    if (System.IO.File.Exists(sFilePath))
                    {
                        System.IO.File.Delete(sFilePath);
                    }
                    if (System.IO.File.Exists(sZipFilePath))
                    {
                        System.IO.File.Delete(sZipFilePath);
                    }

                    // Chunk numbers are 1-based and inclusive, so a count of 3 requests chunks 1,
                    // 2 and 3.
                    for (int x = 1; x <= helper.TotalFileChunks; x++)
                    {
                        //Get the file chunks
                        string sFileChunk;
                        if (bWCF)
                        {
                            sFileChunk = oWCF.GetFileChunkForApplicationInstall(helper.ApplicationID, x);
                        }
                        else
                        {
                            sFileChunk = darService.GetFileChunkForApplicationInstall(helper.ApplicationID, x);
                        }

                        // A null or empty chunk ends the download at once, and nothing is copied
                        // to the target folder.
                        if ((sFileChunk != null) && (sFileChunk.Length > 0))
                        {
                            // Each chunk is decoded on its own before it is appended, so the
                            // server must Base64-encode chunk by chunk.
                            byte[] by = Convert.FromBase64String(sFileChunk);
                            SaveFile(tempFile, by);
                        }
                        else
                        {
                            helper.ReturnCode = AutoloaderReturnCode.UnableToDecompressFileChunk;
                            // Returning inside try still runs the finally block, so the dialog
                            // receives its terminate delegate.
                            return;
                        }
                        if (helper.ApplicationDownloadStatus != null)
                        {
                            // Moves the progress bar to the chunk just written; after the last
                            // chunk it equals the maximum set above.
                            ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, ApplicationInstallerDownloadStatusSetCurrentValueDelegate, x);
                        }
                    }

                    // Only the zip name is written into the target folder; helper.FileName reports
                    // the unzipped name, and this method creates no file under that name.
                    System.IO.File.Copy(tempFile, sZipFilePath);
                    helper.FileName = sDotNetFilename;
                    helper.ReturnCode = AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile;
                }
                else
                {
                    // The same code is used for a non-positive chunk count and for any exception
                    // caught below.
                    helper.ReturnCode = AutoloaderReturnCode.UnableToDownloadDotNetFrameworkUpdateFile;
                }
            }
            catch (Exception e)
            {
                // The exception is kept rather than rethrown, because on a thread-pool worker an
                // unhandled exception would not reach the caller of DownloadApplicationInstaller.
                helper.Exception = e;
                helper.ReturnCode = AutoloaderReturnCode.UnableToDownloadDotNetFrameworkUpdateFile;
            }
            finally
            {
                // Runs on success, failure and early return, so the modal dialog receives its
                // terminate delegate whenever the try block was entered.
                if (helper.ApplicationDownloadStatus != null)
                {
                    ApplicationInstallerDownloadStatus.RunDelegateOnThreadedUI(helper.ApplicationDownloadStatus, ApplicationInstallerDownloadStatusTerminateByDelegate, null);
                }
            }
        }
        #endregion

        #region GetRequiredDotNetVersions
        /// <summary>
        /// Returns the service's framework version data as a string through the out parameter.
        /// </summary>
        public AutoloaderReturnCode GetRequiredDotNetVersions(string UpdateServer, string SessionID, out string VersionData)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.GetRequiredDotNetVersions(out VersionData);
            }
            else
            {

                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.GetRequiredDotNetVersions(out VersionData);
            }
            
        }
        #endregion

        #region DownloadDotNetFrameworkInstaller
        /// <summary>
        /// Has the same two-mode structure as DownloadApplicationInstaller. Here, however, the
        /// server decides the chunk count, the file name and a chunk ID from the requested
        /// framework version, instead of the caller passing a chunk count.
        /// </summary>
        public AutoloaderReturnCode DownloadDotNetFrameworkInstaller(string DotNetVersion, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog)
        {
            AutoloaderReturnCode iReturn =  AutoloaderReturnCode.XMLProcessingError;
            DownloadDotNetFrameworkHelper helper = new DownloadDotNetFrameworkHelper();
            helper.DotNetVersion = DotNetVersion;
            helper.PathToSaveFileTo = pathToSaveFileTo;
            helper.SessionID = SessionID;
            helper.UpdateServer = UpdateServer;
            fileName = null;
            zipFileName = null;

            if (UseThreadedDialog)
            {
                // The dialog receives the version string when it is constructed; the rest of the
                // dialog handshake is the same as for application installers.
                helper.DotNetUpdateStatus = new DotNetUpdateStatus(helper.DotNetVersion);
                ThreadPool.QueueUserWorkItem(new WaitCallback(DownloadDotNetFrameworkInstallerThread), helper);
                helper.DotNetUpdateStatus.ShowDialog();
                helper.DotNetUpdateStatus.Dispose();
                helper.DotNetUpdateStatus = null;
            }
            else
            {
                // In this direct mode the helper has no dialog, so the worker skips both the UI
                // wait and every progress delegate.
                DownloadDotNetFrameworkInstallerThread(helper);
            }

            iReturn = helper.ReturnCode;
            fileName = helper.FileName;
            zipFileName = helper.ZipFileName;
            if (helper.Exception != null)
            {
                // The stored exception's message, source and stack trace are joined with newlines
                // into a new Exception; its original type is lost.
                throw new Exception(helper.Exception.Message + Environment.NewLine + helper.Exception.Source + Environment.NewLine + helper.Exception.StackTrace);
            }
            return iReturn;
        }

        /// <summary>
        /// Worker for framework downloads. It first asks the server how many chunks exist and under
        /// which name and ID, then appends each chunk to a temp file and copies that file into the
        /// target folder.
        /// </summary>
        private void DownloadDotNetFrameworkInstallerThread(object downloadDotNetFrameworkHelper)
        {
            DotNetUpdateStatus.NoParameterDelegate dotNetUpdateStatusInitializeByDelegate = null;
            DotNetUpdateStatus.NoParameterDelegate dotNetUpdateStatusTerminateByDelegate = null;
            DotNetUpdateStatus.UpdateControlDelegateInt dotNetUpdateStatusSetMaxByDelegate = null;
            DotNetUpdateStatus.UpdateControlDelegateInt dotNetUpdateStatusSetCurrentValueDelegate = null;
            DotNetUpdateStatus.UpdateControlDelegateInt dotNetUpdateStatusSetMinDelegate = null;
            DownloadDotNetFrameworkHelper helper = (DownloadDotNetFrameworkHelper)downloadDotNetFrameworkHelper;
            // Without a dialog all five delegates stay null, and each later use is guarded by the
            // same null check.
            if (helper.DotNetUpdateStatus != null)
            {
                dotNetUpdateStatusInitializeByDelegate = new DotNetUpdateStatus.NoParameterDelegate(helper.DotNetUpdateStatus.InitializeByDelegateOnly);
                dotNetUpdateStatusTerminateByDelegate = new DotNetUpdateStatus.NoParameterDelegate(helper.DotNetUpdateStatus.TerminateByDelegateOnly);
                dotNetUpdateStatusSetMaxByDelegate = new DotNetUpdateStatus.UpdateControlDelegateInt(helper.DotNetUpdateStatus.SetMax);
                dotNetUpdateStatusSetCurrentValueDelegate = new DotNetUpdateStatus.UpdateControlDelegateInt(helper.DotNetUpdateStatus.SetCurrentValue);
                dotNetUpdateStatusSetMinDelegate = new DotNetUpdateStatus.UpdateControlDelegateInt(helper.DotNetUpdateStatus.SetMin);
            }

            try
            {
                int i = 0;
                if (helper.DotNetUpdateStatus != null)
                {
                    //Give the UI the change to create itself.
                    for (i = 0; i < 20; i++)
                    {
                        // Polls at most 20 times, 100 ms apart, so the worker waits about 2
                        // seconds at most before it invokes the initialize delegate regardless.
                        if (helper.DotNetUpdateStatus.UICreated)
                        {
                            break;
                        }
                        else
                        {
                            System.Threading.Thread.Sleep(100);
                        }

                    }
                }
                if (helper.DotNetUpdateStatus != null)
                {
                    DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, dotNetUpdateStatusInitializeByDelegate, null);
                }
                // Both values are placeholders; the chunk-count call below assigns them through
                // its out parameters.
                string sDotNetFilename = string.Empty;
                Int32 DotNetChunkId = Convert.ToInt32(0);
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = null; ;
                AutoloaderServices darService = null;
                bool bWCF = UseWCF(helper.UpdateServer);
                if (bWCF)
                {
                    oWCF = CreateAutoloaderServicesWCF(helper.UpdateServer, helper.SessionID, false);
                }
                else
                {
                    darService = CreateAutoloaderServices(helper.UpdateServer, helper.SessionID);
                }

                // The temp file is created empty, so the first SaveFile call writes at position 0.
                string tempFile = System.IO.Path.GetTempFileName();
                int iChunks = 0;

                if (bWCF)
                {
                    // One call returns three things: the chunk count as its result, plus the file
                    // name and the chunk ID used for every later chunk request.
                    iChunks = oWCF.GetTotalFileChunksForDotNetFrameWork(helper.DotNetVersion, out sDotNetFilename, out DotNetChunkId);
                }
                else
                {
                    iChunks = darService.GetTotalFileChunksForDotNetFrameWork(helper.DotNetVersion, out sDotNetFilename, out DotNetChunkId);
                }
                
                
                
                // A count of 0 or below sets UnableToDownloadDotNetFrameworkUpdateFile, and no
                // chunk requests are made.
                if (iChunks > 0)
                {
                    if (helper.DotNetUpdateStatus != null)
                    {
                        DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, dotNetUpdateStatusSetMinDelegate, 1);
                        DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, dotNetUpdateStatusSetMaxByDelegate, iChunks);
                    }

                    // Only ".exe" is replaced, so "ndp.exe" becomes "ndp.zip". A name without
                    // ".exe" is used unchanged, and then the zip path and the file path are the
                    // same.
                    helper.ZipFileName = sDotNetFilename.Replace(".exe", ".zip");

                    string sFilePath = GetPathInFolder(helper.PathToSaveFileTo, sDotNetFilename);
                    string sZipFilePath = GetPathInFolder(helper.PathToSaveFileTo, helper.ZipFileName);

                    if (System.IO.File.Exists(sFilePath))
                    {
                        System.IO.File.Delete(sFilePath);
                    }
                    if (System.IO.File.Exists(sZipFilePath))
                    {
                        System.IO.File.Delete(sZipFilePath);
                    }

                    // Chunks are requested by the server's chunk ID plus a 1-based index, up to
                    // and including iChunks.
                    for (int x = 1; x <= iChunks; x++)
                    {
                        //Get the file chunks
                        string sFileChunk = null;
                        if (bWCF)
                        {
                            sFileChunk =  oWCF.GetFileChunkForDotNetFrameWork(DotNetChunkId, x);
                        }
                        else
                        {
                            sFileChunk = darService.GetFileChunkForDotNetFrameWork(DotNetChunkId, x);
                        }
                       

                        if ((sFileChunk != null) && (sFileChunk.Length > 0))
                        {
                            byte[] by = Convert.FromBase64String(sFileChunk);
                            SaveFile(tempFile, by);
                        }
                        else
                        {
                            // An empty or null chunk stops the loop; the finally block still ends
                            // the dialog and the temp file is not copied.
                            helper.ReturnCode = AutoloaderReturnCode.UnableToDecompressFileChunk;
                            return;
                        }
                        if (helper.DotNetUpdateStatus != null)
                        {
                            DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, dotNetUpdateStatusSetCurrentValueDelegate, x);
                        }
                    }

                    // The assembled bytes are written under the zip name, while FileName reports
                    // the server's original name.
                    System.IO.File.Copy(tempFile, sZipFilePath);
                    helper.FileName = sDotNetFilename;
                    helper.ReturnCode = AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile;
                }
                else
                {
                    helper.ReturnCode = AutoloaderReturnCode.UnableToDownloadDotNetFrameworkUpdateFile;
                }
            }
            catch (Exception e)
            {
                helper.Exception = e;
                // Storing the exception lets DownloadDotNetFrameworkInstaller rethrow it on the
                // calling thread once the dialog has closed.
                helper.ReturnCode = AutoloaderReturnCode.UnableToDownloadDotNetFrameworkUpdateFile;
            }
            finally
            {
                if (helper.DotNetUpdateStatus != null)
                {
                    DotNetUpdateStatus.RunDelegateOnThreadedUI(helper.DotNetUpdateStatus, dotNetUpdateStatusTerminateByDelegate, null);
                }
            }
        }
        #endregion    

        #region CheckDatabaseUpdate
        /// <summary>
        /// Sends the client's manifest data and returns the server's update list XML through the
        /// ref string.
        /// </summary>
        public AutoloaderReturnCode CheckDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID)
        {

            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.CheckDatabaseUpdate(out sUpdatesXML, sManifestData);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.CheckDatabaseUpdate(out sUpdatesXML, sManifestData);
            }
        }
        #endregion
      
        #region CheckBrandedDatabaseUpdate
        /// <summary>
        /// Has the same form as CheckDatabaseUpdate but calls the branded check on either
        /// transport.
        /// </summary>
        public AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.CheckBrandedDatabaseUpdate(out sUpdatesXML, sManifestData);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.CheckBrandedDatabaseUpdate(out sUpdatesXML, sManifestData);
            }
        }
        #endregion

        #region CheckSqlToAccessUpdate
        /// <summary>
        /// Calls the "2" variant of the check on both transports, which receives the manifest and
        /// IsCachePopulator.
        /// </summary>
        public AutoloaderReturnCode CheckSqlToAccessUpdate(ref string sUpdatesXML, string sManifestData, bool IsInternalUser, string UpdateServer, string SessionID, bool IsCachePopulator)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.CheckSqlToAccessUpdate2(out sUpdatesXML, sManifestData, IsCachePopulator);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.CheckSqlToAccessUpdate2(out sUpdatesXML, sManifestData, IsCachePopulator);
            }
        }
        #endregion      
        
        #region GetAllRelatedVersions3

        /// <summary>
        /// Retrieve the Version ID's and get the required dependencies for the latest PK.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions3(ref string VersionIDList, Guid ConfiguratorID, int[] PKVersions, string UpdateServer, string SessionID, bool RetrieveVersionIDs, int[] BrandsToCheck)
        {
                AutoloaderReturnCode iReturn = AutoloaderReturnCode.XMLProcessingError;

                if (UseWCF(UpdateServer))
                {
                    ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                    // The service takes PKVersions before ConfiguratorID, the reverse of this
                    // method's parameter order, and the SOAP call below uses the same order.
                    iReturn = oWCF.GetAllRelatedVersions3(out VersionIDList, PKVersions, ConfiguratorID, RetrieveVersionIDs, BrandsToCheck);
                }
                else
                {
                    AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                    iReturn = darService.GetAllRelatedVersions3(out VersionIDList, PKVersions, ConfiguratorID, RetrieveVersionIDs, BrandsToCheck);
                }
                return iReturn;

        
        }

        #endregion

        #region GetAllRelatedVersions

        /// <summary>
        /// Retrieve the dependencies for the given root PK version.
        /// </summary>
        /// <param name="VersionIDList">List of version id's.</param>
        /// <param name="RootPKVersionNumber">Packaging Kit whose child is to be loaded. Typically the root PK.</param>
        public AutoloaderReturnCode GetAllRelatedVersions(ref List<int> VersionIDList, Guid ConfiguratorID, int RootPKVersionNumber, string UpdateServer, string SessionID)
        {
            // Overwritten by the service call; it is returned as is when that call reports
            // failure.
            AutoloaderReturnCode iReturn = AutoloaderReturnCode.XMLProcessingError;
            // A placeholder only; the out argument of either service call replaces this
            // one-element array.
            int[] versionIDs = new int[1];

            if (UseWCF(UpdateServer))
            {

                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn = oWCF.GetAllRelatedVersions(out versionIDs, RootPKVersionNumber, ConfiguratorID);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn = darService.GetAllRelatedVersions(out versionIDs, RootPKVersionNumber, ConfiguratorID);
            }

            // IDs are appended only on success. The caller's list is not cleared first, so calling
            // this twice with the same list accumulates both results.
            if (iReturn == AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile)
            {
                foreach (int i in versionIDs)
                {
                    VersionIDList.Add(i);
                }
            }
            return iReturn;
        }

        #endregion

        #region GetAllRelatedVersions

        /// <summary>
        /// Retrieve the related version ids for a list of versions.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions(ref List<Guid> VersionIDList, Guid ConfiguratorID, List<Guid> VersionsToProcess, string UpdateServer, string SessionID)
        {
            // Appends to the caller's list instead of replacing it. On failure the list keeps
            // whatever it held before.
            AutoloaderReturnCode iReturn = AutoloaderReturnCode.XMLProcessingError;

            if (UseWCF(UpdateServer))
            {
                // The WCF operation returns a List<Guid> through out, which replaces this empty
                // list.
                List<Guid> relatedVersionIDs = new List<Guid>();
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn = oWCF.GetAllRelatedVersions2(out relatedVersionIDs, VersionsToProcess, ConfiguratorID);
                if (iReturn == AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile)
                {
                    foreach (Guid g in relatedVersionIDs)
                    {
                        VersionIDList.Add(g);
                    }
                }
            }
            else
            {
                // The SOAP proxy expects arrays, so the input list is converted and the returned
                // array is copied into the caller's list.
                Guid[] versionIDs = VersionsToProcess.ToArray();
                Guid[] returnedVersionIDs = new Guid[1];
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn = darService.GetAllRelatedVersions2(out returnedVersionIDs, versionIDs, ConfiguratorID);

                if (iReturn == AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile)
                {
                    foreach (Guid g in returnedVersionIDs)
                    {
                        VersionIDList.Add(g);
                    }
                }
            }
            return iReturn;
        }
        #endregion
        
        #region IsAlive

        /// <summary>
        /// Probes an update server without any session header; the boolean answer comes straight
        /// from the service.
        /// </summary>
        public bool IsAlive(string bestserver)
        {
            if (UseWCF(bestserver))
            {
                // The empty session ID means no header behavior is attached, and the channel is
                // cached under the key "server|".
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(bestserver, "", false);
                return oWCF.IsAlive();
            }
            else
            {
                // The overload without a session ID leaves the SOAP header unset.
                AutoloaderServices darService = CreateAutoloaderServices(bestserver);
                return darService.IsAlive();
            }           
        }
        #endregion

        #region GetCustomDBLastUpdate
        /// <summary>
        /// The WCF operation takes LastUpdate by ref, so the caller's value is sent, whereas the
        /// SOAP proxy takes it as out and overwrites it.
        /// </summary>
        public AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode iReturn;
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn = oWCF.GetCustomDBLastUpdate(UserID, ref LastUpdate);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn = darService.GetCustomDBLastUpdate(UserID, out LastUpdate);
            }

            return iReturn;
        }
        #endregion

        #region GetCustomDBLastUpdateForMachine
        /// <summary>
        /// Same as GetCustomDBLastUpdate but keyed by machine ID: ref on WCF, out on SOAP.
        /// </summary>
        public AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode iReturn;
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn = oWCF.GetCustomDBLastUpdateForMachine(MachineID, ref LastUpdate);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn = darService.GetCustomDBLastUpdateForMachine(MachineID, out LastUpdate);
            }
            return iReturn;
        }
        #endregion

        #region SetCustomDBLastUpdate
        /// <summary>
        /// Stores the date for a user on the update server and returns the service's code.
        /// </summary>
        public AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode iReturn;
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn = oWCF.SetCustomDBLastUpdate(UserID, LastUpdate);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn = darService.SetCustomDBLastUpdate(UserID, LastUpdate);
            }
            return iReturn;
        }
        #endregion

        #region SetCustomDBLastUpdateForMachine
        /// <summary>
        /// Stores the date for a machine on the update server and returns the service's code.
        /// </summary>
        public AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode iReturn;
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn =  oWCF.SetCustomDBLastUpdateForMachine(MachineID, LastUpdate);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn =  darService.SetCustomDBLastUpdateForMachine(MachineID, LastUpdate);
            }
            return iReturn;
        }
        #endregion

        #region IsUserInternal
        /// <summary>
        /// Both transports take InternalUser by ref, so the service can read the caller's value and
        /// replace it.
        /// </summary>
        public AutoloaderReturnCode IsUserInternal(string UserID, ref bool InternalUser, string UpdateServer, string SessionID)
        {
            AutoloaderReturnCode iReturn;
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn =  oWCF.IsUserInternal(UserID, ref InternalUser);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn =  darService.IsUserInternal(UserID, ref InternalUser);
            }
            return iReturn;
        }
        #endregion

        #region DoesDotNetVersionExist
        /// <summary>
        /// Returns the service's boolean for the given framework version string.
        /// </summary>
        public bool DoesDotNetVersionExist(string DotNetVersion, string UpdateServer, string SessionID)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                return oWCF.DoesDotNetVersionExist(DotNetVersion);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                return darService.DoesDotNetVersionExist(DotNetVersion);
            }
        }
        #endregion

        #region UpdateMachinesAutoloaderLastStarted
        /// <summary>
        /// Records the start for the given machine and returns the service's code.
        /// </summary>
        public AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(string UpdateServer, string SessionID, Guid MachineID)
        {
            AutoloaderReturnCode iReturn;
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                iReturn =  oWCF.UpdateMachinesAutoloaderLastStarted(MachineID);
            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
                iReturn =  darService.UpdateMachinesAutoloaderLastStarted(MachineID);
            }
            return iReturn;
        }
        #endregion

        #region AuthenticateUserSimple
        /// <summary>
        /// Authenticates through the secure service found by FindBestServer. userID, sessionID and
        /// passwordExpirationDate are filled by the service through ref.
        /// </summary>
        public bool AuthenticateUserSimple(string username, string password, ref Guid userID, ref string sessionID, string AuthenticationKey, ref DateTime passwordExpirationDate)
        {
            bool bAuthenticated = false;
            // This overload attaches no session header, because no session exists before sign-in.
            SecureServices darService = CreateSecureServices();
            if (darService != null)
            {
                bAuthenticated = darService.AuthenticateUserSimple(username, password, ref userID, ref sessionID, AuthenticationKey, ref passwordExpirationDate);
            }
            else
            {
                // Throws when no listed server answers, instead of returning false, so a caller
                // can tell a failed sign-in from an unreachable server.
                throw new Exception("NoServerFound");
            }
            return bAuthenticated;
        }
        #endregion

        #region GetUserSettings
        public string GetUserSettings(string sUpdateServer, string sSessionID, string userID)
        {
            string darReturn = string.Empty;
            if (UseWCF(sUpdateServer))
            {
                // On the WCF path the string the service returns is the result.
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                darReturn = oWCF.GetUserSettings(userID);
            }
            else
            {
                CreateAutoloaderServices(sUpdateServer, sSessionID);
            }
            return darReturn;
        }
        #endregion

        #region GetClients
        /// <summary>
        /// Leaves oC untouched when no server answers; otherwise it holds the client XML that the
        /// service put into the UserXml object.
        /// </summary>
        public void GetClients(Guid UserID, ref string oC)
        {
            SecureServices darService = CreateSecureServices();
            if (darService != null)
            {
                UserXml oUserXml = new UserXml();
                // The service fills the UserXml through ref, and only its sUserToClientXml field
                // is handed back.
                darService.GetClients(UserID, ref oUserXml);
                oC = oUserXml.sUserToClientXml;
            }
        }
        #endregion

        #region IsAlive
        /// <summary>
        /// Reports whether any listed secure server responds. FindBestServer already probes with
        /// IsAlive, so a server that answers is asked twice.
        /// </summary>
        public bool IsAlive()
        {
            bool bAlive = false;
            SecureServices darService = CreateSecureServices();
            if (darService != null)
            {
                bAlive = darService.IsAlive();
            }
            return bAlive;
        }
        #endregion

        #region GetDataCacheOptions
        /// <summary>
        /// Returns an empty string when no server answers; otherwise it returns whatever the
        /// service wrote into the ref string.
        /// </summary>
        public string GetDataCacheOptions(Guid UserID, Guid MachineID)
        {
            string sOptions = string.Empty;
            SecureServices darService = CreateSecureServices();
            if (darService != null)
            {
                darService.GetUserCacheOptions(ref sOptions, UserID, MachineID);
            }
            return sOptions;
        }
        #endregion

        #region InitializeVersioning
        /// <summary>
        /// When no server answers, outputParams is set to empty and UnableToDownloadServerManifest
        /// is returned, the same fallback used by GetCenterpointDBPassword.
        /// </summary>
        public AutoloaderReturnCode InitializeVersioning(string inputParams, out string outputParams)
        {
            SecureServices darService = CreateSecureServices();
            if (darService != null)
            {
                return darService.InitializeVersioning(inputParams, out outputParams);
            }
            outputParams = string.Empty;
            return AutoloaderReturnCode.UnableToDownloadServerManifest;
        }
        #endregion

        /// <summary>
        /// Tries each listed server in order by calling IsAlive on base URL plus suffix. The first
        /// one that answers is moved to the front of the list and index 0 is returned; -1 means
        /// none answered.
        /// </summary>
        private int FindBestServer(string sServiceType)
        {
            int darIndex = -1;
            string sServer = "";
            // One proxy object is reused for every probe, and only its Url changes between
            // attempts.
            SecureServices darService = new SecureServices();
            for (int i = 0; i < m_lServers.Count; i++)
            {
                // An exception from one server, such as a timeout, is swallowed and the loop tries
                // the next entry.
                try
                {
                    // Empty entries are skipped without a probe.
                    if (m_lServers[i].Length > 0)
                    {
                        darService.Url = m_lServers[i] + sServiceType;
                        // The timeout is in milliseconds, so each unreachable server can cost up
                        // to 10 seconds; three dead servers mean up to about 30 seconds before -1.
                        darService.Timeout = 10000;
                        if (darService.IsAlive())
                        {
                            // Move the responding server to the front of the list.
                            sServer = m_lServers[i];
                            // Given [A, B, C] where only B answers, the list becomes [B, A, C] and
                            // 0 is returned, so the next probe starts with B.
                            m_lServers.RemoveAt(i);
                            m_lServers.Insert(0, sServer);
                            darIndex = 0;
                            // Stopping at the first answer keeps the remaining servers in their
                            // order and unprobed.
                            break;
                        }
                    }
                }
                catch
                {
                }
            }
            return darIndex;
        }

        /// <summary>
        /// Builds a new SOAP proxy on every call, with no caching, and sets the session ID in its
        /// header.
        /// </summary>
        private AutoloaderServices CreateAutoloaderServices(string Server, string SessionID)
        {
            AutoloaderServices r = new AutoloaderServices();
            r.Url = Server;
            r.ZALDETIASoapHeaderValue = new ZALDETIASoapHeader();
            r.ZALDETIASoapHeaderValue.SessionID = SessionID;
            return r;
        }

        /// <summary>
        /// Header-less variant used only by IsAlive(string), where no session is required.
        /// </summary>
        private AutoloaderServices CreateAutoloaderServices(string Server)
        {
            AutoloaderServices r = new AutoloaderServices();
            r.Url = Server;
            return r;
        }

        /// <summary>
        /// Joins folder and file name with a backslash. It then throws InvalidDataException unless
        /// the normalized result lies strictly inside the normalized folder.
        /// </summary>
        private static string GetPathInFolder(string folder, string fileName)
        {
            string path = folder + "\\" + fileName;
            // The trailing separator makes the prefix test match whole folder names, so "C:\dl2\x"
            // does not pass as inside "C:\dl".
            string baseFull = Path.GetFullPath(folder + "\\");
            string full = Path.GetFullPath(path);
            // With folder "C:\dl", the name "..\x.exe" resolves to "C:\x.exe" and is rejected. An
            // empty name resolves to "C:\dl\" itself, whose length equals the base length, and is
            // also rejected.
            if (!full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) || full.Length == baseFull.Length)
            {
                throw new InvalidDataException("Invalid file name: " + fileName);
            }
            // Returns the joined path rather than the normalized one, so callers use the path as
            // built from their inputs.
            return path;
        }

        /// <summary>
        /// Appends Data to the end of the file, creating the file if it is missing; successive
        /// calls therefore lay chunks down in call order.
        /// </summary>
        private void SaveFile(string FileAndPath, byte[] Data)
        {
            // OpenOrCreate keeps the existing content; only the position set on the next line
            // makes the write an append.
            FileStream fs = new FileStream(FileAndPath, System.IO.FileMode.OpenOrCreate);

            // Write the data to the end of the file.
            fs.Position = fs.Length;

            // Create a BinaryWriter to write binary data.
            BinaryWriter w = new BinaryWriter(fs);

            // Write the data
            w.Write(Data);

            // Closing the BinaryWriter flushes it and closes the underlying stream, so the later
            // fs.Close has nothing left to release.
            w.Close();
            fs.Close();

            fs = null;
        }


        /// <summary>
        /// Reports through canAutoload whether the session may download. Older services answer with
        /// a bare boolean, and newer ones also return a code.
        /// </summary>
        public AutoloaderReturnCode CanAutoloaderDownload(string sUpdateServer, string sSessionID, out bool canAutoload)
        {
            // The success value is assumed here and is only replaced on the Improved path.
            AutoloaderReturnCode iReturn = AutoloaderReturnCode.SuccessfulDownloadOfDotNetFrameworkUpdateFile;
            canAutoload = true;
            ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = null;
            AutoloaderServices darService = null;
            if (UseWCF(sUpdateServer))
            {
                oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID,false);
                // A lifted comparison on a null Nullable is false, so null and versions Three or
                // higher take the Improved call. Only a set version below Three takes the old
                // call.
                if (this.m_eAutoloaderServicesVersion < AutoloaderServicesVersion.Three && this.m_eAutoloaderServicesVersion.HasValue)
                {
                    // The old operation returns only a boolean, so iReturn stays at the success
                    // value even when downloading is refused.
                    canAutoload = oWCF.CanAutoloaderDownload();
                }
                else
                {
                    iReturn = oWCF.CanAutoloaderDownloadImproved(out canAutoload);
                }
            }
            else
            {
                darService = CreateAutoloaderServices(sUpdateServer, sSessionID);
                // Same rule as the WCF branch with the operands swapped; the HasValue check does
                // not change the result because a null comparison is already false.
                if (this.m_eAutoloaderServicesVersion.HasValue && this.m_eAutoloaderServicesVersion < AutoloaderServicesVersion.Three)
                {
                    canAutoload = darService.CanAutoloaderDownload();
                }
                else
                {
                    iReturn = darService.CanAutoloaderDownloadImproved(out canAutoload);
                }
            }

            return iReturn;
        }

        /// <summary>
        /// Locates a responding server through FindBestServer and builds a new SOAP client for it
        /// without a session header. It returns null when no server answered.
        /// </summary>
        private SecureServices CreateSecureServices()
        {
            SecureServices darService = null;
            // Every call reprobes the list, so each secure-service method pays the probe cost
            // again.
            int darIndex = this.FindBestServer(m_sSecureService);
            if (darIndex > -1)
            {
                darService = new SecureServices();
                // Index 0 is the server FindBestServer just moved to the front, which is the one
                // that answered.
                darService.Url = m_lServers[darIndex] + m_sSecureService;
            }
            return darService;
        }

        /// <summary>
        /// Same lookup as the parameterless overload, but the client carries the given session ID
        /// in its own ZALDETIASoapHeader type.
        /// </summary>
        private SecureServices CreateSecureServices(string SessionID)
        {
            SecureServices darService = null;
            int darIndex = this.FindBestServer(m_sSecureService);
            if (darIndex > -1)
            {
                darService = new SecureServices();
                darService.Url = m_lServers[darIndex] + m_sSecureService;
                // This header type is the one from the sSecureServices namespace, separate from
                // the AutoloaderServices header type.
                darService.ZALDETIASoapHeaderValue = new ZALDETIA.Autoloader.sSecureServices.ZALDETIASoapHeader();
                darService.ZALDETIASoapHeaderValue.SessionID = SessionID;
            }
            return darService;
        }

        /// <summary>
        /// Builds a new Service1 client for the given URL on every call, with no session header and
        /// no server probing.
        /// </summary>
        private Service1 CreateBaseCampServices(string WebServicesURL)
        {
            Service1 darService = new Service1();
            darService.Url = WebServicesURL;
            return darService;
        }

        /// <summary>
        /// Returns one channel per encoding and keeps it in oMTOMWCF or oTextWCF. A later call for
        /// that encoding returns the same channel only when it passes the same UpdateServer and
        /// SessionID and the channel has not faulted or closed; otherwise a new channel is built.
        /// The binding settings in force when a channel is built stay in effect for that channel.
        /// </summary>
        private ZALDETIA.WCF.IAutoloaderServicesWCF CreateAutoloaderServicesWCF(string UpdateServer, string SessionID, bool UseMTOM)
        {
            //if we have already created the object, then don't create it again
            string sKey = UpdateServer + "|" + SessionID;
            if (UseMTOM && oMTOMWCF != null && sKey == m_sMTOMWCFKey && IsChannelUsable(oMTOMWCF))
            {
                return oMTOMWCF;
            }
            if (!UseMTOM && oTextWCF != null && sKey == m_sTextWCFKey && IsChannelUsable(oTextWCF))
            {
                return oTextWCF;
            }

            // Reached only when no usable cached channel matches; every binding setting below is
            // read from the current properties.
            System.ServiceModel.WSHttpBinding binding = new System.ServiceModel.WSHttpBinding();
            // All three limits come from the same property, so raising WCFMaxMessageSize raises
            // the string, array and message limits together.
            binding.ReaderQuotas.MaxStringContentLength = this.WCFMaxMessageSize;
            binding.ReaderQuotas.MaxArrayLength = this.WCFMaxMessageSize;
            binding.MaxReceivedMessageSize = this.WCFMaxMessageSize;
            if (UpdateServer.ToUpper().StartsWith("HTTPS"))
            {
                binding.Security.Mode = System.ServiceModel.SecurityMode.Transport;
            }
            else
            {
                binding.Security.Mode = System.ServiceModel.SecurityMode.None;
            }
            System.ServiceModel.EndpointAddress endpoint;
            if (UseMTOM)
            {
                // MTOM encoding sends binary payloads as raw parts instead of Base64 text, which
                // is why the chunk methods on this channel receive byte arrays.
                binding.MessageEncoding = System.ServiceModel.WSMessageEncoding.Mtom;
                // don't set the timeout unless set to more than 1.
                if (WCFTimeOutMinutes > 1)
                {
                    // With WCFTimeOutMinutes = 5 the send timeout is 0 hours, 5 minutes, 0
                    // seconds; with 1 or less the binding keeps its default.
                    binding.SendTimeout = new System.TimeSpan(0, this.WCFTimeOutMinutes, 0);
                }
                // The MTOM endpoint is the service URL plus "/MTOM", so the service must expose
                // that second address.
                endpoint = new System.ServiceModel.EndpointAddress(UpdateServer + "/MTOM");
            }
            else
            {
                binding.MessageEncoding = System.ServiceModel.WSMessageEncoding.Text;
                // The text channel talks to the URL exactly as given.
                endpoint = new System.ServiceModel.EndpointAddress(UpdateServer);
            }

            WcfClient<ZALDETIA.WCF.IAutoloaderServicesWCF> client;
            if (WCFHttpsViaProxy)
            {
                // The custom binding copies the WSHttpBinding's elements so that its transport
                // element can be replaced.
                System.ServiceModel.Channels.CustomBinding webProxyBinding = new System.ServiceModel.Channels.CustomBinding(binding);
                // Removes the HTTPS transport element and adds
                // ZALDETIA.WCF.HttpsViaProxyTransportBindingElement in its place; all other
                // binding elements are kept.
                webProxyBinding.Elements.Remove<System.ServiceModel.Channels.HttpsTransportBindingElement>();
                webProxyBinding.Elements.Add(new ZALDETIA.WCF.HttpsViaProxyTransportBindingElement());
                client = new WcfClient<ZALDETIA.WCF.IAutoloaderServicesWCF>(webProxyBinding, endpoint);
            }
            else
            {
                client = new WcfClient<ZALDETIA.WCF.IAutoloaderServicesWCF>(binding, endpoint);
            }
           
            // The header-injection behavior is added only when a session ID is given, so the ""
            // passed by IsAlive produces calls without that header.
            if (!String.IsNullOrEmpty(SessionID))
            {
                var inspector = new ZALDETIA.WCF.ZALDETIAHeaderInjectionBehavior(SessionID);
                client.Endpoint.Behaviors.Add(inspector);
            }

            // The new channel replaces the cached one for its encoding, so alternating between two
            // sessions rebuilds the channel on every switch.
            if (UseMTOM)
            {
                oMTOMWCF = client.Channel;
                m_sMTOMWCFKey = sKey;
            }
            else
            {
                oTextWCF = client.Channel;
                m_sTextWCFKey = sKey;
            }


            // Returns the same channel object that was just cached.
            return client.Channel;
        }

        /// <summary>
        /// A channel that is not an ICommunicationObject counts as usable. Otherwise only the
        /// Faulted, Closing and Closed states force a rebuild, so Created, Opening and Opened
        /// channels are reused.
        /// </summary>
        private static bool IsChannelUsable(ZALDETIA.WCF.IAutoloaderServicesWCF channel)
        {
            System.ServiceModel.ICommunicationObject co = channel as System.ServiceModel.ICommunicationObject;
            return co == null || (co.State != System.ServiceModel.CommunicationState.Faulted
                && co.State != System.ServiceModel.CommunicationState.Closing
                && co.State != System.ServiceModel.CommunicationState.Closed);
        }

        /// <summary>
        /// Returns the service's string for the user, or "" if the chosen service returns nothing
        /// else.
        /// </summary>
        public string GetClientsForUser(string sUpdateServer, string sSessionID, Guid gUserID)
        {
            string darReturn = "";

            if (UseWCF(sUpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                darReturn = oWCF.GetClientsForUser(gUserID);
            }
            else
            {
                AutoloaderServices darService = this.CreateAutoloaderServices(sUpdateServer, sSessionID);
                darReturn = darService.GetClientsForUser(gUserID);
            }

            return darReturn;
        }

        /// <summary>
        /// The WCF operation takes all four values by ref, so the caller's values are sent, while
        /// the SOAP proxy takes them as out and overwrites them.
        /// </summary>
        public void GetAutoloaderThrottleSettings(string sUpdateServer, string sSessionID, ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled)
        {
            if (UseWCF(sUpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                oWCF.GetAutoloaderThrottleSettings(ref iMaxSimultaneousConnections, ref sEmail, ref sProfile, ref bIsThrottled);
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(sUpdateServer, sSessionID);
               darService.GetAutoloaderThrottleSettings(out iMaxSimultaneousConnections, out sEmail, out sProfile, out bIsThrottled);
            }

        }

        /// <summary>
        /// Sends the MAC address and progress value to the update server; the service's reply is
        /// not returned.
        /// </summary>
        public void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMacAddress, int iProgress)
        {
            if (UseWCF(sUpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                oWCF.InsertOrUpdateAutoloaderThrottleRecord(sMacAddress, iProgress);
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(sUpdateServer, sSessionID);
               darService.InsertOrUpdateAutoloaderThrottleRecord(sMacAddress, iProgress);
            }
        }

        /// <summary>
        /// Forwards the XML string unchanged; nothing comes back to the caller.
        /// </summary>
        public void InsertAutoloaderServerSideRecords(string updateServer, string sessionID, string recordsXml)
        {
            if (UseWCF(updateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(updateServer, sessionID, false);
                oWCF.InsertAutoloaderServerSideRecords(recordsXml);
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(updateServer, sessionID);
               darService.InsertAutoloaderServerSideRecords(recordsXml);
            }
        }

        /// <summary>
        /// The session ID goes both into the transport header and into the operation's own
        /// arguments.
        /// </summary>
        public void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                oWCF.InsertAutoloaderSession(SessionID, UserID, MachineID, StartTime);
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
               darService.InsertAutoloaderSession(SessionID, UserID, MachineID, StartTime);
            }
        }

        /// <summary>
        /// Like InsertAutoloaderSession, it passes the session ID as an argument as well as in the
        /// header, together with the status and end time.
        /// </summary>
        public void UpdateAutoloaderSession(string UpdateServer, string SessionID, int Status, DateTime EndTime)
        {
            if (UseWCF(UpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(UpdateServer, SessionID, false);
                oWCF.UpdateAutoloaderSession(SessionID, Status, EndTime);
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(UpdateServer, SessionID);
               darService.UpdateAutoloaderSession(SessionID, Status, EndTime);
            }
        }

        /// <summary>
        /// Returns the service's boolean for the comma-separated or otherwise formatted client ID
        /// string exactly as the caller gives it.
        /// </summary>
        public bool GetAutoloaderThrottleClientExceptions(string sUpdateServer, string sSessionID, string sClientIDs)
        {
            bool darReturn = false;
            if (UseWCF(sUpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                darReturn = oWCF.GetAutoloaderThrottleClientExceptions(sClientIDs);
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(sUpdateServer, sSessionID);
               darReturn = darService.GetAutoloaderThrottleClientExceptions(sClientIDs);
            }
            return darReturn;
        }

        /// <summary>
        /// Returns the service's count, or 0 as set here if the call returns nothing else.
        /// </summary>
        public int GetAutoloaderThrottleRecordCount(string sUpdateServer, string sSessionID)
        {
            int darCount = 0;
            if (UseWCF(sUpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                darCount = oWCF.GetAutoloaderThrottleRecordCount();
            }
            else
            {
               AutoloaderServices darService = CreateAutoloaderServices(sUpdateServer, sSessionID);
               darCount = darService.GetAutoloaderThrottleRecordCount();
            }
            return darCount;
        }
        /// <summary>
        /// Always assigns a fresh list. WCF replaces it with the service's list, while SOAP copies
        /// the returned int array into it in order.
        /// </summary>
        public void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable)
        {
            lAllowable = new List<int>();
            int[] ia = new int[1];
            if (UseWCF(sUpdateServer))
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF oWCF = CreateAutoloaderServicesWCF(sUpdateServer, sSessionID, false);
                oWCF.GetListOfAllowablePK(out lAllowable);

            }
            else
            {
                AutoloaderServices darService = CreateAutoloaderServices(sUpdateServer, sSessionID);
                // The one-element array created above is discarded; the proxy's returned array
                // takes its place.
                ia = darService.GetListOfAllowablePK();
                if (lAllowable == null)
                {
                    lAllowable = new List<int>();
                }
                foreach(int i in ia)
                {
                    lAllowable.Add(i);
                }
            }
        }


        /// <summary>
        /// Sends the XML to the given URL through a new Service1 client; the service's reply is not
        /// returned.
        /// </summary>
        public void ProcessPerformanceData(string WebServicesURL, string XML)
        {
            Service1 darService = CreateBaseCampServices(WebServicesURL);
            darService.SendPerformanceData(XML);
        }
    }

    #region Helper Class and Delegate
    /// <summary>
    /// Carries the inputs and results of one framework download between
    /// DownloadDotNetFrameworkInstaller and its worker. The worker writes FileName, ZipFileName,
    /// ReturnCode and Exception, and the caller reads them only after the worker has finished.
    /// </summary>
    class DownloadDotNetFrameworkHelper
    {
        private string m_sDotNetVersion;
        private string m_sZipFileName;
        private string m_sFileName;
        private string m_sPathToSaveFileTo;
        private string m_sSessionID;
        private string m_sUpdateServer;
        private Exception m_eException;
        private ZALDETIA.Autoloader.AutoloaderReturnCode m_eReturnCode;
        /// <summary>
        /// Non-null only in threaded mode; the worker uses it to decide whether to wait for the UI
        /// and send progress.
        /// </summary>
        private ZALDETIA.Autoloader.DotNetUpdateStatus m_oDotNetUpdateStatus;
        public ZALDETIA.Autoloader.DotNetUpdateStatus DotNetUpdateStatus
        {
            get { return m_oDotNetUpdateStatus; }
            set { m_oDotNetUpdateStatus = value; }
        }
        public string DotNetVersion
        {
            get { return m_sDotNetVersion; }
            set { m_sDotNetVersion = value; }
        }
        public string UpdateServer
        {
            get { return m_sUpdateServer; }
            set { m_sUpdateServer = value; }
        }
        public string SessionID
        {
            get { return m_sSessionID; }
            set { m_sSessionID = value; }
        }
        public string PathToSaveFileTo
        {
            get { return m_sPathToSaveFileTo; }
            set { m_sPathToSaveFileTo = value; }
        }
        public string FileName
        {
            get { return m_sFileName; }
            set { m_sFileName = value; }
        }
        public string ZipFileName
        {
            get { return m_sZipFileName; }
            set { m_sZipFileName = value; }
        }
        public Exception Exception
        {
            get { return m_eException; }
            set { m_eException = value; }
        }
        public ZALDETIA.Autoloader.AutoloaderReturnCode ReturnCode
        {
            get { return m_eReturnCode; }
            set { m_eReturnCode = value; }
        }

       
    }

    /// <summary>
    /// Carries the inputs and results of one application installer download between
    /// DownloadApplicationInstaller and its worker. It holds the caller-supplied chunk count and
    /// file name that the framework helper does not need.
    /// </summary>
    class DownloadApplicationInstallHelper
    {
        private int m_iApplicationID;
        private string m_sZipFileName;
        private string m_sFileName;
        private string m_sPathToSaveFileTo;
        private string m_sSessionID;
        private string m_sUpdateServer;
        private Exception m_eException;
        private AutoloaderReturnCode m_eReturnCode;
        /// <summary>
        /// Set only in threaded mode and cleared by the caller after the dialog is disposed.
        /// </summary>
        private ZALDETIA.Autoloader.ApplicationInstallerDownloadStatus m_oApplicationInstallerDownloadStatus;
        /// <summary>
        /// Supplied by the caller; 0 or below makes the worker fail without requesting chunks.
        /// </summary>
        private int m_iTotalFileChunks;
        private string m_sApplicationName;

        public ApplicationInstallerDownloadStatus ApplicationDownloadStatus
        {
            get { return m_oApplicationInstallerDownloadStatus; }
            set { m_oApplicationInstallerDownloadStatus = value; }
        }
        public int ApplicationID
        {
            get { return m_iApplicationID; }
            set { m_iApplicationID = value; }
        }
        public string UpdateServer
        {
            get { return m_sUpdateServer; }
            set { m_sUpdateServer = value; }
        }
        public string SessionID
        {
            get { return m_sSessionID; }
            set { m_sSessionID = value; }
        }
        public string PathToSaveFileTo
        {
            get { return m_sPathToSaveFileTo; }
            set { m_sPathToSaveFileTo = value; }
        }
        public string FileName
        {
            get { return m_sFileName; }
            set { m_sFileName = value; }
        }
        public string ZipFileName
        {
            get { return m_sZipFileName; }
            set { m_sZipFileName = value; }
        }
        public Exception Exception
        {
            get { return m_eException; }
            set { m_eException = value; }
        }
        public AutoloaderReturnCode ReturnCode
        {
            get { return m_eReturnCode; }
            set { m_eReturnCode = value; }
        }


        public int TotalFileChunks
        {
            get { return m_iTotalFileChunks; }
            set { m_iTotalFileChunks = value; }
        }


        public string ApplicationName
        {
            get { return m_sApplicationName; }
            set { m_sApplicationName = value; }
        }


    }

    /// <summary>
    /// WCF client built from a binding and an endpoint address that exposes its channel.
    /// When WCFHttpsViaProxy is set, the binding's HTTPS transport is replaced by
    /// ZALDETIA.WCF.HttpsViaProxyTransportBindingElement so that the client proxy settings are used.
    /// </summary>
    class WcfClient<T> : System.ServiceModel.ClientBase<T> where T : class
    {
        /// <summary>
        /// Passes the binding and endpoint straight to ClientBase; a CustomBinding is accepted here
        /// because the parameter is the base Binding type.
        /// </summary>
        public WcfClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress endpointAddress)
            : base(binding, endpointAddress)
        { }

        /// <summary>
        /// Makes ClientBase's protected Channel property public so that CreateAutoloaderServicesWCF
        /// can cache and return the channel.
        /// </summary>
        public T Channel
        {
            get { return base.Channel; }
        } 
    }
    #endregion
}
