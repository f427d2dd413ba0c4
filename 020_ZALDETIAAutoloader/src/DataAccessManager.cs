/*
 * Routes an autoloader's data requests to three helpers behind one class that implements both the
 * web and the cache data-access interfaces: a web-service access object, a local file cache and a
 * shared global cache. The full Init must run first. It fixes the log folder from the running
 * assembly, then builds the web object, the local cache and the global cache in that order, and
 * stores flags that later calls read. The chunk fetchers try the local cache, then the global
 * cache, then the web service, and report the source they settled on through DownloadSource. Most
 * web wrappers log a failure and rethrow it wrapped; cache wrappers log it and return a failure
 * value.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using IAutoloaderDataAccess;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Most members forward to one of the three helper fields. The helpers are created by different
    /// Init overloads, so a member can run before its helper exists. Its call then fails inside its
    /// own try block: most web wrappers rethrow, and cache wrappers return false or
    /// eCacheReadError. The global-cache members have no try block, so the NullReferenceException
    /// escapes unlogged.
    /// </summary>
    public class DataAccessManager : IAutoloaderDataAccess.IAutoloaderDataAccess, IAutoloaderCacheDataAccess
    {
        #region Private Members

        /// <summary>
        /// Folder of the executing assembly, with no trailing backslash. Whichever Init overload
        /// runs first fills it, and within this class it is used only to place the log.
        /// </summary>
        private string m_sAppPath;
        /// <summary>
        /// Typed as the interface but always created as the concrete AutoloaderWebDataAccess by
        /// Init(List&lt;string&gt;, string), and the casts in Init and SetWebServiceVersion rely on
        /// that. Calling that Init again replaces the object, and this class does not carry over
        /// settings pushed onto the old one.
        /// </summary>
        private IAutoloaderDataAccess.IAutoloaderDataAccess m_oWebServicesDataAccess;
        /// <summary>
        /// Log writer rooted at m_sAppPath. PostMessage checks it for null, so a failure that
        /// happens before any Init is dropped rather than logged.
        /// </summary>
        private DataAccessLogUtility m_oLog;

        /// <summary>
        /// Local cache helper, created and given the log by Init(string). It stays null after a
        /// web-only Init. The cache wrappers then catch the resulting NullReferenceException and
        /// return their failure value, while ClearOldCacheLocks checks for null and returns true.
        /// </summary>
        private IAutoloaderCacheDataAccess m_oCacheDataAccess;
        /// <summary>
        /// Shared cache helper, assigned only by the full Init. The chunk fetchers reach it only
        /// under the conditions checked in their global stage. DoesGlobalCacheExist and
        /// GlobalDataCacheIsValid call it directly, with no null check and no try block.
        /// </summary>
        private IAutoloaderGlobalCacheDataAccess m_oGlobalCacheDataAccess;

        private bool m_bDataCacheEnabled;
        /// <summary>
        /// Both flags are read on every chunk fetch rather than captured once, so setting
        /// IsInternalUser or GlobalCacheEnabled after Init changes the very next fetch. The global
        /// cache is consulted only while this flag is false and m_bGlobalCacheEnabled is true.
        /// </summary>
        private bool m_bIsInternalUser;
        private bool m_bGlobalCacheEnabled;


        #endregion

        #region IAutoloaderDataAccess Members

        /// <summary>
        /// Sets up all three helpers in a fixed order. The path and log are built first, so the two
        /// narrower Init overloads skip their own setup and share this log. The WCF settings can
        /// only be applied once the web object exists. The global cache comes last. Nothing here is
        /// caught, so an exception part way through leaves the later fields unset.
        /// </summary>
        public void  Init(List<string> WebServers, string secureService, bool bAutoloaderCacheEnabled,
            string sAutoloaderCacheDirectory, string sGlobalCacheLocation, string sGlobalCacheUser,
            string sGlobalCachePassword, string sGlobalCacheDomain, bool bInternalUser,
            bool bGlobalCacheEnabled, bool bWCFHttpsViaProxy, int WCFMaxMessageSize, int WCFTimeOutMinutes)
        {
                m_sAppPath = Assembly.GetExecutingAssembly().Location;
                // Cuts the assembly's full file path at its last backslash to keep only the
                // folder. For example, C:\Apps\Loader\Manager.dll becomes C:\Apps\Loader. A
                // location with no backslash makes LastIndexOf return -1, and Substring then
                // throws ArgumentOutOfRangeException.
                m_sAppPath = m_sAppPath.Substring(0, m_sAppPath.LastIndexOf("\\"));

                // Creating the log here, before the two narrower Init calls, means both of them
                // find a non-null path and log and skip building their own.
                m_oLog = new DataAccessLogUtility(m_sAppPath);

                // Web Services
                Init(WebServers, secureService);
                // The proxy, message-size and timeout settings go onto the concrete web object,
                // reached by a cast, after that object's own Init has run.
                if (m_oWebServicesDataAccess != null)
                {
                    AutoloaderWebDataAccess.AutoloaderWebDataAccess webaccess = (AutoloaderWebDataAccess.AutoloaderWebDataAccess)m_oWebServicesDataAccess;
                    webaccess.WCFHttpsViaProxy = bWCFHttpsViaProxy;
                    webaccess.WCFMaxMessageSize = WCFMaxMessageSize;
                    webaccess.WCFTimeOutMinutes = WCFTimeOutMinutes;
                }

                m_bDataCacheEnabled = bAutoloaderCacheEnabled;

                // Cache directory
                Init(sAutoloaderCacheDirectory);

                // These two flags decide, on each fetch, whether the global cache stage runs at
                // all. See the check in GetFileChunkNZip.
                m_bIsInternalUser = bInternalUser;
                m_bGlobalCacheEnabled = bGlobalCacheEnabled;

                // The global cache is built fresh on each full Init and handed its location and
                // credentials. No other member of this class assigns this field.
                m_oGlobalCacheDataAccess = new AutoloaderGlobalCacheDataAccess.AutoloaderGlobalCacheDataAccess();
                m_oGlobalCacheDataAccess.Init(sGlobalCacheLocation, sGlobalCacheUser, sGlobalCachePassword, sGlobalCacheDomain);
        }
        /// <summary>
        /// Forwards a per-service version number to the concrete web object. Before the web Init
        /// has run it does nothing, so a version set that early is lost rather than kept for later.
        /// </summary>
        public void SetWebServiceVersion(string serviceName, int serviceVersion)
        {
            if (m_oWebServicesDataAccess != null)
            {
                AutoloaderWebDataAccess.AutoloaderWebDataAccess webaccess = (AutoloaderWebDataAccess.AutoloaderWebDataAccess)m_oWebServicesDataAccess;

                webaccess.SetWebServiceVersion(serviceName, serviceVersion);
            }
        }

        /// <summary>
        /// Returns one zipped file chunk from the first source that gives a non-empty array. It
        /// tries the local cache if UseDataCache is set, then the global cache under the flag
        /// checks below, then the web service if allowDownloadFromWebServer is set. DownloadSource
        /// ends as the CacheRoleCode of the last stage reached. Arc says why no data came back. Any
        /// exception is logged and yields null, with DownloadSource left at the stage that was
        /// running.
        /// </summary>
        public byte[] GetFileChunkNZip(string sFileName, string sUpdateServer, string sSessionID, int iChunkSize, bool UseDataCache, ref bool FileInCache, out int DownloadSource, ref AutoloaderReturnCode Arc, bool useGlobalDataCache, bool allowDownloadFromWebServer)
        {
            byte[] FileChunk = null;
            // Starting at None means the out parameter is assigned on every path, including the
            // early returns and the catch.
            DownloadSource = (int)CacheRoleCode.None;

            try
            {
                // Try to get data from local cache
                if (UseDataCache)
                {
                    // Else: We'll try to get the file from the cache, else we'il
                    // go to the web service
                    DownloadSource = (int)CacheRoleCode.Local;
                    // The cache wrapper returns false on a miss or an exception. A true result
                    // with a null or zero-length chunk also counts as a miss, so the search moves
                    // on. DownloadSource is Local at this point, but whichever later stage runs
                    // overwrites it.
                    if (GetFileChunkNZip(ref FileChunk, sFileName, iChunkSize))
                    {
                        if (FileChunk != null && FileChunk.Length > 0)
                        {
                            // Only a local hit sets FileInCache, and the flag is never cleared
                            // here. On every other path the caller's variable keeps whatever value
                            // it held before the call.
                            FileInCache = true;
                            return (FileChunk);
                        }
                    }
                }

                // Example: with m_bIsInternalUser false, m_bGlobalCacheEnabled true and
                // useGlobalDataCache true, the global cache is tried. If any one of the three
                // differs, this block is skipped and the web stage decides.
                if (!m_bIsInternalUser && m_bGlobalCacheEnabled
                    && useGlobalDataCache)
                {
                    DownloadSource = (int)CacheRoleCode.Global;

                    // A kill file in the global cache stops the whole fetch. It returns null with
                    // eAutoloaderInactive and never falls back to the web service, even when
                    // allowDownloadFromWebServer is true.
                    if (!m_oGlobalCacheDataAccess.IsKillFileExist())
                    {
                        if (m_oGlobalCacheDataAccess.GetFileChunkNZip(ref FileChunk, sFileName, iChunkSize))
                        {
                            if (FileChunk != null && FileChunk.Length > 0)
                            {
                                // A global hit returns without touching FileInCache or Arc, so Arc
                                // keeps the value the caller passed in and only DownloadSource
                                // shows where the data came from.
                                return (FileChunk);
                            }
                        }
                    }
                    else
                    {
                        Arc = AutoloaderReturnCode.eAutoloaderInactive;
                        return (null);
                    }
                }

                // Reached after every cache miss. Example: UseDataCache is true and the local
                // chunk is empty, the global block is skipped, and allowDownloadFromWebServer is
                // true. DownloadSource then becomes Remote, and the server is asked whether this
                // session may download.
                if (allowDownloadFromWebServer)
                {
                    DownloadSource = (int)CacheRoleCode.Remote;

                    bool bIsValidAccount = true;

                    // The server's answer replaces whatever Arc the caller passed. The web object
                    // is called directly rather than through this class's CanAutoloaderDownload
                    // wrapper, so an exception here is logged once by the catch below and turns
                    // into a null result instead of a rethrow.
                    Arc = m_oWebServicesDataAccess.CanAutoloaderDownload(sUpdateServer, sSessionID, out bIsValidAccount);
                    if (Arc == AutoloaderReturnCode.eDeserializationComplete && bIsValidAccount != false)
                    {
                        // The download runs only when the code is eDeserializationComplete and the
                        // account is valid. The web wrapper returns null on failure instead of
                        // throwing, so a failed transfer ends with a null chunk while Arc still
                        // reads eDeserializationComplete.
                        FileChunk = GetFileChunkNZip(sFileName, sUpdateServer, sSessionID);
                    }
                    else if (!bIsValidAccount)
                    {
                        // An invalid account replaces any server code with eAutoloaderInactive. If
                        // the account is valid but the code is something else, neither branch
                        // runs, and the chunk stays null with that server code left in Arc.
                        Arc = AutoloaderReturnCode.eAutoloaderInactive;
                    }
                }
                else
                {
                    // With web downloads turned off, the source goes back to None and Arc names
                    // the machine setting. The null chunk then falls through to the final return.
                    DownloadSource = (int)CacheRoleCode.None;
                    Arc = AutoloaderReturnCode.eDownloadsDisallowedPerMachineSettings;
                }
            }
            catch (Exception e)
            {
                // Exceptions from the global cache or the download check end here. Arc is not
                // changed, so it may still hold the caller's value or the server's code.
                PostMessage(e);
                return (null);
            }

            // A null here with Arc at eDeserializationComplete means the web transfer itself
            // failed and was logged by the web wrapper.
            return (FileChunk);
        }

        /// <summary>
        /// Older signature for callers that neither ask for the download source nor use the global
        /// cache. It passes useGlobalDataCache false and allowDownloadFromWebServer true, so only
        /// the local cache and the web service are tried, and the source code is discarded.
        /// </summary>
        [Obsolete]
        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID, bool UseDataCache, ref bool FileInCache, ref AutoloaderReturnCode Arc)
        {
            int i;
            return GetFileChunkNCompress(fileName, index, ref FileZipType, UpdateServer, SessionID, UseDataCache, ref FileInCache, out i, ref Arc, false, true);
        }

        /// <summary>
        /// Asks the global cache whether a cache exists at CachePath. With no try block, a call
        /// before the full Init throws the null-field exception straight to the caller and logs
        /// nothing.
        /// </summary>
        public bool DoesGlobalCacheExist(string CachePath)
        {
            return m_oGlobalCacheDataAccess.DoesCacheExist(CachePath);
        }

        /// <summary>
        /// Older signature that also hides the return code. Arc is a local primed with
        /// eDeserializationComplete, so the caller sees only the chunk or null and cannot tell an
        /// inactive or disallowed download from a miss. Like the other obsolete overload, it skips
        /// the global cache and allows the web service.
        /// </summary>
        [Obsolete]
        public byte[] GetFileChunkNZip(string sFileName, string sUpdateServer, string sSessionID, int iChunkSize, bool UseDataCache, ref bool FileInCache)
        {
            int i;
            AutoloaderReturnCode Arc = AutoloaderReturnCode.eDeserializationComplete;
            return GetFileChunkNZip(sFileName, sUpdateServer, sSessionID, iChunkSize, UseDataCache, ref FileInCache, out i, ref Arc, false, true);
        }

        /// <summary>
        /// Runs the same local, global and web cascade for chunk number index of a compressed file,
        /// whose compression type travels in FileZipType. It differs in three ways. DownloadSource
        /// becomes Local only on an actual local hit. The global and web stages may rewrite
        /// FileZipType through ref. An invalid account returns null at once.
        /// </summary>
        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID, bool UseDataCache, ref bool FileInCache, out int DownloadSource, ref AutoloaderReturnCode autoloaderRC, bool useGlobalDataCache, bool allowDownloadFromWebServer)
        {
            byte[] FileChunk = null;
            DownloadSource = (int)CacheRoleCode.None;

            try
            {
                // Try to get data from local cache
                if (UseDataCache)
                {
                    // The local cache receives FileZipType by value, so a local hit cannot change
                    // the caller's compression type, unlike the two later stages.
                    if (GetFileChunkNCompress(ref FileChunk, fileName, index, FileZipType))
                    {
                        if (FileChunk != null && FileChunk.Length > 0)
                        {
                            DownloadSource = (int)CacheRoleCode.Local;
                            FileInCache = true;
                            return FileChunk;
                        }
                    }
                }

                if (!m_bIsInternalUser && m_bGlobalCacheEnabled
                    && useGlobalDataCache)
                {
                    // The global stage runs under the same three conditions as in the zipped
                    // fetcher. An empty chunk here falls through to the web stage, while a kill
                    // file ends the fetch below.
                    DownloadSource = (int)CacheRoleCode.Global;

                    if (!m_oGlobalCacheDataAccess.IsKillFileExist())
                    {                        
                        if (m_oGlobalCacheDataAccess.GetFileChunkNCompress(ref FileChunk, fileName, index, ref FileZipType))
                        {
                            if (FileChunk != null && FileChunk.Length > 0)
                            {
                                return (FileChunk);
                            }
                        }
                    }
                    else
                    {
                        // A kill file returns null with eAutoloaderInactive and skips the web
                        // stage entirely, whatever allowDownloadFromWebServer says.
                        autoloaderRC = AutoloaderReturnCode.eAutoloaderInactive;
                        return (null);
                    }
                }

                if (allowDownloadFromWebServer)
                {
                    DownloadSource = (int)CacheRoleCode.Remote;

                    bool bIsValidAccount = true;

                    // The server's answer replaces autoloaderRC. An exception from this direct
                    // call is caught below, logged once, and becomes a null result.
                    autoloaderRC = m_oWebServicesDataAccess.CanAutoloaderDownload(UpdateServer, SessionID, out bIsValidAccount);
                    if (autoloaderRC == AutoloaderReturnCode.eDeserializationComplete
                        && bIsValidAccount != false)
                    {
                        // The web wrapper logs and returns null on failure. This can leave
                        // FileChunk null while autoloaderRC still reads eDeserializationComplete.
                        FileChunk = GetFileChunkNCompress(fileName, index, ref FileZipType, UpdateServer, SessionID);
                    }
                    else if (!bIsValidAccount)
                    {
                        // An invalid account returns at once with eAutoloaderInactive. A valid
                        // account with any other server code falls through and returns the
                        // still-null chunk with that code.
                        autoloaderRC = AutoloaderReturnCode.eAutoloaderInactive;
                        return (null);
                    }
                }
                else
                {
                    // With web downloads off, the result is null and autoloaderRC names the
                    // machine setting. DownloadSource goes back to None even if the global stage
                    // had set it.
                    autoloaderRC = AutoloaderReturnCode.eDownloadsDisallowedPerMachineSettings;
                    DownloadSource = (int)CacheRoleCode.None;
                }
            }
            catch (Exception e)
            {
                PostMessage(e);
                return (null);
            }

            return (FileChunk);
        }

        /// <summary>
        /// Passes the expected file count and version to the global cache's validity check. Like
        /// DoesGlobalCacheExist, it has no try block or null guard.
        /// </summary>
        public bool GlobalDataCacheIsValid(string filePath, int fileCount, string fileVersion)
        {
            return m_oGlobalCacheDataAccess.IsGlobalDataCacheValid(filePath, fileCount, fileVersion);
        }

        /// <summary>
        /// Can be changed after Init, and the next chunk fetch uses the new value. True keeps both
        /// fetchers away from the global cache.
        /// </summary>
        public bool IsInternalUser
        {
            get
            {
                return m_bIsInternalUser;
            }
            set
            {
                m_bIsInternalUser = value;
            }
        }

        /// <summary>
        /// False keeps both fetchers away from the global cache without discarding the helper, so
        /// DoesGlobalCacheExist and GlobalDataCacheIsValid still reach it.
        /// </summary>
        public bool GlobalCacheEnabled
        {
            get
            {
                return m_bGlobalCacheEnabled;
            }
            set
            {
                m_bGlobalCacheEnabled = value;
            }
        }

        #endregion

        #region Public Web Services calls

        /// <summary>
        /// Builds a new web helper for the given server list. When called on its own, it first sets
        /// up the path and log the same way the full Init does. When called from the full Init,
        /// both already exist and that step is skipped.
        /// </summary>
        public void Init(List<string> WebServers, string secureService)
        {
            if (m_sAppPath == null || m_oLog == null)
            {
                //we need to call the init function that actually sets these things up first to
                //make sure it doesn't happen later when they are already being used.
                m_sAppPath = Assembly.GetExecutingAssembly().Location;
                m_sAppPath = m_sAppPath.Substring(0, m_sAppPath.LastIndexOf("\\"));

                m_oLog = new DataAccessLogUtility(m_sAppPath);
            }
            // A new helper is made on every call. The old one is dropped along with anything set
            // on it through SetWebServiceVersion or the WCF properties.
            m_oWebServicesDataAccess = new AutoloaderWebDataAccess.AutoloaderWebDataAccess();
            m_oWebServicesDataAccess.Init(WebServers, secureService);
        }

        /// <summary>
        /// Unlike most wrappers here, this one rethrows with a bare throw after logging, so the
        /// caller gets the original exception type and stack trace.
        /// </summary>
        public bool IsLoggedInRemotely(string bestServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.IsLoggedInRemotely(bestServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                throw;
            }
        }

        /// <summary>
        /// Typical web wrapper: it forwards the call, and on failure it logs the exception and then
        /// throws a plain System.Exception built from it. The original type is not kept and no
        /// inner exception is attached, so callers can only catch Exception and read its text.
        /// </summary>
        public AutoloaderReturnCode GetServerManifest(ref string serverManifest, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerManifest(ref serverManifest, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                // The new message is the original message, a newline, the source, a newline, then
                // the stack trace. A timeout with message M from source S therefore arrives as one
                // message starting with M and S on their own lines.
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Saves an installer under pathToSaveFileTo and reports the saved names through the out
        /// parameters. fileName is cleared first, and zipFileName is left for the web helper to
        /// assign. The eUnknownError default is never returned on failure, because the catch always
        /// throws.
        /// </summary>
        public AutoloaderReturnCode DownloadDotNetFrameworkInstaller(string DotNetVersion, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog)
        {
            AutoloaderReturnCode toReturn = AutoloaderReturnCode.eUnknownError;
            fileName = null;
            try
            {
                toReturn = m_oWebServicesDataAccess.DownloadDotNetFrameworkInstaller(DotNetVersion, UpdateServer, SessionID, pathToSaveFileTo, out fileName, out zipFileName, UseThreadedDialog);
            }
            catch (Exception e)
            {
                PostMessage(e);
                string sStackTrace = e.Message + System.Environment.NewLine + e.Source + System.Environment.NewLine + e.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return toReturn;
        }

        /// <summary>
        /// VersionData is assigned only by the web helper. Every failure path throws, so no normal
        /// return leaves it unassigned.
        /// </summary>
        public AutoloaderReturnCode GetRequiredDotNetVersions(string UpdateServer, string SessionID, out string VersionData)
        {
            AutoloaderReturnCode toReturn = AutoloaderReturnCode.eUnknownError;
            try
            {
                toReturn = m_oWebServicesDataAccess.GetRequiredDotNetVersions(UpdateServer, SessionID, out VersionData);                
            }
            catch (Exception e)
            {
                PostMessage(e);
                string sStackTrace = e.Message + System.Environment.NewLine + e.Source + System.Environment.NewLine + e.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return toReturn;

        }
        /// <summary>
        /// Same shape as the framework installer download. The application's ID, name and expected
        /// chunk count pass through unchanged.
        /// </summary>
        public AutoloaderReturnCode DownloadApplicationInstaller(int ApplicationID, string UpdateServer, string SessionID, string pathToSaveFileTo, out string fileName, out string zipFileName, bool UseThreadedDialog, int TotalChunks, string ApplicationName)
        {
            AutoloaderReturnCode toReturn = AutoloaderReturnCode.eUnknownError;
            fileName = null;
            try
            {                
                toReturn = m_oWebServicesDataAccess.DownloadApplicationInstaller(ApplicationID, UpdateServer, SessionID, pathToSaveFileTo, out fileName, out zipFileName, UseThreadedDialog, TotalChunks, ApplicationName);
            }
            catch (Exception e)
            {
                PostMessage(e);
                string sStackTrace = e.Message + System.Environment.NewLine + e.Source + System.Environment.NewLine + e.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return toReturn;
        }
        /// <summary>
        /// The installs text is filled by the web helper for the given user. A failure is logged
        /// and rethrown wrapped.
        /// </summary>
        public AutoloaderReturnCode DownloadListOfApplicationInstalls(string UpdateServer, string SessionID, Guid userID, out string installs)
        {
            AutoloaderReturnCode toReturn = AutoloaderReturnCode.eUnknownError;            
            try
            {
                toReturn = m_oWebServicesDataAccess.DownloadListOfApplicationInstalls(UpdateServer, SessionID, userID, out installs);
            }
            catch (Exception e)
            {
                PostMessage(e);
                string sStackTrace = e.Message + System.Environment.NewLine + e.Source + System.Environment.NewLine + e.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return toReturn;
        }

        /// <summary>
        /// Returns the helper's yes-or-no answer directly. A failure is rethrown wrapped rather
        /// than reported as false.
        /// </summary>
        public bool DoesDotNetVersionExist(string DotNetVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.DoesDotNetVersionExist(DotNetVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);                
            }            
        }

        /// <summary>
        /// serverManifest is passed by ref. The caller's string goes in, and whatever the helper
        /// assigned stays in the caller's variable even when the call then throws.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName, string UpdateServer, string SessionID)
        {
            try 
            {
                return m_oWebServicesDataAccess.GetServerZippedManifest(ref serverManifest, fileName, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }
        /// <summary>
        /// Fills xmlApplications for one user through the same ref-and-rethrow pattern as the other
        /// manifest requests.
        /// </summary>
        public AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, Guid userID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerManifestForUser(ref xmlApplications, userID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// One web call returns three values through ref: the manifest, the path and the version
        /// ID. The identifying arguments pass through as given.
        /// </summary>
        public AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref Guid configuratorVersionID, string configuratorID, int configuratorVersion,  int pkVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerConfiguratorManifest(ref manifest, ref configuratorPath, ref configuratorVersionID, configuratorID, configuratorVersion, pkVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }
       
        /// <summary>
        /// Returns the PK manifest for one configurator and version pair through serverPKManifest,
        /// with failures logged and rethrown wrapped.
        /// </summary>
        public AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Unzipped form of the manifest request. It also passes sBrand through to the web helper.
        /// </summary>
        public AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerUnzippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID, sBrand);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        
        }

        /// <summary>
        /// Requests the zipped patch manifest with the same arguments as the unzipped request. The
        /// text comes back through serverPKManifest.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerZippedPKPatchManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID, sBrand);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }

        }

        /// <summary>
        /// Zipped form of the manifest request, taking the same seven arguments as the unzipped and
        /// patch variants.
        /// </summary>
        public AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string UpdateServer, string SessionID, string sBrand)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerZippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID, sBrand);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        
        }

        /// <summary>
        /// Reads the manifest from the local cache helper, not the web, and never throws. On
        /// failure pkManifest becomes empty and the method returns its starting
        /// eDownloadsDisallowedPerMachineSettings code after logging.
        /// </summary>
        public AutoloaderReturnCode GetPKManifest(out string pkManifest, string filePathName)
        {
            AutoloaderReturnCode arCode = AutoloaderReturnCode.eDownloadsDisallowedPerMachineSettings;
            
            try
            {
                arCode = m_oCacheDataAccess.GetPKManifest(out pkManifest, filePathName);
            }
            catch (System.Exception excep)
            {
                // An out parameter must be assigned before a normal return, so the catch fills it
                // with an empty string.
                pkManifest = string.Empty;
                PostMessage(excep);
            }

            return arCode;
        }

        /// <summary>
        /// Reads a different manifest from the local cache, in the same way as GetPKManifest. A
        /// failure is logged as one string from the exception's ToString, so type, message and
        /// trace all land in the message field.
        /// </summary>
        public AutoloaderReturnCode GetManualImageManifest(out string manualImageManifest, string filePathName)
        {
            AutoloaderReturnCode arCode = AutoloaderReturnCode.eDownloadsDisallowedPerMachineSettings;
            
            try
            {
                arCode = m_oCacheDataAccess.GetManualImageManifest(out manualImageManifest, filePathName);
            }
            catch (System.Exception excep)
            {
                manualImageManifest = string.Empty;
                PostMessage(excep.ToString());
            }

            return arCode;
        }

        /// <summary>
        /// size is filled by the web helper through ref. Failures rethrow wrapped.
        /// </summary>
        public AutoloaderReturnCode GetFileSize(ref int size, string filename, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetFileSize(ref size, filename, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// totalChunk is filled by the web helper through ref. The caller can use it to bound loops
        /// over the chunk download methods.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetTotalFileChunk(ref totalChunk, filename, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Besides the chunk count, the server reports a Base64 flag through an out parameter. The
        /// SQL-to-Access chunk download methods below each take a Base64 argument of their own.
        /// </summary>
        public AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, out bool Base64)
        {
            try
            {
                return m_oWebServicesDataAccess.GetTotalFileChunkForSQLToAccess(ref totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version, UpdateServer, SessionID,out Base64);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Marked Obsolete. GetListOfXMLRowUpdates below takes the same arguments and fills a
        /// single string instead of a list.
        /// </summary>
        [Obsolete]
        public AutoloaderReturnCode GetXMLRowUpdates(ref List<string> XMLUpdates, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetXMLRowUpdates(ref XMLUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// The updates between the two table versions come back as one string through
        /// IncrementalUpdates.
        /// </summary>
        public AutoloaderReturnCode GetListOfXMLRowUpdates(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetListOfXMLRowUpdates(ref IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Fetches length bytes starting at offset from a server file. Unlike the chunk fetchers'
        /// web stage, it rethrows on failure instead of returning null.
        /// </summary>
        public byte[] GetFileChunk(string fileName, int offset, int length, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetFileChunk(fileName, offset, length, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {        
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Zipped single-chunk download used as the last stage of the zipped fetcher. It is one of
        /// the few web wrappers that swallow failure: it logs and returns null, so callers see a
        /// missing chunk rather than an exception.
        /// </summary>
        public byte[] GetFileChunkNZip(string fileName, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetFileChunkNZip(fileName, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return null;
            }
        }

        /// <summary>
        /// Server-only download of chunk ChunkNumber of a table export. The FromCacheOrServer
        /// variant calls it when no cached copy is used, and it rethrows wrapped on failure.
        /// </summary>
        public byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, string TableName, bool IsForInternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, bool Base64)
        {
            try
            {
                return m_oWebServicesDataAccess.GetSqlToAccessFileChunkNZipFromServer(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, UpdateServer, SessionID, ChunkNumber, Base64);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Server-only download of one chunk of an incremental update, identified by UpdateID and
        /// ChunkNumber.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, bool Base64)
        {
            try
            {
                return m_oWebServicesDataAccess.GetSqlToAccessIncrementalUpdateChunkNZipFromServer(UpdateID, UpdateServer, SessionID, ChunkNumber, Base64);
            }
            catch (System.Exception ex)
            {
                PostMessage(ex);
                string sStackTrace = ex.Message + System.Environment.NewLine + ex.Source + System.Environment.NewLine + ex.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Fetches a whole incremental update in one call, with no chunk number.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID, UpdateServer, SessionID);
            }
            catch (System.Exception ex)
            {
                PostMessage(ex);
                string sStackTrace = ex.Message + System.Environment.NewLine + ex.Source + System.Environment.NewLine + ex.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Serves an incremental-update chunk from the cache file named by CacheFileLocation when
        /// there is one, and otherwise from the server. A null or empty location skips the cache.
        /// On a cache hit DownloadSource is Local and FileInCache becomes true. Otherwise
        /// DownloadSource is Remote, and the server call's exceptions reach the caller wrapped.
        /// </summary>
        public byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromCacheOrServer(int UpdateID, string UpdateServer, string SessionID, int ChunkNumber, string CacheFileLocation, ref bool FileInCache, bool Base64, out int DownloadSource)
        {

            if (!string.IsNullOrEmpty(CacheFileLocation))
            {
                byte[] FileChunk = null;

                // Try to get data from local cache
                if (GetFileChunkNZip(ref FileChunk, CacheFileLocation,-1))
                {
                    // The cache read passes -1 as the chunk size and counts any true result as a
                    // hit, returning the chunk as given with no length check. A cache exception is
                    // caught by the wrapper and treated as a miss.
                    DownloadSource = (int)CacheRoleCode.Local;
                    FileInCache = true;
                    return (FileChunk);
                }
            }
            // FileInCache is left as the caller had it on this path.
            DownloadSource = (int)CacheRoleCode.Remote;
            return GetSqlToAccessIncrementalUpdateChunkNZipFromServer(UpdateID, UpdateServer, SessionID, ChunkNumber, Base64);
        }

        /// <summary>
        /// Same cache-then-server order for a table export chunk. The cache file wins when present,
        /// and the server request carries database, table, filter record, version and chunk number
        /// unchanged.
        /// </summary>
        public byte[] GetSqlToAccessFileChunkNZipFromCacheOrServer(string DatabaseName, string TableName, bool IsForInternalUser, Guid FilterRecord, string Version, string UpdateServer, string SessionID, int ChunkNumber, string CacheFileLocation, ref bool FileInCache, bool Base64, out int DownloadSource)
        {
            if (!string.IsNullOrEmpty(CacheFileLocation))
            {
                byte[] FileChunk = null;

                // Try to get data from local cache
                if (GetFileChunkNZip(ref FileChunk, CacheFileLocation,-1))
                {
                    DownloadSource = (int)CacheRoleCode.Local;
                    FileInCache = true;
                    return (FileChunk);
                }
            }
            // DownloadSource is set before the server call, so it already reads Remote if that
            // call throws.
            DownloadSource = (int)CacheRoleCode.Remote;
            return GetSqlToAccessFileChunkNZipFromServer(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, UpdateServer, SessionID, ChunkNumber, Base64);
        }

        /// <summary>
        /// Compressed-chunk download used by the compressed fetcher. Like its zipped counterpart it
        /// logs and returns null on failure, and the helper may rewrite FileZipType through ref.
        /// </summary>
        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetFileChunkNCompress(fileName, index, ref FileZipType, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return null;
            }
        }

        /// <summary>
        /// dbVersion is filled by the web helper. Failures are logged and rethrown wrapped.
        /// </summary>
        public AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCurrentCenterpointDBVersion(ref dbVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Marked Obsolete but still forwards to the web helper, with the same wrap-and-rethrow
        /// handling.
        /// </summary>
        [Obsolete]
        public AutoloaderReturnCode GetCurrentReportingDBVersion(ref int dbVersion, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCurrentReportingDBVersion(ref dbVersion, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Takes only a session ID, with no update server, and returns the value through an out
        /// parameter. Every failure throws, so Password needs no default here.
        /// </summary>
        public AutoloaderReturnCode GetCenterpointDBPassword(out string Password, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCenterpointDBPassword(out Password, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Same as the call above for the reporting database, but it also names the update server.
        /// </summary>
        public AutoloaderReturnCode GetReportingDBPassword(out string Password, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetReportingDBPassword(out Password, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// One web call fills two return codes and two values, and the method returns nothing
        /// itself. On failure it logs and rethrows with a bare throw, keeping the original
        /// exception.
        /// </summary>
        public void GetReportingDBVersionAndPKVendors(ref AutoloaderReturnCode reportingReturnCode, ref int reportingVersion, ref AutoloaderReturnCode vendorReturnCode, ref string[] vendorBackendNames, string updateServer, string sessionID)
        {
            try
            {
                m_oWebServicesDataAccess.GetReportingDBVersionAndPKVendors(ref reportingReturnCode, ref reportingVersion, ref vendorReturnCode, ref vendorBackendNames, updateServer, sessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                throw;
            }
        }

        /// <summary>
        /// configuratorVersion and workingPath come back through ref for one configurator and user.
        /// </summary>
        public AutoloaderReturnCode GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, Guid configuratorID, Guid UserID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCurrentConfiguratorVersion(ref configuratorVersion, ref workingPath, configuratorID, UserID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Five ref values come back from one call: configurator version, working path, PK version,
        /// the all-brands flag and the brand list. CheckTestPK passes through unchanged.
        /// </summary>
        public AutoloaderReturnCode GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, Guid ConfiguratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCurrentConfiguratorPKInformation(ref configuratorVersion, ref workingPath, ref pkVersion, ref UserHasAccessToAllBrands, ref UserBrands, ConfiguratorID, UserID, CheckTestPK, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// A single serialized list comes back through ref. The caller is left to parse it.
        /// </summary>
        public AutoloaderReturnCode GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCurrentTransformationPKInformation(ref SerializedSynchronizedPKBrandVersionInfoList, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// pkVersion is filled for one configurator and user, with CheckTestPK passed through.
        /// </summary>
        public AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, Guid configuratorID, Guid UserID, bool CheckTestPK, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCurrentPKVersion(ref pkVersion, configuratorID, UserID, CheckTestPK, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Looks up by versionID and returns the result as XML through VersionXML.
        /// </summary>
        public AutoloaderReturnCode GetPKVersion2(ref string VersionXML, Guid versionID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetPKVersion2(ref VersionXML, versionID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// One call fills four ref XML strings for the given configurator, configurator version and
        /// PK version. PKDependenciesXML comes last in the argument list, after the server and
        /// session.
        /// </summary>
        public AutoloaderReturnCode GetVersionID2(Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, string UpdateServer, string SessionID, ref string PKDependenciesXML)
        {
            try
            {
                return m_oWebServicesDataAccess.GetVersionID2(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref PKDLLVersionsXML, UpdateServer, SessionID, ref PKDependenciesXML);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// String in, string out: InputParams goes to the helper unchanged, and OutputParams is
        /// filled through ref.
        /// </summary>
        public AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetPKVersionInformation(InputParams, ref OutputParams, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Same string-in, string-out shape as GetPKVersionInformation.
        /// </summary>
        public AutoloaderReturnCode GetPKDLLList(string InputParams, ref string OutputParams, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetPKDLLList(InputParams, ref OutputParams, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// The brand versions come back serialized through sBrandVersionsSerial.
        /// </summary>
        public AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, Guid gConfiguratorID, int iPKVersion, Guid gUserID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetBrandVersions(ref sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }
    
        /// <summary>
        /// applicationName is filled by ref for the given application ID.
        /// </summary>
        public AutoloaderReturnCode GetApplicationName(ref string applicationName, System.Guid applicationID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetApplicationName(ref applicationName, applicationID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// toReturn starts empty, but the catch always throws, so the empty default is never
        /// returned on failure.
        /// </summary>
        public string GetUserSettings(string sUpdateServer, string sSessionID, string userID)
        {
            string toReturn = string.Empty;
            try
            {
                toReturn = m_oWebServicesDataAccess.GetUserSettings(sUpdateServer, sSessionID, userID);
            }
            catch(Exception ex)
            {
                PostMessage(ex);
                string sStackTrace = ex.Message + System.Environment.NewLine + ex.Source + System.Environment.NewLine + ex.StackTrace;
                throw new System.Exception(sStackTrace);
            }

            return toReturn;
        }

        /// <summary>
        /// Checks a named server. The parameterless IsAlive further down asks the web helper
        /// without naming one.
        /// </summary>
        public bool IsAlive(string bestserver)
        {
            try
            {
                return m_oWebServicesDataAccess.IsAlive(bestserver);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Returns the file as a string from the web helper. Failures rethrow wrapped.
        /// </summary>
        public string GetFile(string fileName, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetFile(fileName, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Sends machine details, including the internal IP address string, to the server. The
        /// server's return code is passed back.
        /// </summary>
        public AutoloaderReturnCode AddMachineInfo(Guid userID, Guid machineID, string machineName, string machineInfo, string UpdateServer, string SessionID, string internalIPAddress)
        {
            try
            {
                return m_oWebServicesDataAccess.AddMachineInfo(userID, machineID, machineName, machineInfo, UpdateServer, SessionID, internalIPAddress);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Reports a download outcome with its status, average transfer rate, error detail, cache
        /// role and upgrader version. CacheRole is a plain int, as are the DownloadSource values
        /// the fetchers produce.
        /// </summary>
        public AutoloaderReturnCode AddDownloadInfo(Guid userID, Guid machineID, int autoloaderStatus, float avgTransferRate, string UpdateServer, string SessionID, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion)
        {
            try
            {
                return m_oWebServicesDataAccess.AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, UpdateServer, SessionID, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Fills data with the configurator's details from the server through ref.
        /// </summary>
        public AutoloaderReturnCode GetServerConfigurator(ref string[] data, Guid configuratorID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerConfigurator(ref data, configuratorID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Returns the helper's answer for the whole list arFiles. autoloderFiles is passed through
        /// as given.
        /// </summary>
        public bool AreFilesExist(string[] arFiles, bool autoloderFiles,string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.AreFilesExist(arFiles, autoloderFiles, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Fills data with the configurators available to UserID.
        /// </summary>
        public AutoloaderReturnCode GetServerConfigurators(ref string[] data, Guid UserID, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetServerConfigurators(ref data, UserID, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// ticket is filled through ref. Failures are logged and rethrown wrapped.
        /// </summary>
        public AutoloaderReturnCode GetAuthenticationTicket(ref string ticket, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetAuthenticationTicket(ref ticket, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Fills the file list through ref.
        /// </summary>
        public AutoloaderReturnCode GetListOfAutoloaderFiles(ref string[] autoloaderFiles, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetListOfAutoloaderFiles(ref autoloaderFiles, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Fills two parallel arrays, files and versions, through ref in one call.
        /// </summary>
        public AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetListOfAutoloaderFilesWithVersions(ref AutoloaderFiles, ref Versions, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Sends the local manifest data and receives the needed updates as XML through
        /// sUpdatesXML.
        /// </summary>
        public AutoloaderReturnCode CheckDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.CheckDatabaseUpdate(ref sUpdatesXML, sManifestData, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Branded counterpart of CheckDatabaseUpdate, with the same arguments.
        /// </summary>
        public AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string sUpdatesXML, string sManifestData, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.CheckBrandedDatabaseUpdate(ref sUpdatesXML, sManifestData, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Like CheckDatabaseUpdate, with two extra flags passed through: IsInternalUser and
        /// IsCachePopulator.
        /// </summary>
        public AutoloaderReturnCode CheckSqlToAccessUpdate(ref string sUpdatesXML, string sManifestData, bool IsInternalUser, string UpdateServer, string SessionID, bool IsCachePopulator)
        {
            try
            {
                return m_oWebServicesDataAccess.CheckSqlToAccessUpdate(ref sUpdatesXML, sManifestData, IsInternalUser, UpdateServer, SessionID, IsCachePopulator);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Takes arrays of PK versions and brands to check, and fills VersionIDList as a string.
        /// RetrieveVersionIDs passes through unchanged.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions3(ref string VersionIDList, Guid ConfiguratorID, int[] PKVersions, string UpdateServer, string SessionID, bool RetrieveVersionIDs, int[] BrandsToCheck)
        {
            try
            {
                return m_oWebServicesDataAccess.GetAllRelatedVersions3(ref VersionIDList, ConfiguratorID, PKVersions, UpdateServer, SessionID, RetrieveVersionIDs, BrandsToCheck);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Overload that fills a list of integer version IDs from a single root PK version number.
        /// </summary>
        public AutoloaderReturnCode GetAllRelatedVersions(ref List<int> VersionIDList, Guid ConfiguratorID, int RootPKVersionNumber, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, RootPKVersionNumber, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }
        
         /// <summary>
         /// Overload that works on Guid version IDs, taking the versions to process as a list.
         /// </summary>
         public AutoloaderReturnCode GetAllRelatedVersions(ref List<Guid> VersionIDList, Guid ConfiguratorID, List<Guid> VersionsToProcess, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, VersionsToProcess, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }       

        /// <summary>
        /// LastUpdate is a ref DateTime filled for one user.
        /// </summary>
        public AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCustomDBLastUpdate(UserID, ref LastUpdate, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Per-machine form of GetCustomDBLastUpdate.
        /// </summary>
        public AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetCustomDBLastUpdateForMachine(MachineID, ref LastUpdate, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Sends a new last-update time for one user. The return code is the server's.
        /// </summary>
        public AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.SetCustomDBLastUpdate(UserID, LastUpdate, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Per-machine form of SetCustomDBLastUpdate.
        /// </summary>
        public AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, DateTime LastUpdate, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.SetCustomDBLastUpdateForMachine(MachineID, LastUpdate, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// InternalUser is filled through ref. It is separate from the IsInternalUser property,
        /// which this call does not change.
        /// </summary>
        public AutoloaderReturnCode IsUserInternal(string UserID, ref bool InternalUser, string UpdateServer, string SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.IsUserInternal(UserID, ref InternalUser, UpdateServer, SessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Records on the server that the autoloader started on MachineID.
        /// </summary>
        public AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(string UpdateServer, string SessionID, Guid MachineID)
        {
            try
            {
                return m_oWebServicesDataAccess.UpdateMachinesAutoloaderLastStarted(UpdateServer, SessionID, MachineID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Public form of the download permission check. The chunk fetchers call the web helper
        /// directly instead. canAutoload starts true and the code starts at
        /// eDeserializationComplete, and the helper's answers replace both. A failure is logged and
        /// rethrown wrapped, never reported as false.
        /// </summary>
        public AutoloaderReturnCode CanAutoloaderDownload(string sUpdateServer, string sSessionID, out bool canAutoload)
        {
            AutoloaderReturnCode toReturn = AutoloaderReturnCode.eDeserializationComplete;
            canAutoload = true;

            try
            {
                toReturn = m_oWebServicesDataAccess.CanAutoloaderDownload(sUpdateServer, sSessionID, out canAutoload);
            }
            catch (System.Exception eException)
            {
                toReturn = AutoloaderReturnCode.eDeserializationError;
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }

            return toReturn;
        }

        #endregion
               
        /// <summary>
        /// Returns the helper's true or false, and fills userID, sessionID and
        /// passwordExpirationdate through ref. A failure is logged and rethrown wrapped.
        /// </summary>
        public bool AuthenticateUserSimple(string username, string password, ref Guid userID, ref string sessionID, string AuthenticationKey, ref DateTime passwordExpirationdate)
        {
            try
            {
                return m_oWebServicesDataAccess.AuthenticateUserSimple(username, password, ref userID, ref sessionID, AuthenticationKey, ref passwordExpirationdate);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Asks the web helper with no server named. Failures rethrow wrapped.
        /// </summary>
        public bool IsAlive()
        {
            try
            {
                return m_oWebServicesDataAccess.IsAlive();
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// oC is filled through ref for the user. Nothing is returned.
        /// </summary>
        public void GetClients(Guid UserID, ref string oC)
        {
            try
            {
                m_oWebServicesDataAccess.GetClients(UserID, ref oC);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Swallows failure: it logs and returns the empty string, so an empty result can mean
        /// either no options or an error.
        /// </summary>
        public string GetDataCacheOptions(Guid UserID, Guid MachineID)
        {
            string toReturn = string.Empty;
            try
            {
                toReturn = m_oWebServicesDataAccess.GetDataCacheOptions(UserID, MachineID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
            }
            return toReturn;
        }

        /// <summary>
        /// Swallows failure: outputParams becomes empty and the result is eDeserializationError.
        /// </summary>
        public AutoloaderReturnCode InitializeVersioning(string inputParams, out string outputParams)
        {
            try
            {
                return m_oWebServicesDataAccess.InitializeVersioning(inputParams, out outputParams);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                outputParams = "";
                return AutoloaderReturnCode.eDeserializationError;
            }
        }

        #region IAutoloaderCacheDataAccess Members

        /// <summary>
        /// Creates the local cache helper at sAutoloaderCacheDirectory and hands it this class's
        /// log. When called alone, it first sets up the path and log. When called from the full
        /// Init, both exist and that step is skipped. Each call replaces the cache helper.
        /// </summary>
        public void Init(string sAutoloaderCacheDirectory)
        {
                if (m_sAppPath == null || m_oLog == null)
                {
                    //we need to call the init function that actually sets these things up first to
                    //make sure it doesn't happen later when they are already being used.
                    m_sAppPath = Assembly.GetExecutingAssembly().Location;
                    m_sAppPath = m_sAppPath.Substring(0, m_sAppPath.LastIndexOf("\\"));

                    m_oLog = new DataAccessLogUtility(m_sAppPath);
                }

                // Whichever Init path leads here leaves this flag true.
                m_bDataCacheEnabled = true;

                // The log is attached through a cast to the concrete type, after the helper's own
                // Init has run.
                m_oCacheDataAccess = new AutoloaderCacheDataAccess.AutoloaderCacheDataAccess();
                m_oCacheDataAccess.Init(sAutoloaderCacheDirectory);
                ((AutoloaderCacheDataAccess.AutoloaderCacheDataAccess)m_oCacheDataAccess).Log = m_oLog;
        }

        /// <summary>
        /// Returns true when no cache helper exists, so having nothing to clear counts as success.
        /// There is no try block, so an exception from the helper reaches the caller.
        /// </summary>
        public bool ClearOldCacheLocks()
        {
            if (m_oCacheDataAccess == null)
                return true;
            return m_oCacheDataAccess.ClearOldCacheLocks();
        }

        /// <summary>
        /// Local read used by the compressed fetcher. Any exception, including the
        /// NullReferenceException when no cache helper exists, is logged and becomes false, which
        /// the fetcher treats as a miss.
        /// </summary>
        public bool GetFileChunkNCompress(ref byte[] FileChunk, string sFileName, int index, int FileZipType)
        {
            try
            {
                return m_oCacheDataAccess.GetFileChunkNCompress(ref FileChunk, sFileName, index, FileZipType);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
            }
            return false;
        }

        /// <summary>
        /// Local read used by the zipped fetcher and both FromCacheOrServer methods. A false
        /// result, including one caused by an exception, sends each of them on to their next
        /// source.
        /// </summary>
        public bool GetFileChunkNZip(ref byte[] FileChunk, string sFileName, int iChunkSize)
        {
            try
            {
                return m_oCacheDataAccess.GetFileChunkNZip(ref FileChunk, sFileName, iChunkSize);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
            }
            return false;
        }

        

        /// <summary>
        /// This overload can create the folder when it is missing. Like the other IsCacheDataValid
        /// overloads, it turns any exception into eCacheReadError after logging, so a missing
        /// helper also reads as a read error.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref List<string> cacheValidationErrors, bool createFolderIfDoesNotExist)
        {
            try
            {
                return m_oCacheDataAccess.IsCacheDataValid(cachePath, fileName, ref cacheValidationErrors, createFolderIfDoesNotExist);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }
        /// <summary>
        /// Same check without the folder-creation flag. Validation messages collect in
        /// cacheValidationErrors through ref.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref List<string> cacheValidationErrors)
        {
            try
            {
                return m_oCacheDataAccess.IsCacheDataValid(cachePath, fileName, ref cacheValidationErrors);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }
        /// <summary>
        /// Checks format, file count, version and an optional chunk size. A null fileChunkSize is
        /// passed through unchanged.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders, bool createFolderIfDoesNotExist)
        {
            try
            {
                return m_oCacheDataAccess.IsCacheDataValid(CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders, createFolderIfDoesNotExist);
            }
            catch (System.Exception eException)
            {    
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }
        /// <summary>
        /// Same as the overload above without the folder-creation flag.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders)
        {
            try
            {
                return m_oCacheDataAccess.IsCacheDataValid(CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }

        /// <summary>
        /// The lock's identifier comes back through ref WriteLock. On an exception the code is
        /// eCacheReadError, the same code the read-side checks use.
        /// </summary>
        public AutoloaderCacheCode GetWriteLock(ref string WriteLock, string sCachePath, bool DeleteOldFiles, string OldFilesFormat)
        {
            try
            {
                return m_oCacheDataAccess.GetWriteLock(ref WriteLock, sCachePath, DeleteOldFiles, OldFilesFormat);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }

        /// <summary>
        /// Takes a read lock, using the same validation arguments as IsCacheDataValid. The lock
        /// identifier comes back through ReadLock and the errors through cacheValidationErrors.
        /// </summary>
        public AutoloaderCacheCode GetReadLock(ref string ReadLock, string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders)
        {
            try
            {
                return m_oCacheDataAccess.GetReadLock(ref ReadLock, CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }

        /// <summary>
        /// FileCount is filled through ref for files matching FileFormat in CachePath.
        /// </summary>
        public AutoloaderCacheCode GetFileCount(ref int FileCount, string CachePath, string FileFormat)
        {
            try
            {
                return m_oCacheDataAccess.GetFileCount(ref FileCount, CachePath, FileFormat);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }

        /// <summary>
        /// Writes VersionData into VersionDirectory. An exception is logged and reported as false.
        /// </summary>
        public bool UpdateVersionFile(string VersionDirectory, string VersionData)
        {
            try
            {
                return m_oCacheDataAccess.UpdateVersionFile(VersionDirectory, VersionData);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return false;
            }
        }
        /// <summary>
        /// Removes the named lock file. An exception is logged and reported as false.
        /// </summary>
        public bool RemoveLock(string LockFile)
        {
            try
            {
                return m_oCacheDataAccess.RemoveLock(LockFile);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return false;
            }
        }

        /// <summary>
        /// Byte-array overload. sRelativePath is passed to the helper as given, and an exception is
        /// logged and reported as false.
        /// </summary>
        public bool WriteFileToCache(string sRelativePath, byte[] Data)
        {
            try
            {
                return m_oCacheDataAccess.WriteFileToCache(sRelativePath, Data);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return false;
            }
        }

        /// <summary>
        /// String overload of WriteFileToCache, with the same false-on-failure handling.
        /// </summary>
        public bool WriteFileToCache(string sRelativePath, string sFileData)
        {
            try
            {
                return m_oCacheDataAccess.WriteFileToCache(sRelativePath, sFileData);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return false;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// The PostMessage overloads all pass into the three-argument form. Any part they lack is
        /// sent as an empty string.
        /// </summary>
        private void PostMessage(System.Exception e)
        {
            PostMessage(e.Message, e.Source, e.StackTrace);
        }
        private void PostMessage(string Message)
        {
            PostMessage(Message, "", "");
        }
        private void PostMessage(string Message, string Source)
        {
            PostMessage(Message, Source, String.Empty);

        }
        /// <summary>
        /// Logging never throws to the caller. A null log is skipped and any exception from the log
        /// writer is swallowed, so every catch block above can still go on to rethrow or return its
        /// failure value.
        /// </summary>
        private void PostMessage(string Message, string Source, string StackTrace)
        {
            try
            {
                if (m_oLog != null)
                {
                    m_oLog.PostMessage(Message, Source, StackTrace);
                }
            }
            catch
            {
                //LOG IS DOWN
            }
        }

        /// <summary>
        /// returnVal is returned only after a successful call. A failure rethrows wrapped.
        /// </summary>
        public string GetClientsForUser(string sUpdateServer, string sSessionID, Guid gUserID)
        {
            string returnVal = "";
            try
            {
                returnVal = m_oWebServicesDataAccess.GetClientsForUser(sUpdateServer, sSessionID, gUserID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return returnVal;
        }

        #endregion

        #region Autoloader settings Throttling Webservices

        /// <summary>
        /// Four throttle values come back through ref in one call: the connection limit, email,
        /// profile and whether throttling applies.
        /// </summary>
        public void GetAutoloaderThrottleSettings(string sUpdateServer, string sSessionID, ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled)
        {
            try
            {
                m_oWebServicesDataAccess.GetAutoloaderThrottleSettings(sUpdateServer, sSessionID, ref iMaxSimultaneousConnections, ref sEmail, ref sProfile, ref bIsThrottled);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }
        /// <summary>
        /// Passes the client IDs as one string and returns the server's boolean. The false default
        /// is never returned on failure, because the catch throws.
        /// </summary>
        public bool GetAutoloaderThrottleClientExceptions(string sUpdateServer, string sSessionID, string sClientIds)
        {
            bool bReturn = false;
            try
            {
                bReturn = m_oWebServicesDataAccess.GetAutoloaderThrottleClientExceptions(sUpdateServer, sSessionID, sClientIds);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return bReturn;
        }
        /// <summary>
        /// Sends the machine's identifier and a progress number. Nothing is returned, and a failure
        /// rethrows wrapped.
        /// </summary>
        public void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMacAddress, int iProgress)
        {
            try
            {
                m_oWebServicesDataAccess.InsertOrUpdateAutoloaderThrottleRecord(sUpdateServer, sSessionID, sMacAddress, iProgress);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Sends recordsXml to the server unchanged.
        /// </summary>
        public void InsertAutoloaderServerSideRecords(string updateServer, string sessionID, string recordsXml)
        {
            try
            {
                m_oWebServicesDataAccess.InsertAutoloaderServerSideRecords(updateServer, sessionID, recordsXml);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Opens a session record on the server for the user, machine and start time.
        /// </summary>
        public void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime)
        {
            try
            {
                m_oWebServicesDataAccess.InsertAutoloaderSession(UpdateServer, SessionID, UserID, MachineID, StartTime);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }
        /// <summary>
        /// Closes the session record with a status and end time.
        /// </summary>
        public void UpdateAutoloaderSession(string UpdateServer, string SessionID, int Status, DateTime EndTime)
        {
            try
            {
                m_oWebServicesDataAccess.UpdateAutoloaderSession(UpdateServer, SessionID, Status, EndTime);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// Returns the server's count. The zero default is only a placeholder, because a failure
        /// throws.
        /// </summary>
        public int GetAutoloaderThrottleRecordCount(string sUpdateServer, string sSessionID)
        {
            int iReturn = 0;
            try
            {
                iReturn = m_oWebServicesDataAccess.GetAutoloaderThrottleRecordCount(sUpdateServer, sSessionID);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
            return iReturn;
        }

        #endregion

        /// <summary>
        /// lAllowable is an out list filled by the web helper. Every failure path throws, so it
        /// needs no default here.
        /// </summary>
        public void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable)
        {
            try
            {
                m_oWebServicesDataAccess.GetListOfAllowablePK(sUpdateServer, sSessionID, out lAllowable);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
        }

        /// <summary>
        /// toReturn is reached only when the helper throws, so a failed copy is logged and reported
        /// as false.
        /// </summary>
        public bool CopyFilesFromCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip)
        {
            bool toReturn = false;
            try
            {
                return m_oCacheDataAccess.CopyFilesFromCache(CachePath, DestinationFolder, FoldersToSkip);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
            }
            return toReturn;
        }

        /// <summary>
        /// Same shape as CopyFilesFromCache, calling the helper's copy into the cache.
        /// FoldersToSkip is passed through.
        /// </summary>
        public bool CopyFilesToCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip)
        {
            bool toReturn = false;
            try
            {
                return m_oCacheDataAccess.CopyFilesToCache(CachePath, DestinationFolder, FoldersToSkip);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
            }
            return toReturn;
        }

        /// <summary>
        /// Short form of the check. It passes no chunk size and a null error list by ref, then
        /// discards the list, so the caller gets only the code.
        /// </summary>
        public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNamesToSkip)
        {
            List<string> cacheValidationErrors = null;
            return IsUnzippedCacheDataValid(CachePath, FileCount, BrandNamesToSkip, null, ref cacheValidationErrors);
        }
        
        /// <summary>
        /// Checks the unzipped cache against a file count, skipping the named brand folders. A
        /// failure gives eCacheReadError after logging.
        /// </summary>
        public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNamesToSkip, long? fileChunkSize, ref List<string> cacheValidationErrors)
        {
            try
            {
                return m_oCacheDataAccess.IsUnzippedCacheDataValid(CachePath, FileCount, BrandNamesToSkip, fileChunkSize, ref cacheValidationErrors);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                return AutoloaderCacheCode.eCacheReadError;
            }
        }

        /// <summary>
        /// Uses a new web helper made for this one call instead of the shared field, so it works
        /// before any Init. Only the logging of a failure depends on the log existing.
        /// </summary>
        public void ProcessPerformanceData(string BaseCampWebServices, string XML)
        {
            try
            {
                AutoloaderWebDataAccess.AutoloaderWebDataAccess oDA = new AutoloaderWebDataAccess.AutoloaderWebDataAccess();
                oDA.ProcessPerformanceData(BaseCampWebServices, XML);
            }
            catch (System.Exception eException)
            {
                PostMessage(eException);
                string sStackTrace = eException.Message + System.Environment.NewLine + eException.Source + System.Environment.NewLine + eException.StackTrace;
                throw new System.Exception(sStackTrace);
            }
                        
        }

        /// <summary>
        /// Copies fileSize bytes from one cached chunk to destinationFilePath. A failure is logged
        /// as the exception's full ToString and reported as false.
        /// </summary>
        public bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, int fileSize)
        {
            try
            {
                return m_oCacheDataAccess.CopyFileChunkFromCache(cacheFile, destinationFilePath, fileSize);
            }
            catch (Exception excep)
            {
                PostMessage(excep.ToString());
                return false;
            }
        }
    }
}
