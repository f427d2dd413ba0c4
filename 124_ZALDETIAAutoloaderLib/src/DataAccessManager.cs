/*
 * Acts as the single entry point through which the autoloader reaches three back ends (a web
 * services client, a local data cache and a global data cache) plus a log writer. Nearly every
 * public method forwards its arguments to one back end and differs only in how failures leave it.
 * Cache calls mostly log and return a failure value, while web service calls mostly log and throw
 * a new Exception carrying the original message, source and stack trace. An Init overload must run
 * before the matching back end exists; the nine-argument Init builds all three in order. Two chunk
 * fetchers try the local cache, then the global cache, then the web server, while two
 * SQL-to-Access methods try only the local cache and then the server, each reporting the source
 * reached through DownloadSource.
 */
using ADODB;
using ZALDETIA.WebDav;
using Ionic.Zip;
using System;
using System.IO;

using System.Collections;


using System.Diagnostics;
using System.Data.OleDb;
using Microsoft.Win32;
using System.Security;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Implements both data access interfaces by holding one instance of each back end in private
    /// fields. The fields start null and are filled only by the Init overloads, so a method called
    /// before its back end exists fails with whatever its own catch block, or lack of one, does
    /// with the resulting exception.
    /// </summary>
    public class DataAccessManager : IAutoloaderDataAccess, IAutoloaderCacheDataAccess
    {
		/// <summary>The formats a data file is served in, as the server numbers them.</summary>
		public const int DATA_FILE_ZIP = 0, DATA_FILE_COMPRESSED = 1, DATA_FILE_GZIP = 2;

		#region private fields
		/// <summary>
		/// Directory containing this assembly, derived from the assembly location; within this
		/// class it only tells the log where to write. Every Init overload fills it, the
		/// nine-argument one unconditionally.
		/// </summary>
		private string m_sAppPath = null;
		/// <summary>
		/// Web services client behind every server call. The two-argument Init replaces it with a
		/// fresh instance each time it runs, so values set on an earlier instance, such as the WCF
		/// settings or service versions, do not carry over to the new one.
		/// </summary>
		private AutoloaderWebDataAccess m_oWebServicesDataAccess = null;
		/// <summary>
		/// Log writer, also handed to the local cache object; while it is null the PostMessage
		/// overloads simply drop the message.
		/// </summary>
		private DataAccessLogUtility m_oLog = null;
		/// <summary>
		/// Local cache back end, created by the one-argument Init. ClearOldCacheLocks checks it for
		/// null; most other cache wrappers rely on their catch blocks instead.
		/// </summary>
		private AutoloaderCacheDataAccess m_oCacheDataAccess = null;
        /// <summary>
        /// Global cache back end, created only by the nine-argument Init and read by the two chunk
        /// fetchers, DoesGlobalCacheExist and GlobalDataCacheIsValid.
        /// </summary>
        private AutoloaderGlobalCacheDataAccess m_oGlobalCacheDataAccess = null;
		private bool m_bDataCacheEnabled = false;
		/// <summary>Off when the global cache is not to be used.</summary>
		public bool GlobalCacheEnabled { get; set; }
        /// <summary>
        /// When true, both chunk fetchers skip the global cache and go from the local cache
        /// straight to the web server. Set by the nine-argument Init and by the IsInternalUser
        /// property.
        /// </summary>
        private bool m_bIsInternalUser = false;
        /// <summary>
        /// Server settings for the global cache. The chunk fetchers call IsValid(false) on it
        /// before touching the global cache, and a successful AuthenticateUserSimple stores server
        /// time synchronisation data on it.
        /// </summary>
        private WebDAVServerInfo m_oGlobalDataCacheServerInfo = null;
       		
		#endregion

        // cleanup old readlocks & writelocks
        public bool ClearOldCacheLocks()
        {
            // Before the one-argument Init has created the cache object there is nothing to clean
            // up, so the call reports success rather than failing.
            if (m_oCacheDataAccess == null)
            {
                return true;
            }
            else
            {
                // Unlike most wrappers here there is no try block, so an exception from the cache
                // layer reaches the caller unchanged.
                return m_oCacheDataAccess.ClearOldCacheLocks();
            }
        }
       
        // Added at the request of SQLToAccessDataModelManagerWebService
        public bool GetFileChunkNCompress(ref byte[] FileChunk, string sFileName, int index, int FileZipType)
        {
            // Fills FileChunk from the local cache file sFileName for the given index and zip
            // type. A thrown exception is logged and reported as false, which lets the index-based
            // chunk fetcher move on to the global cache or the web server.
            try
            {
                return m_oCacheDataAccess.GetFileChunkNCompress(ref FileChunk, sFileName,index,FileZipType);
            }
            catch (Exception e)
            {
                PostMessage(e);
            }
            // Reached only after a logged exception; whatever the cache layer had already placed
            // in FileChunk stays with the caller.
            return false;
            
        }

        // Added at the request of SQLToAccessDataModelManagerWebService
        public bool GetFileChunkNZip(ref byte[] FileChunk, string sFileName, long iChunkSize)
        {
            // Local cache read used by the zipped chunk fetcher and by the SQL-to-Access
            // cache-or-server methods, which pass -1 as iChunkSize. Exceptions become false after
            // logging, so those callers fall back to their next source.
            try
            {
                return m_oCacheDataAccess.GetFileChunkNZip(ref FileChunk, sFileName,iChunkSize);
            }
            catch (Exception e)
            {
                PostMessage(e);
            }
            return false; 
        }

		#region new caching methods
		public AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref System.Collections.Generic.List<string> cacheValidationErrors, bool createFolderIfDoesNotExist)
		{
			// Checks the cache folder for fileName through the local cache layer, optionally
			// creating the folder. Any exception, including the one raised when the one-argument
			// Init has not yet created the cache object, becomes AutoloaderCacheCode.Error after
			// logging; the error list is handed through by ref unchanged.
			try
			{
                return m_oCacheDataAccess.IsCacheDataValid(cachePath, fileName, ref cacheValidationErrors, createFolderIfDoesNotExist);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return AutoloaderCacheCode.Error;
			}
		}

		public AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref System.Collections.Generic.List<string> cacheValidationErrors)
		{
			try
			{
				// Same check without the folder-creation flag, so the cache layer's own overload
				// decides how a missing folder is treated. Exceptions map to Error here too.
				return m_oCacheDataAccess.IsCacheDataValid(cachePath, fileName, ref cacheValidationErrors);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return AutoloaderCacheCode.Error;
			}
		}

		public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref System.Collections.Generic.List<string> cacheValidationErrors, bool includeSubFolders, bool createFolderIfDoesNotExist)
		{
			try
			{
                // Validates a cache folder against an expected file format, file count, version
                // and optional chunk size; a null fileChunkSize is forwarded as is. Callers
                // receive Error whether the cache layer returned it or threw.
                return m_oCacheDataAccess.IsCacheDataValid(CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders, createFolderIfDoesNotExist);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return AutoloaderCacheCode.Error;
			}
		}

        public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref System.Collections.Generic.List<string> cacheValidationErrors, bool includeSubFolders)
        {
            try
            {
                // Variant without the folder-creation flag; exceptions are handled the same way as
                // in the overload above.
                return m_oCacheDataAccess.IsCacheDataValid(CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                return AutoloaderCacheCode.Error;
            }
        }

		/// <summary>
		/// Gets a write lock against the specified Data Cache.
		/// </summary>
		public AutoloaderCacheCode GetWriteLock(ref string WriteLock, string sCachePath, bool DeleteOldFiles, string OldFilesFormat)
		{
			try
			{
				// WriteLock goes by ref to the cache layer together with DeleteOldFiles and
				// OldFilesFormat. A thrown exception yields Error and leaves WriteLock holding
				// whatever had been assigned before the throw.
				return m_oCacheDataAccess.GetWriteLock(ref WriteLock, sCachePath, DeleteOldFiles, OldFilesFormat);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return AutoloaderCacheCode.Error;
			}
		}

		/// <summary>
		/// Gets a Read Lock on the Data Cache. Use this method when you want to know if the cache is valid and
		/// also ensure that you and only you will use the cache until you are done with it.
		/// </summary>
		public AutoloaderCacheCode GetReadLock(ref string ReadLock, string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref System.Collections.Generic.List<string> cacheValidationErrors, bool includeSubFolders)
		{
			try
			{
				// Combines the read lock with the same validation inputs as IsCacheDataValid in
				// one call. Exceptions are logged and mapped to Error, and ReadLock keeps any
				// value assigned before the throw.
				return m_oCacheDataAccess.GetReadLock(ref ReadLock, CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return AutoloaderCacheCode.Error;
			}
		}

		public AutoloaderCacheCode GetFileCount(ref int FileCount, string CachePath, string FileFormat)
		{
			try
			{
				// FileCount is changed only by the cache layer; on an exception it keeps the
				// caller's value or any earlier assignment, and the result is Error.
				return m_oCacheDataAccess.GetFileCount(ref FileCount, CachePath, FileFormat);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return AutoloaderCacheCode.Error;
			}
		}

		public bool UpdateVersionFile(string VersionDirectory, string VersionData)
		{
			try
			{
				// Writes VersionData under VersionDirectory through the cache layer; any exception
				// is logged and turned into false.
				return m_oCacheDataAccess.UpdateVersionFile(VersionDirectory, VersionData);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return false;
			}
		}

		public bool RemoveLock(string LockFile)
		{
			try
			{
				// Removes the lock file named LockFile through the cache layer; false covers both
				// a refusal from the layer and a logged exception.
				return m_oCacheDataAccess.RemoveLock(LockFile);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return false;
			}
		}

		public bool WriteFileToCache(string sRelativePath, byte[] Data )
		{
			try
			{
				// Byte overload; sRelativePath is handed to the cache layer unchanged and
				// exceptions become false after logging.
				return m_oCacheDataAccess.WriteFileToCache(sRelativePath, Data);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return false;
			}
		}

		
		public bool WriteFileToCache(string sRelativePath, string sFileData)
		{
			try
			{
				// String overload of the same write, with the same false-on-exception rule.
				return m_oCacheDataAccess.WriteFileToCache(sRelativePath, sFileData);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return false;
			}
		}
		#endregion

		#region private methods
		private void PostMessage(Exception e)
		{
			// Unpacks an exception into message, source and stack trace so every overload ends in
			// the three-argument version.
			this.PostMessage(e.Message, e.Source, e.StackTrace);
		}

		private void PostMessage(string Message)
		{
			// Message-only overload, used where the caller has already folded all details into one
			// string, as with e.ToString().
			this.PostMessage(Message, "", "");
		}

		private void PostMessage(string Message, string Source)
		{
			this.PostMessage(Message, Source, String.Empty);
		}

		/// <summary>
		/// Final sink for every overload. Failures inside logging are swallowed so that a broken
		/// log can never replace the exception or return value the calling wrapper is about to
		/// produce; with no log created yet the message is dropped.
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
				//do nothing
			}
		}
      
		#endregion

        #region IAutoloaderDataAccess Members


        public string GetClientsForUser(string sUpdateServer, string sSessionID, Guid gUserID)
        {
            // The web services wrappers from here on mostly follow one pattern: forward the call,
            // and on any exception log it and throw a new Exception. The original exception type
            // is lost, so callers can only catch Exception.
            string sClients = "";
            try
            {
                sClients = m_oWebServicesDataAccess.GetClientsForUser(sUpdateServer, sSessionID, gUserID);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                // Example: a fault with message M from source S becomes an Exception whose Message
                // is M, a newline, S, a newline and the stack trace; no InnerException is set
                // because the single-string constructor is used.
                throw new Exception(e.Message + Environment.NewLine + 
					                e.Source + Environment.NewLine +
					                e.StackTrace);
            }
            return sClients;
             
        }

        public void GetAutoloaderThrottleSettings(string sUpdateServer, string sSessionID, ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled)
        {
            try
            {
                // All four throttle values come back through ref parameters from the web layer;
                // nothing is returned directly, so a failure shows only as the wrapped exception.
                m_oWebServicesDataAccess.GetAutoloaderThrottleSettings(sUpdateServer, sSessionID, ref iMaxSimultaneousConnections, ref sEmail, ref sProfile, ref bIsThrottled);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
            
        }

        public bool GetAutoloaderThrottleClientExceptions(string sUpdateServer, string sSessionID, string sClientIds)
        {
            // isExceptionIncluded starts false but is returned only after the web call succeeds,
            // because the catch always throws, so the result always comes from the web layer.
            bool isExceptionIncluded = false;
            try
            {
                isExceptionIncluded = m_oWebServicesDataAccess.GetAutoloaderThrottleClientExceptions(sUpdateServer, sSessionID, sClientIds);
                
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }

            return isExceptionIncluded;
        }

        public void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMacAddress, int iProgress)
        {
            try
            {
                // The MAC address string and iProgress are forwarded unchanged; there is no return
                // value, so a failure shows only as the wrapped exception.
                m_oWebServicesDataAccess.InsertOrUpdateAutoloaderThrottleRecord(sUpdateServer, sSessionID, sMacAddress, iProgress);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }

        }

        public void InsertAutoloaderServerSideRecords(string updateServer, string sessionID, string recordsXml)
        {
            try
            {
                // recordsXml is passed through as text; this class neither parses nor checks it.
                m_oWebServicesDataAccess.InsertAutoloaderServerSideRecords(updateServer, sessionID, recordsXml);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode SaveAutoLoaderUpdateLogging(string UpdateServer, string SessionID, string RecordXml)
        {
            try
            {
                return m_oWebServicesDataAccess.SaveAutoLoaderUpdateLogging(UpdateServer, SessionID, RecordXml);
            }
            catch (Exception ex)
            {
                this.PostMessage(ex);
                // Unlike its neighbours this wrapper uses ex.ToString(), which already holds the
                // exception type name, message, any inner exceptions and the stack trace, so the
                // new message also carries the original type.
                throw new Exception(ex.ToString());
            }
        }

        public void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime)
        {
            try
            {
                // Sends session start data with user, machine and StartTime;
                // UpdateAutoloaderSession below is the call that sends Status and EndTime for the
                // same SessionID.
                m_oWebServicesDataAccess.InsertAutoloaderSession(UpdateServer, SessionID, UserID, MachineID, StartTime);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public void UpdateAutoloaderSession(string UpdateServer, string SessionID, int Status, DateTime EndTime)
        {
            try
            {
                // Status and EndTime are forwarded unchanged; failures are wrapped and rethrown.
                m_oWebServicesDataAccess.UpdateAutoloaderSession(UpdateServer, SessionID, Status, EndTime);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
            
        }

        public int GetAutoloaderThrottleRecordCount(string sUpdateServer,string sSessionID)
        {
            // iCount starts at 0 but the catch always throws, so any returned count comes from the
            // web layer.
            int iCount = 0;
            try
            {
                iCount = m_oWebServicesDataAccess.GetAutoloaderThrottleRecordCount(sUpdateServer, sSessionID);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
            return iCount;
        }


        public void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable)
        {
            try
            {
                // lAllowable is an out parameter; the compiler accepts the catch without assigning
                // it because the catch always throws, and on success the web layer's assignment is
                // what the caller receives.
                m_oWebServicesDataAccess.GetListOfAllowablePK(sUpdateServer, sSessionID, out lAllowable);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                      e.Source + Environment.NewLine +
                                      e.StackTrace);
            }
        }

		public bool CopyFilesFromCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip)
		{
			try
			{
				// Copies from CachePath to DestinationFolder, skipping the listed folders, through
				// the cache layer; failures are logged and reported as false rather than thrown.
				return m_oCacheDataAccess.CopyFilesFromCache(CachePath, DestinationFolder, FoldersToSkip);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return false;
			}
		}

		public bool CopyFilesToCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip)
		{
			try
			{
				// Same argument shape as CopyFilesFromCache, forwarded to the cache layer's copy
				// into the cache; false on any logged exception.
				return m_oCacheDataAccess.CopyFilesToCache(CachePath, DestinationFolder, FoldersToSkip);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				return false;
			}
		}
		
		public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNamesToSkip)
		{
			// Convenience overload with no chunk size and a null error list. The list is a local
			// passed by ref, so anything the cache layer puts into it is discarded when this
			// method returns.
			long? fileChunkSize = null;
			System.Collections.Generic.List<string> tmpCacheValidationErrors = null;
			return IsUnzippedCacheDataValid(CachePath, FileCount, BrandNamesToSkip, fileChunkSize, ref tmpCacheValidationErrors);
		}

        public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNamesToSkip, long? fileChunkSize, ref System.Collections.Generic.List<string> cacheValidationErrors)
        {
            try
            {
                // Full version; exceptions become Error after logging.
                return m_oCacheDataAccess.IsUnzippedCacheDataValid(CachePath, FileCount, BrandNamesToSkip, fileChunkSize, ref cacheValidationErrors);
            }
            catch (Exception e)
            {
                PostMessage(e);
                return AutoloaderCacheCode.Error;
            }
		}
        
		public void ProcessPerformanceData(string BaseCampWebServices, string XML)
		{
			try
			{
                // The performance data goes through a separate, uninitialised web services
                // instance. The cookie is assigned to the instance that sends.
                AutoloaderWebDataAccess webAcc = new AutoloaderWebDataAccess();
                if (m_oSessionCookie != null)
                {
                    webAcc.SessionCookie = m_oSessionCookie;
                }
				// Because this path never touches m_oWebServicesDataAccess, it works even before
				// the two-argument Init has run; only the cookie, when set, is carried over to the
				// temporary client.
				webAcc.ProcessPerformanceData(BaseCampWebServices, XML);
			}
			catch (Exception e)
			{
				this.PostMessage(e);
				// Failures are logged and rethrown wrapped like the other web calls.
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
		}
				
        #endregion

       		/// <summary>
       		/// Cookie kept here as well as on the web client, so that a client created later by the
       		/// two-argument Init, or the temporary one in ProcessPerformanceData, can be given it.
       		/// </summary>
       		private SessionCookie m_oSessionCookie;
		/// <summary>
		/// Setting the cookie before or after Init has the same effect: the setter pushes it to an
		/// existing client, and the two-argument Init copies it onto a new one. Setting null clears
		/// it on an existing client, while Init skips the copy when it is null.
		/// </summary>
		public SessionCookie SessionCookie
		{
			get
			{
				return m_oSessionCookie;
			}
			set
			{
				m_oSessionCookie = value;
                if (m_oWebServicesDataAccess != null)
                {
                    m_oWebServicesDataAccess.SessionCookie = m_oSessionCookie;
                }
			}
		}

        public void Init(List<string> WebServers, string secureService, bool bAutoloaderCacheEnabled, string sAutoloaderCacheDirectory, WebDAVServerInfo GlobalDataCacheServerInfo, bool bInternalUser, bool bWCFHttpsViaProxy, int WCFMaxMessageSize, int WCFTimeOutMinutes)
        {
            // The log is rebuilt here on every call, unlike in the smaller Init overloads, which
            // create it only when missing; creating it first means those overloads, called next,
            // keep this log.
            m_sAppPath = typeof(DataAccessManager).Assembly.Location;
            m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
            m_oLog = new DataAccessLogUtility(m_sAppPath);
            // Creates the web client; the WCF settings below must come after this call because it
            // replaces the client object.
            this.Init(WebServers, secureService);

            if (m_oWebServicesDataAccess != null)
            {
                // Applies the proxy, message size and timeout settings to the client just created.
                m_oWebServicesDataAccess.WCFHttpsViaProxy = bWCFHttpsViaProxy;
                m_oWebServicesDataAccess.WCFMaxMessageSize = WCFMaxMessageSize;
                m_oWebServicesDataAccess.WCFTimeOutMinutes = WCFTimeOutMinutes;
            }

            m_bDataCacheEnabled = bAutoloaderCacheEnabled;

            // Creates the local cache under sAutoloaderCacheDirectory and attaches the log to it.
            this.Init(sAutoloaderCacheDirectory);
                                   
            m_bIsInternalUser = bInternalUser;
 
            // The global cache is initialised with the same server info object that is stored just
            // below, where the chunk fetchers check IsValid and AuthenticateUserSimple sets time
            // synchronisation data.
            m_oGlobalCacheDataAccess = new AutoloaderGlobalCacheDataAccess();
            m_oGlobalCacheDataAccess.Init(GlobalDataCacheServerInfo);

            m_oGlobalDataCacheServerInfo = GlobalDataCacheServerInfo;  
        }

        public void SetWebServiceVersion(string serviceName, int serviceVersion)
        {
            // Does nothing before Init creates the web client, and the version setting is lost if
            // a later two-argument Init replaces the client.
            if (m_oWebServicesDataAccess != null)
                m_oWebServicesDataAccess.SetWebServiceVersion(serviceName, serviceVersion);
        }

        // Added at the request of SQLToAccessDataModelManagerWebService
        public byte[] GetFileChunkNZip(string sFileName, string sUpdateServer, string sSessionID, long iChunkSize, bool UseDataCache, ref bool FileInCache, out int DownloadSource, ref AutoloaderReturnCode Arc, bool useGlobalDataCache, string sGlobalDataCacheFileName, bool allowDownloadFromWebServer)
        {
            // Returns a zipped chunk by trying up to three sources in turn; DownloadSource ends as
            // 2 for the local cache, 4 for the global cache, 1 for the web server or 0 when no
            // source was allowed. FileInCache is only ever set to true and Arc is written only on
            // the kill-file and web paths, so callers must preset both.
            byte[] FileChunk = null;
            // An out parameter must be assigned before any return, including the early ones below.
            DownloadSource = 0;
            
            try
            {
                // Attempt to get the file chunk from the Autoloader Local Data Cache
                if (UseDataCache)
                {
                    // Set before the attempt, so a local miss carries 2 forward until the global
                    // or web step overwrites it; if an exception follows, the caller gets the last
                    // value set alongside a null result.
                    DownloadSource = 2;
                    // A true result with a null or empty array counts as a miss. Example: the
                    // local layer returns true with a 0-byte array, FileChunk.Length is 0, the
                    // inner test fails and the global step runs next.
                    if (GetFileChunkNZip(ref FileChunk, sFileName, iChunkSize))
                    {
                        if (FileChunk != null && FileChunk.Length > 0)
                        {
                            FileInCache = true;
                            return FileChunk;
                        }
                    }
                }

                // Attempt to get the file chunk from the Autoloader Global Data Cache
                if ((!this.m_bIsInternalUser && m_oGlobalDataCacheServerInfo.IsValid(false)) && useGlobalDataCache)
                {                       
                    // The global cache is tried only when all three hold: the user is not
                    // internal, the server info is valid and the caller allows it. DownloadSource
                    // becomes 4 even if the global read then fails.
                    DownloadSource = 4;
                    // A kill file in the global cache stops the whole fetch: Arc becomes
                    // ServerUpdating and null is returned without contacting the web server.
                    if (!m_oGlobalCacheDataAccess.IsKillFileExist())
                    {
                        // Example: a null or empty sGlobalDataCacheFileName gives sFileName; a
                        // non-empty value is used instead, but only for the global lookup, since
                        // the web step below still asks for sFileName.
                        string sGlobalCacheFileToUse = string.IsNullOrEmpty(sGlobalDataCacheFileName) ? sFileName : sGlobalDataCacheFileName;

                        // A true result returns at once; false falls through to the web server
                        // step.
                        if (m_oGlobalCacheDataAccess.GetFileChunkNZip(out FileChunk, sGlobalCacheFileToUse, iChunkSize))
                        {
                            return FileChunk;
                        }
                    }
                    else
                    {
                        Arc = AutoloaderReturnCode.ServerUpdating;
                        return null;
                    }
                }
                
                if (allowDownloadFromWebServer)
                {
                    DownloadSource = 1; 
                    bool isAutoloaderOn = true;

                    // Three outcomes: Success with downloads on fetches the chunk; downloads off
                    // sets ServerUpdating whatever code came back; any other code with downloads
                    // on stays in Arc and FileChunk is left as it was. Example: Success with
                    // isAutoloaderOn false ends with Arc as ServerUpdating.
                    Arc = m_oWebServicesDataAccess.CanAutoloaderDownload(sUpdateServer, sSessionID, out isAutoloaderOn);
                    if (Arc == AutoloaderReturnCode.Success && isAutoloaderOn)
                    {
                        // This overload logs failures and returns null instead of throwing, so a
                        // failed download can leave Arc at Success with a null chunk.
                        FileChunk = GetFileChunkNZip(sFileName, sUpdateServer, sSessionID);
                    }
                    else if (!isAutoloaderOn)
                    {
                        Arc = AutoloaderReturnCode.ServerUpdating;
                    }
                }
                else
                {
                    DownloadSource = 0;
                    // Reached when web download is disallowed after both caches missed or were
                    // skipped; FileNotFound tells the caller no allowed source served the file.
                    Arc = AutoloaderReturnCode.FileNotFound;
                }
            }
            catch (Exception e)
            {
                // Any exception, such as one from the global cache fields that only the
                // nine-argument Init sets, is logged and returned as null; DownloadSource and Arc
                // keep whatever was last assigned.
                PostMessage(e);
                return null;
            }

            return FileChunk;
        }

        public bool DoesGlobalCacheExist(string CachePath)
        {
            // No catch: needs the global cache from the nine-argument Init, and exceptions from
            // the global cache layer reach the caller unchanged.
            return m_oGlobalCacheDataAccess.DoesCacheExist(CachePath);
        }

        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, string UpdateServer, string SessionID, bool UseDataCache, ref bool FileInCache, out int DownloadSource, ref AutoloaderReturnCode autoloaderRC, bool useGlobalDataCache, bool allowDownloadFromWebServer)
        {
            // Index-based counterpart of the zipped fetch above with the same source order and
            // DownloadSource codes. FileZipType goes by value to the local cache but by ref to the
            // global cache and the web server, so only those two can change the caller's value.
            byte[] FileChunk = null;
            DownloadSource = 0;
            
            try
            {
                // Attempt to get the file chunk from the Autoloader Local Data Cache
                if (UseDataCache)
                {
                    if (GetFileChunkNCompress(ref FileChunk, fileName, index, FileZipType))
                    {
                        if (FileChunk != null && FileChunk.Length > 0)
                        {
                            // Here DownloadSource is set only after a non-empty local hit, so a
                            // local miss leaves it at 0 until the global or web step sets it.
                            DownloadSource = 2;
                            FileInCache = true;
                            return FileChunk;
                        }
                    }
                }

                // Attempt to get the file chunk from the Autoloader Global Data Cache
                if ((!this.m_bIsInternalUser && m_oGlobalDataCacheServerInfo.IsValid(false)) && useGlobalDataCache)
                {                         
                    // Set as soon as the global cache is eligible, even if the read then fails and
                    // the web step takes over.
                    DownloadSource = 4;
                    // Check if killfile exists
                    if (!m_oGlobalCacheDataAccess.IsKillFileExist())
                    {
                        // Attempt to get the file chunk from the Autoloader Global Data Cache
                        if (m_oGlobalCacheDataAccess.GetFileChunkNCompress(out FileChunk, fileName, index, ref FileZipType))
                        {
                            // A global hit returns at once; on false control reaches the web step.
                            return FileChunk;
                        }
                    }
                    else
                    {
                        // Kill file present: report ServerUpdating and stop without contacting the
                        // web server.
                        autoloaderRC = AutoloaderReturnCode.ServerUpdating;
                        return null;
                    }
                }

                if (allowDownloadFromWebServer)
                {
                    DownloadSource = 1;
                    bool isAutoloaderOn = true;

                    // Same gate as in the zipped fetch; a code other than Success with downloads
                    // on stays in autoloaderRC and the final return hands back FileChunk as it
                    // stands.
                    autoloaderRC = m_oWebServicesDataAccess.CanAutoloaderDownload(UpdateServer, SessionID, out isAutoloaderOn);
                    if (autoloaderRC == AutoloaderReturnCode.Success && isAutoloaderOn)
                    {
                        // The five-argument overload logs and returns null on failure, so
                        // autoloaderRC can read Success alongside a null result.
                        FileChunk = GetFileChunkNCompress(fileName, index, ref FileZipType,  UpdateServer,  SessionID);                      
                    }
                    else if (isAutoloaderOn == false)
                    {
                        // This branch returns null at once instead of falling through to the final
                        // return.
                        autoloaderRC = AutoloaderReturnCode.ServerUpdating;
                        return null;
                    }
                }
                else
                {
                    // No source allowed: FileNotFound with DownloadSource 0.
                    autoloaderRC = AutoloaderReturnCode.FileNotFound;
                    DownloadSource = 0;
                }                          
            }
            catch (Exception e)
            {
                PostMessage(e);
                return null;
            }

            return FileChunk;
        }

        public bool GlobalDataCacheIsValid(string filePath, int fileCount, string fileVersion)
        {
            // No catch; needs the global cache from the nine-argument Init and passes path, count
            // and version straight through.
            return m_oGlobalCacheDataAccess.IsGlobalDataCacheValid(filePath, fileCount, fileVersion);
        }



        /// <summary>
        /// Changing this after Init takes effect on the next chunk fetch, since both fetchers read
        /// the field on every call.
        /// </summary>
        public bool IsInternalUser
        {
            get { return m_bIsInternalUser; }
            set { m_bIsInternalUser = value; }
        }

        /// <summary>
        /// Builds a fresh web client and can run on its own, because it creates the log when the
        /// nine-argument Init has not.
        /// </summary>
        public void Init(List<String> WebServers, String secureService)
        {
            // Skipped when the log already exists, so a call from the nine-argument Init keeps the
            // log created there.
            if (m_sAppPath == null || m_oLog == null)
            {
                m_sAppPath = typeof(DataAccessManager).Assembly.Location;
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
                m_oLog = new DataAccessLogUtility(m_sAppPath);
            }
          
            m_oWebServicesDataAccess = new AutoloaderWebDataAccess();

            // The cookie is copied onto the new client before the client's own Init is called.
            if (m_oSessionCookie != null)
            {
                m_oWebServicesDataAccess.SessionCookie = this.SessionCookie;
            }
            
            m_oWebServicesDataAccess.Init(WebServers, secureService);
        }

        public bool IsLoggedInRemotely(String bestServer, String SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.IsLoggedInRemotely(bestServer, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                // throw; rethrows the original exception with its type and stack intact, unlike
                // the wrapping wrappers, so callers can catch the specific type.
                throw;
            }
        }

        public AutoloaderReturnCode GetServerManifest(ref String serverManifest, String UpdateServer, String SessionID)
        {
            try
            {
                // serverManifest is filled by ref from the web layer; failures are wrapped and
                // rethrown.
                return m_oWebServicesDataAccess.GetServerManifest(ref serverManifest, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
		}

        public AutoloaderReturnCode DownloadDotNetFrameworkInstaller(String DotNetVersion, String UpdateServer, String SessionID, String pathToSaveFileTo, out String fileName, out String zipFileName, bool UseThreadedDialog)
        {
            AutoloaderReturnCode RC = AutoloaderReturnCode.AccessServerDatabaseError;
            fileName = null;
            
            try
            {
                // Downloads the installer for DotNetVersion into pathToSaveFileTo through the web
                // layer, which supplies the saved file and zip names through the out parameters;
                // UseThreadedDialog is passed through.
                RC = m_oWebServicesDataAccess.DownloadDotNetFrameworkInstaller(DotNetVersion, UpdateServer, SessionID, pathToSaveFileTo, out fileName, out zipFileName, UseThreadedDialog);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}

            return RC;
        }

        public AutoloaderReturnCode GetRequiredDotNetVersions(String UpdateServer, String SessionID, out String VersionData)
        {
            AutoloaderReturnCode RC = AutoloaderReturnCode.AccessServerDatabaseError;
            
            try
            {
                // VersionData is assigned only by the web layer; since the catch always throws,
                // the method never needs its own assignment of it.
                RC = m_oWebServicesDataAccess.GetRequiredDotNetVersions( UpdateServer, SessionID, out VersionData);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
            return RC;
        }

        public AutoloaderReturnCode DownloadApplicationInstaller(int ApplicationID, String UpdateServer, String SessionID, String pathToSaveFileTo, out String fileName, out String zipFileName, bool UseThreadedDialog, int TotalChunks, String ApplicationName)
        {
            AutoloaderReturnCode RC = AutoloaderReturnCode.AccessServerDatabaseError;
            fileName = null;
           
            try
            {
                // Same shape as the .NET installer download, with ApplicationID, TotalChunks and
                // ApplicationName forwarded unchanged.
                RC = m_oWebServicesDataAccess.DownloadApplicationInstaller(ApplicationID, UpdateServer, SessionID, pathToSaveFileTo, out fileName, out zipFileName, UseThreadedDialog, TotalChunks, ApplicationName);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
            return RC;
        }

		public AutoloaderReturnCode DownloadListOfLocalizationDBEntries(String UpdateServer, String SessionID, out String localizations)
		{
			AutoloaderReturnCode RC = AutoloaderReturnCode.AccessServerDatabaseError;

			try
			{
				// localizations is an out string from the web layer; errors are wrapped.
				RC = m_oWebServicesDataAccess.DownloadListOfLocalizationDBEntries(UpdateServer, SessionID, out localizations);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
			return RC;
		}

		public AutoloaderReturnCode DownloadListOfApplicationInstalls(String UpdateServer, String SessionID, Guid userID, out String installs)
		{
			AutoloaderReturnCode RC = AutoloaderReturnCode.AccessServerDatabaseError;

			try
			{
				// userID is forwarded with the session, and the result comes back as one string
				// through installs.
				RC = m_oWebServicesDataAccess.DownloadListOfApplicationInstalls(UpdateServer, SessionID, userID, out installs);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
			return RC;
		}
        

        public bool DoesDotNetVersionExist(String DotNetVersion, String UpdateServer, String SessionID)
        {
            try
            {
                // A false result is the server's answer; any failure arrives as an exception,
                // never as false.
                return m_oWebServicesDataAccess.DoesDotNetVersionExist(DotNetVersion, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
		}

        public AutoloaderReturnCode GetServerZippedManifest(ref String serverManifest, String fileName, String UpdateServer, String SessionID)
        {
            try
            {
                // fileName names the zipped manifest requested, and serverManifest receives the
                // result by ref.
                return m_oWebServicesDataAccess.GetServerZippedManifest(ref serverManifest, fileName, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetServerManifestForUser(ref String xmlApplications, Guid userID, String UpdateServer, String SessionID)
        {
            try
            {
                // Manifest for one user; xmlApplications receives the result by ref.
                return m_oWebServicesDataAccess.GetServerManifestForUser(ref xmlApplications, userID, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }


        public AutoloaderReturnCode GetServerConfiguratorManifest(ref String manifest, ref String configuratorPath, ref Guid configuratorVersionID, String configuratorID, int configuratorVersion, int pkVersion, String UpdateServer, String SessionID)
        {
            try
            {
                // Three ref outputs, manifest, configuratorPath and configuratorVersionID, are
                // filled from the web layer; every other argument goes in unchanged.
                return m_oWebServicesDataAccess.GetServerConfiguratorManifest(ref manifest, ref configuratorPath, ref configuratorVersionID, configuratorID, configuratorVersion, pkVersion, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }


        public AutoloaderReturnCode GetServerPKManifest(ref String serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, String UpdateServer, String SessionID)
        {
            try
            {
                // PK manifest selected by configurator, configurator version and PK version,
                // without a brand argument.
                return m_oWebServicesDataAccess.GetServerPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }
        public AutoloaderReturnCode GetServerUnzippedPKManifest(ref String serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, String UpdateServer, String SessionID, string sBrand)
        {
            try
            {
                // Unzipped brand variant; sBrand is forwarded alongside the same version
                // arguments.
                return m_oWebServicesDataAccess.GetServerUnzippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID, sBrand);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }
        public AutoloaderReturnCode GetServerZippedPKPatchManifest(ref String serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, String UpdateServer, String SessionID, string sBrand)
        {
            try
            {
                // Patch manifest variant with the same arguments as the zipped brand call below.
                return m_oWebServicesDataAccess.GetServerZippedPKPatchManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID, sBrand);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }
        public AutoloaderReturnCode GetServerZippedPKManifest(ref String serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, String UpdateServer, String SessionID, string sBrand)
        {
            try
            {
                // Zipped brand variant; all seven arguments pass straight through.
                return m_oWebServicesDataAccess.GetServerZippedPKManifest(ref serverPKManifest, configuratorVersion, configuratorID, pkVersion, UpdateServer, SessionID, sBrand);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetPKManifest(out string pkManifest, string filePathName)
        {
            // Reads the manifest from the local cache path. RC starts at FileNotFound, and that is
            // what the caller gets when the cache layer throws, because the assignment at the call
            // never completes; pkManifest is then set to String.Empty to meet the out rule.
            AutoloaderReturnCode RC = AutoloaderReturnCode.FileNotFound;
            try
            {
                RC = m_oCacheDataAccess.GetPKManifest(out pkManifest, filePathName);
            }
            catch (Exception e)
            {
                pkManifest = String.Empty;
                PostMessage(e);
            }
            return RC;
        }

        public AutoloaderReturnCode GetManualImageManifest(out string manualImageManifest, string filePathName)
        {
            AutoloaderReturnCode RC = AutoloaderReturnCode.FileNotFound;
            try
            {
                RC = m_oCacheDataAccess.GetManualImageManifest(out manualImageManifest, filePathName);
            }
            catch (Exception e)
            {
                manualImageManifest = String.Empty;
                // Logs e.ToString() through the message-only overload, so type, message and stack
                // trace all land in the message text with empty Source and StackTrace; the result
                // is FileNotFound with an empty manifest.
                PostMessage(e.ToString());
            }
            return RC;
        }

        public AutoloaderReturnCode GetFileSize(ref int size, string filename, String UpdateServer, String SessionID)
        {
            try
            {
                // size comes back by ref from the web layer; failures are wrapped.
                return m_oWebServicesDataAccess.GetFileSize(ref size, filename, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename, String UpdateServer, String SessionID)
        {
            try
            {
                // totalChunk comes back by ref as the chunk count the server reports for filename.
                return m_oWebServicesDataAccess.GetTotalFileChunk(ref totalChunk, filename, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }

        // Added at the request of SQLToAccessDataModelManagerWebService
        public AutoloaderReturnCode GetTotalFileChunkForSQLToAccess(ref int totalChunk, string DatabaseName, String TableName, bool InternalUser, Guid FilterRecord, String Version, String UpdateServer, String SessionID, out bool Base64)
        {
            try
            {
                // Base64 comes back as an out flag alongside the chunk count; the SQL-to-Access
                // chunk download methods below take a Base64 argument of the same kind.
                return m_oWebServicesDataAccess.GetTotalFileChunkForSQLToAccess(ref totalChunk, DatabaseName, TableName, InternalUser, FilterRecord, Version, UpdateServer, SessionID, out Base64);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetListOfXMLRowUpdates2(ref String IncrementalUpdates, string DatabaseName, String TableName, bool InternalUser, Guid FilterRecord, int StartingTableVersion, int EndingTableVersion, String UpdateServer, String SessionID, bool UTF8WithBOM)
        {
            try
            {		
				// Row updates between StartingTableVersion and EndingTableVersion come back by ref
				// in IncrementalUpdates; UTF8WithBOM is forwarded.
				return m_oWebServicesDataAccess.GetListOfXMLRowUpdates2( ref IncrementalUpdates, DatabaseName, TableName, InternalUser, FilterRecord, StartingTableVersion, EndingTableVersion, UpdateServer, SessionID, UTF8WithBOM);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }

        public byte[] GetFileChunk(string fileName, int offset, int length, String UpdateServer, String SessionID)
        {
            try
            {
                // Raw byte range selected by offset and length; errors are wrapped.
                return m_oWebServicesDataAccess.GetFileChunk(fileName, offset, length, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }

        public byte[] GetFileChunkNZip(string fileName, String UpdateServer, String SessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetFileChunkNZip(fileName, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				// Returns null on failure instead of throwing, so the zipped chunk fetcher
				// receives null rather than an exception when the server call fails.
				return null;
			}
        }

        // Added at the request of SQLToAccessDataModelManagerWebService
        public byte[] GetSqlToAccessFileChunkNZipFromServer(string DatabaseName, String TableName, bool IsForInternalUser, Guid FilterRecord, String Version, String UpdateServer, String SessionID, int ChunkNumber, bool Base64)
        {
            try
            {
                // Server chunk ChunkNumber of the table export; failures throw wrapped exceptions,
                // which the cache-or-server method below passes on to its caller.
                return m_oWebServicesDataAccess.GetSqlToAccessFileChunkNZipFromServer(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, UpdateServer, SessionID, ChunkNumber, Base64);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromServer(int UpdateID, String UpdateServer, String SessionID, int ChunkNumber, bool Base64)
        {
            try
            {
                // Incremental-update counterpart keyed by UpdateID and ChunkNumber.
                return m_oWebServicesDataAccess.GetSqlToAccessIncrementalUpdateChunkNZipFromServer(UpdateID, UpdateServer, SessionID, ChunkNumber, Base64);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public byte[] GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID, String UpdateServer, String SessionID)
        {
            try
            {
                // Single-call variant without a chunk number; failures are wrapped.
                return m_oWebServicesDataAccess.GetSqlToAccessIncrementalUpdateNoChunkNZip(UpdateID, UpdateServer, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        /// <summary>
        /// Get the files from the cache first; same as GetSqlToAccessFileChunkNZip except
        /// the end method is the ChunkNumber version vs Updatenumber
        /// </summary>
        /// <param name="UpdateID">ID of the incremental update</param>
        /// <param name="UpdateServer">URL to the server</param>
        /// <param name="SessionID">GUID SessionID</param>
        /// <param name="ChunkNumber">Chunk number</param>
        /// <param name="CacheFileLocation">Path to the cache file</param>
        /// <param name="FileInCache">Is the file in the cache?</param>
        /// <param name="Base64">Base64</param>
        /// <param name="DownloadSource">From Cache/Server?</param>
        /// <returns>zip of the file needed or null</returns>
        public byte[] GetSqlToAccessIncrementalUpdateChunkNZipFromCacheOrServer(int UpdateID, String UpdateServer, String SessionID, int ChunkNumber, String CacheFileLocation, ref bool FileInCache, bool Base64, out int DownloadSource)
        {
            // A null or empty CacheFileLocation skips the cache. Otherwise the cache read uses
            // chunk size -1, and a false result, including one caused by a logged exception or by
            // a cache object not yet created, falls through to the server.
            if (!String.IsNullOrEmpty(CacheFileLocation))
            {
                byte[] temp = null;
                if (this.GetFileChunkNZip(ref temp, CacheFileLocation, -1))
                {
                    // A true result is returned as it stands, with DownloadSource 2 and
                    // FileInCache true.
                    DownloadSource = 2;
                    FileInCache = true;
                    return temp;
                }
            }
            // Server exceptions propagate wrapped from here, and FileInCache stays as the caller
            // set it.
            DownloadSource = 1;
            return this.GetSqlToAccessIncrementalUpdateChunkNZipFromServer(UpdateID, UpdateServer, SessionID, ChunkNumber, Base64);
        }

        public byte[] GetSqlToAccessFileChunkNZipFromCacheOrServer(string DatabaseName, String TableName, bool IsForInternalUser, Guid FilterRecord, String Version, String UpdateServer, String SessionID, int ChunkNumber, String CacheFileLocation, ref bool FileInCache, bool Base64, out int DownloadSource)
        {
            // Same cache-first rule as the incremental method above, keyed by database, table,
            // filter and version instead of UpdateID.
            if (!String.IsNullOrEmpty(CacheFileLocation))
            {
                byte[] temp = null;
                if (this.GetFileChunkNZip(ref temp, CacheFileLocation, -1))
                {
                    DownloadSource = 2;
                    FileInCache = true;
                    return temp;
                }
            }

            // DownloadSource is 1 even if the server call then throws, since it is assigned first.
            DownloadSource = 1;
            return this.GetSqlToAccessFileChunkNZipFromServer(DatabaseName, TableName, IsForInternalUser, FilterRecord, Version, UpdateServer, SessionID, ChunkNumber, Base64);
        }

        public byte[] GetFileChunkNCompress(string fileName, int index, ref int FileZipType, String UpdateServer, String SessionID)
        {
            try
            {
                // Logs and returns null instead of throwing; FileZipType may be updated by ref by
                // the web layer.
                return m_oWebServicesDataAccess.GetFileChunkNCompress(fileName, index, ref FileZipType, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				return null;
			}
        }

        public AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion, String UpdateServer, String SessionID)
        {
            try
            {
                // dbVersion comes back by ref; failures are wrapped.
                return m_oWebServicesDataAccess.GetCurrentCenterpointDBVersion(ref dbVersion, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetCenterpointDBPassword(out string Password, String SessionID)
        {
            try
            {
                // No UpdateServer argument here; only SessionID is forwarded with the out
                // Password.
                return m_oWebServicesDataAccess.GetCenterpointDBPassword(out Password, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetReportingDBPassword(out string Password, String UpdateServer, String SessionID)
        {
            try
            {
                // Same pattern as the call above, with the update server included.
                return m_oWebServicesDataAccess.GetReportingDBPassword(out Password, UpdateServer, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetAdditionalInformationNeededForManifestProcessing(string SerializedInputs, out string SerializedOutputs, String updateServer, String sessionID)
        {
            try
            {
                return m_oWebServicesDataAccess.GetAdditionalInformationNeededForManifestProcessing(SerializedInputs, out SerializedOutputs, updateServer, sessionID);
            }
            catch (Exception ex)
            {
                PostMessage(ex);
                // Rethrows with throw;, keeping the original exception; SerializedOutputs comes
                // from the web layer.
                throw;
            }
        }

        public void GetReportingDBVersionAndPKVendors(ref AutoloaderReturnCode reportingReturnCode, ref int reportingVersion, ref AutoloaderReturnCode vendorReturnCode, ref string[] vendorBackendNames, String updateServer, String sessionID)
        {
            try
            {
                // Two return codes and two values come back by ref, one pair for the reporting
                // version and one for the vendor names; failures rethrow the original exception.
                m_oWebServicesDataAccess.GetReportingDBVersionAndPKVendors(ref reportingReturnCode, ref reportingVersion, ref vendorReturnCode, ref vendorBackendNames, updateServer, sessionID);
            }
            catch(Exception ex)
            {
                PostMessage(ex);
                throw;
            }
        }

        public AutoloaderReturnCode GetCurrentConfiguratorVersion(ref int configuratorVersion, ref String workingPath, Guid configuratorID, Guid UserID, String UpdateServer, String SessionID)
        {
            try
            {
                // configuratorVersion and workingPath come back by ref for the given configurator
                // and user.
                return m_oWebServicesDataAccess.GetCurrentConfiguratorVersion(ref configuratorVersion, ref workingPath, configuratorID, UserID, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, Guid ConfiguratorID, Guid UserID, bool CheckTestPK, String UpdateServer, String SessionID)
        {
            try
            {
                // Fills five ref values, including the brand list and the all-brands flag;
                // CheckTestPK is forwarded.
                return m_oWebServicesDataAccess.GetCurrentConfiguratorPKInformation(ref configuratorVersion, ref workingPath, ref pkVersion, ref UserHasAccessToAllBrands, ref UserBrands, ConfiguratorID, UserID, CheckTestPK, UpdateServer, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList, String UpdateServer, String SessionID)
        {
            try
            {
                // The serialized list comes back by ref as one string that this class does not
                // interpret.
                return m_oWebServicesDataAccess.GetCurrentTransformationPKInformation(ref SerializedSynchronizedPKBrandVersionInfoList, UpdateServer, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, Guid configuratorID, Guid UserID, bool CheckTestPK, String UpdateServer, String SessionID)
        {
            try
            {
                // pkVersion comes back by ref; CheckTestPK is forwarded.
                return m_oWebServicesDataAccess.GetCurrentPKVersion(ref pkVersion, configuratorID, UserID, CheckTestPK, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetPKVersion2(ref String VersionXML, Guid versionID, String UpdateServer, String SessionID)
        {
            try
            {
                // VersionXML comes back by ref for versionID.
                return m_oWebServicesDataAccess.GetPKVersion2(ref VersionXML, versionID, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetVersionID3(Guid configuratorID, int configuratorVersion, int pkVersion, ref String VersionXML, ref String PKDLLListXML, ref String PKDLLVersionsXML, String UpdateServer, String SessionID, ref String PKDependenciesXML, bool UTF8WithBOM)
        {
            try
            {
                // Four XML strings come back by ref; PKDependenciesXML sits after the server and
                // session arguments in this signature, in the same order the web layer takes them.
                return m_oWebServicesDataAccess.GetVersionID3(configuratorID, configuratorVersion, pkVersion, ref VersionXML, ref PKDLLListXML, ref PKDLLVersionsXML, UpdateServer, SessionID, ref PKDependenciesXML, UTF8WithBOM);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref String OutputParams, String UpdateServer, String SessionID)
        {
            try
            {
				// Input and output are both serialized strings that this class does not interpret.
				return m_oWebServicesDataAccess.GetPKVersionInformation(InputParams, ref OutputParams, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }
        public AutoloaderReturnCode GetPKDLLList2(string InputParams, ref String OutputParams, String UpdateServer, String SessionID, bool UTF8WithBOM)
        {
            try
            {
				// Same serialized in/out pattern, with UTF8WithBOM forwarded.
				return m_oWebServicesDataAccess.GetPKDLLList2(InputParams, ref OutputParams, UpdateServer, SessionID, UTF8WithBOM);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetBrandVersions(ref String sBrandVersionsSerial, Guid gConfiguratorID, Int32 iPKVersion, Guid gUserID, String UpdateServer, String SessionID)
        {
            try
            {
                // Brand versions for configurator, PK version and user come back by ref as a
                // serialized string.
                return m_oWebServicesDataAccess.GetBrandVersions(ref sBrandVersionsSerial, gConfiguratorID, iPKVersion, gUserID, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }


        public AutoloaderReturnCode GetApplicationName(ref String applicationName, Guid applicationID, String UpdateServer, String SessionID)
        {
			try
			{
				// applicationName comes back by ref for applicationID.
				return m_oWebServicesDataAccess.GetApplicationName(ref applicationName, applicationID, UpdateServer, SessionID);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public String GetUserSettings(String sUpdateServer, String sSessionID, String userID)
        {
            // settings starts empty but is returned only when the web call succeeds, so the
            // returned text always comes from the server.
            String settings = String.Empty;
            try
            {
                settings = m_oWebServicesDataAccess.GetUserSettings(sUpdateServer, sSessionID, userID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
            return settings;
        }

        public bool IsAlive(string bestserver)
        {
            try
            {
                // Takes the server name explicitly, unlike the parameterless IsAlive further down.
                return m_oWebServicesDataAccess.IsAlive(bestserver);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }

        public String GetFile(String fileName, String UpdateServer, String SessionID)
        {
			try
			{
				// Returns the file content as a string; errors are wrapped.
				return m_oWebServicesDataAccess.GetFile(fileName, UpdateServer, SessionID);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode AddMachineInfo(String UpdateServer, String SessionID, String InputParams)
        {
            try
            {
                return m_oWebServicesDataAccess.AddMachineInfo(UpdateServer, SessionID, InputParams);
            }
			catch (Exception e)
			{
				PostMessage(e);
				// This serialized overload rethrows the original exception, while the
				// seven-argument overload below wraps it.
				throw;
			}
        }

        public AutoloaderReturnCode AddMachineInfo(Guid userID, Guid machineID, String machineName, String machineInfo, String UpdateServer, String SessionID, String internalIPAddress)
        {
			try
			{
				// internalIPAddress is forwarded as given; this class does not look it up.
				return m_oWebServicesDataAccess.AddMachineInfo(userID, machineID, machineName, machineInfo, UpdateServer, SessionID, internalIPAddress);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
					e.Source + Environment.NewLine +
					e.StackTrace);
			}
        }

        public AutoloaderReturnCode AddDownloadInfo(Guid userID, Guid machineID, int autoloaderStatus, float avgTransferRate, String UpdateServer, String SessionID, String AutoloaderErrorDetail, int CacheRole, String UpgraderVersion)
        {
			try
			{
				// All download statistics, including avgTransferRate, CacheRole and
				// UpgraderVersion, are forwarded unchanged.
				return m_oWebServicesDataAccess.AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, UpdateServer, SessionID, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetServerConfigurator(ref String[] data, Guid configuratorID, String UpdateServer, String SessionID)
        {
            try
            {
                // data comes back by ref as a string array for one configurator.
                return m_oWebServicesDataAccess.GetServerConfigurator(ref data, configuratorID, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public bool AreFilesExist(string[] arFiles, bool autoloderFiles, String UpdateServer, String SessionID)
        {
            try
            {
                // The whole array goes out in one web call together with the autoloderFiles flag.
                return m_oWebServicesDataAccess.AreFilesExist(arFiles, autoloderFiles, UpdateServer, SessionID);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetServerConfigurators(ref String[] data, Guid UserID, String UpdateServer, String SessionID)
        {
            try
            {
                // Same as GetServerConfigurator but keyed by UserID.
                return m_oWebServicesDataAccess.GetServerConfigurators(ref data, UserID, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetAuthenticationTicket(ref String ticket, String UpdateServer, String SessionID)
        {
            try
            {
                // ticket comes back by ref from the web layer.
                return m_oWebServicesDataAccess.GetAuthenticationTicket(ref ticket, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref String[] AutoloaderFiles, ref String[] Versions, String UpdateServer, String SessionID)
        {
            try
            {
                // File names and versions come back by ref as two separate arrays.
                return m_oWebServicesDataAccess.GetListOfAutoloaderFilesWithVersions(ref AutoloaderFiles, ref Versions, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode CheckDatabaseUpdate(ref String sUpdatesXML, String sManifestData, String UpdateServer, String SessionID)
        {
			try
			{
				// sManifestData goes out and sUpdatesXML comes back by ref.
				return m_oWebServicesDataAccess.CheckDatabaseUpdate(ref sUpdatesXML, sManifestData, UpdateServer, SessionID);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }
        public AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref String sUpdatesXML, String sManifestData, String UpdateServer, String SessionID)
        {
            try
            {
                // Branded counterpart with the same in and out strings.
                return m_oWebServicesDataAccess.CheckBrandedDatabaseUpdate(ref sUpdatesXML, sManifestData, UpdateServer, SessionID);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode CheckSqlToAccessUpdate(ref String sUpdatesXML, String sManifestData, bool IsInternalUser, String UpdateServer, String SessionID, bool IsCachePopulator)
        {
            try
            {
                // Adds IsInternalUser and IsCachePopulator to the same manifest exchange; neither
                // is read from this class's own fields.
                return m_oWebServicesDataAccess.CheckSqlToAccessUpdate(ref sUpdatesXML, sManifestData, IsInternalUser, UpdateServer, SessionID, IsCachePopulator);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                                    e.Source + Environment.NewLine +
                                    e.StackTrace);
            }
        }

        public AutoloaderReturnCode GetAllRelatedVersions3(ref String VersionIDList, Guid ConfiguratorID, int[] PKVersions, String UpdateServer, String SessionID, bool RetrieveVersionIDs, int[] BrandsToCheck)
        {
			try
			{
				// Takes PK versions and brands as arrays and returns the versions as one string by
				// ref.
				return m_oWebServicesDataAccess.GetAllRelatedVersions3(ref VersionIDList, ConfiguratorID, PKVersions, UpdateServer, SessionID, RetrieveVersionIDs, BrandsToCheck);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetAllRelatedVersions(ref System.Collections.Generic.List<int> VersionIDList, Guid ConfiguratorID, int RootPKVersionNumber, String UpdateServer, String SessionID)
        {
			try
			{
                // Integer overload keyed by one root PK version number.
                return m_oWebServicesDataAccess.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, RootPKVersionNumber, UpdateServer, SessionID);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetAllRelatedVersions(ref System.Collections.Generic.List<Guid> VersionIDList, Guid ConfiguratorID, System.Collections.Generic.List<Guid> VersionsToProcess, String UpdateServer, String SessionID)
        {
			try
			{
                // Guid overload taking the versions to process as a list.
                return m_oWebServicesDataAccess.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, VersionsToProcess, UpdateServer, SessionID);
			}
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetCustomDBLastUpdate(String UserID, ref DateTime LastUpdate, String UpdateServer, String SessionID)
        {
            try
            {
                // LastUpdate comes back by ref for a user.
                return m_oWebServicesDataAccess.GetCustomDBLastUpdate(UserID, ref LastUpdate, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode GetCustomDBLastUpdateForMachine(String MachineID, ref DateTime LastUpdate, String UpdateServer, String SessionID)
        {
            try
            {
                // Machine counterpart of the user lookup above.
                return m_oWebServicesDataAccess.GetCustomDBLastUpdateForMachine(MachineID, ref LastUpdate, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode SetCustomDBLastUpdate(String UserID, DateTime LastUpdate, String UpdateServer, String SessionID)
        {
            try
            {
                // Sends LastUpdate for a user; failures are wrapped.
                return m_oWebServicesDataAccess.SetCustomDBLastUpdate(UserID, LastUpdate, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }
        
        public AutoloaderReturnCode SetCustomDBLastUpdateForMachine(String MachineID, DateTime LastUpdate, String UpdateServer, String SessionID)
        {
            try
            {
                // Machine counterpart of the setter above.
                return m_oWebServicesDataAccess.SetCustomDBLastUpdateForMachine(MachineID, LastUpdate, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode IsUserInternal(String UserID, ref bool InternalUser, String UpdateServer, String SessionID)
        {
            try
            {
                // InternalUser comes back by ref; this does not update m_bIsInternalUser, which
                // only Init and the IsInternalUser property set.
                return m_oWebServicesDataAccess.IsUserInternal(UserID, ref InternalUser, UpdateServer, SessionID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(String UpdateServer, String SessionID, Guid MachineID)
        {
            try
            {
                // MachineID goes with the session; failures are wrapped.
                return m_oWebServicesDataAccess.UpdateMachinesAutoloaderLastStarted(UpdateServer, SessionID, MachineID);
            }
			catch (Exception e)
			{
				PostMessage(e);
				throw new Exception(e.Message + Environment.NewLine +
									e.Source + Environment.NewLine +
									e.StackTrace);
			}
        }

        public AutoloaderReturnCode CanAutoloaderDownload(String sUpdateServer, String sSessionID, out bool canAutoload)
        {
            AutoloaderReturnCode RC = AutoloaderReturnCode.Success;
            canAutoload = true;
           
            try
            {
                // RC and canAutoload are both overwritten by the web call on every normal return,
                // and the catch always throws.
                RC = m_oWebServicesDataAccess.CanAutoloaderDownload(sUpdateServer, sSessionID, out canAutoload);
            }
            catch (Exception e)
            {
                RC = AutoloaderReturnCode.SystemError;
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
            return RC;
        }

        public Boolean AuthenticateUserSimple(string username, string password, ref Guid userID, ref string sessionID, String AuthenticationKey, ref DateTime passwordExpirationdate)
        {
            try
            {
                // A new time synchronisation object is handed to the web call. Only when
                // authentication succeeds is it stored on the global cache server info, so a
                // failed login leaves the earlier data in place; that step needs the nine-argument
                // Init.
                ServerTimeSynchronizationInformation serverTimeSynchronizationInformation = new ServerTimeSynchronizationInformation();
                bool success = m_oWebServicesDataAccess.AuthenticateUserSimple2(username, password, ref userID, ref sessionID, AuthenticationKey, ref passwordExpirationdate, serverTimeSynchronizationInformation);
                if (success)
                {
                    m_oGlobalDataCacheServerInfo.ServerTimeSynchronizationInformation = serverTimeSynchronizationInformation;
                }
                return success;
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }

        public Boolean AuthenticateUserApp(String username, String password, Guid machineID, String AuthenticationKey, String applicationToAuthenticate, out Guid userID, out String sessionID, out String reasonForError)
        {
            try
            {
                // userID, sessionID and reasonForError come back as out values, and this class
                // keeps none of them.
                return m_oWebServicesDataAccess.AuthenticateUserApp(username, password, machineID, AuthenticationKey, applicationToAuthenticate, out userID, out sessionID, out reasonForError);
            }
            catch (Exception e)
            {
                this.PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }

		public bool AcquireCacheManagerLock(string cachePath, string userName, Guid userID, out String lockedUserName, out Guid? lockedUserID, out String lockedMachineName, out String message, out String cacheManagerLockFile)
		{
			// No catch: lock details come back through out values, and exceptions reach the caller
			// unchanged.
			return m_oCacheDataAccess.AcquireCacheManagerLock(cachePath, userName, userID, out lockedUserName, out lockedUserID, out lockedMachineName, out message, out cacheManagerLockFile);
		}

		public void ReleaseCacheManagerLock(String cacheManagerLockFile)
		{
			// Releases by lock file path; no catch here either.
			m_oCacheDataAccess.ReleaseCacheManagerLock(cacheManagerLockFile);
		}

        public Boolean IsAlive()
        {
            try
            {
                // Parameterless form of IsAlive; failures are wrapped.
                return m_oWebServicesDataAccess.IsAlive();
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }

        public void GetClients(Guid UserID, ref string oC)
        {
            try
            {
                // oC comes back by ref; failures are wrapped.
                m_oWebServicesDataAccess.GetClients(UserID, ref oC);
            }
            catch (Exception e)
            {
                PostMessage(e);
                throw new Exception(e.Message + Environment.NewLine +
                    e.Source + Environment.NewLine +
                    e.StackTrace);
            }
        }

        public String GetDataCacheOptions(Guid UserID, Guid MachineID)
        {
            string sDataCacheOptions = string.Empty;
            // Failures are logged and swallowed, returning an empty string, so callers cannot tell
            // an error from an empty option set.
            try
            {
                sDataCacheOptions = m_oWebServicesDataAccess.GetDataCacheOptions(UserID, MachineID);
            }
            catch (Exception e)
            {
                PostMessage(e);
            }
            return sDataCacheOptions;
        }
       
        public AutoloaderReturnCode InitializeVersioning(string inputParams, out String outputParams)
        {
            try
            {
                // On failure outputParams must be assigned before the catch returns normally, so
                // it is set to String.Empty and the result is SystemError.
                return m_oWebServicesDataAccess.InitializeVersioning(inputParams, out outputParams);
            }
            catch (Exception e)
            {
                PostMessage(e);
                outputParams = String.Empty;
                return AutoloaderReturnCode.SystemError;
            }
        }

        public void Init(String sAutoloaderCacheDirectory)
        {
            if (m_sAppPath == null || m_oLog == null)
            {
                m_sAppPath = typeof(DataAccessManager).Assembly.Location;
                m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
                m_oLog = new DataAccessLogUtility(m_sAppPath);
            }

            m_bDataCacheEnabled = true;
            
            // Each call replaces the cache object with a new one.
            m_oCacheDataAccess = new AutoloaderCacheDataAccess();
            m_oCacheDataAccess.Init(sAutoloaderCacheDirectory);
            // The log is attached after the cache object's own Init call, so the cache layer and
            // this class write to the same log.
            m_oCacheDataAccess.Log = m_oLog;
        }

        #region IAutoloaderDataAccess Members


        public bool CopyFileChunkFromCache(String cacheFile, String destinationFilePath, long fileSize)
        {
            try
            {
                return m_oCacheDataAccess.CopyFileChunkFromCache(cacheFile, destinationFilePath, fileSize);
            }
            catch (Exception ex)
            {
                // Logs ex.ToString() through the message-only overload and returns false.
                PostMessage(ex.ToString());
                return false;
            }
        }
        #endregion


        #region IAutoloaderDataAccess Members


        public AutoloaderReturnCode WriteCacheManagerSessionData(DateTime startTime, DateTime endTime, Guid userID, Guid machineID, String cachePath, String UpdateServer, String SessionID)
        {
            // No catch: exceptions from the web layer reach the caller unchanged.
            return m_oWebServicesDataAccess.WriteCacheManagerSessionData(startTime, endTime, userID, machineID, cachePath, UpdateServer, SessionID);
        }

        public AutoloaderReturnCode GetImageReleaseVersions(string zipFileNames, ref string serializedImageReleaseMappingList, string UpdateServer, string SessionID)
        {
            // serializedImageReleaseMappingList comes back by ref; no catch.
            return m_oWebServicesDataAccess.GetImageReleaseVersions(zipFileNames, ref serializedImageReleaseMappingList, UpdateServer, SessionID);
        }

        public IEnumerable<string> FindDirectoriesInCache(string directoryPath, bool checkManualFiles, bool imageFiles)
        {
            // No catch; the directory list comes straight from the cache layer.
            return m_oCacheDataAccess.FindDirectoriesInCache(directoryPath, checkManualFiles, imageFiles);
        }

        public bool TryDeletingFilesFoldersInCache(IEnumerable<string> foldersToDelete, IEnumerable<string> filesToDelete, out string message, bool mockDelete = false)
        {
            // mockDelete defaults to false and is forwarded; no catch, so exceptions reach the
            // caller.
            return m_oCacheDataAccess.TryDeletingFilesFoldersInCache(foldersToDelete, filesToDelete, out message, mockDelete);
        }

        public AutoloaderReturnCode GetCacheManagerPKTargets(string inputParams, ref string outputParams, string UpdateServer, string SessionID)
        {
            // outputParams comes back by ref; no catch.
            return m_oWebServicesDataAccess.GetCacheManagerPKTargets(inputParams, ref outputParams, UpdateServer, SessionID);
        }
        #endregion
    }
}
