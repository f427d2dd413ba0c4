/*
 * Manages the autoloader's local and global data cache. It also checks whether cached copies of
 * packaged databases, reporting databases and filtering rules are present at the versions wanted.
 * Most members create the shared data access module on demand through InitDataAccessModule and
 * then hand the work to it, so that module is the common state. IsInternalUser and
 * IsGlobalDataCacheValid use the module without creating it, and LoadCachePath calls its Init, so
 * the module must exist before those run. LoadDataCacheOptions sets m_bDataCacheEnabled and the
 * cache directory that GetCacheLock relies on. The private cache checks treat a NeedReadLock
 * answer from IsCacheDataValid as valid cached data.
 */
using System;
using WeltaRia.WebCommon.Encryption;
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.AutoloaderLib.Shared;
using ZALDETIA.AutoloaderLib.Versioning;
using Xceed.Zip;

namespace ZALDETIA.AutoloaderLib
{
	public partial class AutoloaderLib
	{
		/// <summary>
		/// Returns the URL of the first configured web hosting server that answers IsAlive and
		/// reports every requested file present under CENTERPOINT_BASE_PATH. A server that throws
		/// is logged and the loop moves on to the next one. With no files, or when no server
		/// qualifies, it falls back to RemoteServer1 without checking it. The result is a host name
		/// with AutoloaderService appended.
		/// </summary>
		public string PickBestServerForPK(FileStructList alPKFiles)
		{
			//Temporary var to store the server name..
			string KickedOutServer = string.Empty;

			//Temporary variable(s)
			string strRemoteServer = string.Empty;

			// strBestServer is set only just before the loop breaks, so an empty value after the
			// loop means no server passed both checks.
			string strBestServer = string.Empty;

			//Check if the Data Access Manager Module is loaded yet
			if(m_oDataAccessModule == null) InitDataAccessModule();

			//Check if no PK files are passed..
			if(alPKFiles == null || alPKFiles.Count <=0) return RemoteServer1 + AutoloaderService;
			
			//Loop thru the available web hosting servers defined in the config which will have the best Autoloader Files
			//to find which one can be used
			for(int i=0;i < m_alWebHostingServers.Count;i++)
			{
				string strHostName = m_alWebHostingServers[i].ToString();
				// KickedOutServer holds the bare host name used only in the final log line; the
				// fallback after the loop overwrites it, so the log names the host actually
				// returned.
				KickedOutServer = strHostName;
				strRemoteServer = strHostName + AutoloaderService;

				//Check to see if the server is alive..
				try
				{
					if(m_oDataAccessModule.IsAlive(strRemoteServer))
					{
						// One path per requested file, in the order of alPKFiles, so three files
						// give a three-element array checked in a single AreFilesExist call.
						string[] arrsFilePath = new string[alPKFiles.Count];
						for(int j=0; j < alPKFiles.Count; j++) 
						{
                            var FileName = alPKFiles[j];
                            arrsFilePath[j] = CENTERPOINT_BASE_PATH + FileName.FileName;
						}

                        if (m_oDataAccessModule.AreFilesExist(arrsFilePath, true, strRemoteServer, SessionID))
						{
							strBestServer = strHostName + AutoloaderService;
							break;
						}
						else
						{
						     // Both values stay empty here so the fallback after the loop still
						     // applies when the last server tried lacks files.
						     KickedOutServer = "";
							 strBestServer = string.Empty;
						}
					}
				}
				catch(System.Net.WebException er)
				{
					PostMessageToLogFile("Exception occurred while finding server [" + strHostName + "]... \n" + er.Message,"AutoloaderLib.PickBestServerForPK");
					strBestServer = string.Empty;
					KickedOutServer = string.Empty;
				}
				catch(System.Exception er)
				{
					PostMessageToLogFile("Exception occurred while finding server [" + strHostName + "]... \n" + er.Message ,"AutoloaderLib.PickBestServerForPK");
					strBestServer = string.Empty;
					KickedOutServer = string.Empty;
				}
			}

			// Reached when every server was down, lacked a file or threw.
			if (strBestServer == null || strBestServer.Length == 0)
			{
				strBestServer = RemoteServer1 + AutoloaderService;
				KickedOutServer = RemoteServer1;
			}

			PostMessageToLogFile("Using the best server [" + KickedOutServer + "]...","AutoloaderLib.PickBestServerForPK");

			return strBestServer;
		}
		
		/// <summary>
		/// Passes the bytes and path to the data access module, creating the module first if
		/// needed, and returns the module's result unchanged.
		/// </summary>
		public bool WriteFileToCache(string sRelativeFilePath, byte[] Data)
		{
			//set default
			bool bDataWritten = false;
			//Check if the Data Access Manager Module is loaded yet
			if(m_oDataAccessModule == null) InitDataAccessModule();
			bDataWritten = m_oDataAccessModule.WriteFileToCache(sRelativeFilePath, Data);
			return bDataWritten;
		}

		/// <summary>
		/// String overload with the same on-demand module creation and pass-through result.
		/// </summary>
		public bool WriteFileToCache(string sRelativeFilePath, string fileData)
		{
			//set default
			bool bDataWritten = false;
			//Check if the Data Access Manager Module is loaded yet
			if (m_oDataAccessModule == null) InitDataAccessModule();
			bDataWritten = m_oDataAccessModule.WriteFileToCache(sRelativeFilePath, fileData);
			return bDataWritten;
		}

		/// <summary>
		/// Passes VersionDirectory and VersionData straight to the data access module and returns
		/// its result.
		/// </summary>
		public bool UpdateVersionFile(string VersionDirectory,string VersionData)
		{
			bool bReturn = false;
			//Check if the Data Access Manager Module is loaded yet
			if(m_oDataAccessModule == null) InitDataAccessModule();
			bReturn = m_oDataAccessModule.UpdateVersionFile(VersionDirectory,VersionData);

			return bReturn;
		}

		/// <summary>
		/// Releases the named lock through the data access module and returns its result.
		/// </summary>
		public bool RemoveLock(string LockFile)
		{
			bool bReturn = false;

			//Check if the Data Access Manager Module is loaded yet
			if(m_oDataAccessModule == null) InitDataAccessModule();
			bReturn=m_oDataAccessModule.RemoveLock(LockFile);
			return bReturn;
		}

		/// <summary>
		/// Overload that always allows the cache folder to be created when it does not exist.
		/// </summary>
		public bool GetCacheLock(AutoloaderStatusThreadHelper ThreadHelper, ref string ReadLock,
									ref string WriteLock, string FilePath, string FileFormat,
			                        int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders)
		{
		    return GetCacheLock(ThreadHelper, ref ReadLock, ref WriteLock, FilePath, FileFormat,
		        FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders, true);
		}

        /// <summary>
        /// Returns true only when the final cache code is Success, either directly from
        /// IsCacheDataValid or after GetReadLock succeeds; false tells the caller to download from
        /// the server. When IsCacheDataValid answers NeedWriteLock and GetWriteLock succeeds,
        /// WriteLock is held and the code becomes None, so this process downloads and fills the
        /// cache. Caching disabled, or any exception, also gives false.
        /// </summary>
        public bool GetCacheLock(AutoloaderStatusThreadHelper ThreadHelper, ref string ReadLock,
									ref string WriteLock, string FilePath, string FileFormat,
			                        int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders, bool createFolderIfDoesNotExist)
		{
		    bool bIsDataValid = false;
		    AutoloaderCacheCode code;
		    try
		    {
		        if (m_bDataCacheEnabled)
		        {
		            if (m_oDataAccessModule == null)
		                InitDataAccessModule();

		            code = m_oDataAccessModule.IsCacheDataValid(FilePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders, createFolderIfDoesNotExist);
		            // A result of GetWriteLock other than Success is left unchanged and ends as
		            // false below.
		            if (code == AutoloaderCacheCode.NeedWriteLock)
		            {
		                code = m_oDataAccessModule.GetWriteLock(ref WriteLock, FilePath, true, FileFormat);
		                // Holding the write lock, this process downloads from the server and fills the cache.
		                if (code == AutoloaderCacheCode.Success)
		                    code = AutoloaderCacheCode.None;
		            }
		            if (code == AutoloaderCacheCode.None)
		            {
		                if (ThreadHelper != null)
		                    AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus,
		                        Resources.Strings.DownloadingFromServerAndUpdatingCache);
		            } else if (code == AutoloaderCacheCode.NeedReadLock)
		            {
		                // A NeedReadLock code is handled as cache data that is still being
		                // written: the loop waits for GetReadLock while the progress bar runs from
		                // 0 to FileCount in steps of 1.
		                if (ThreadHelper != null)
		                    AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetupSetupProgressBar,
		                        new object[] {0, FileCount, 1});

		                // i is the last file count seen and j the current one; now marks the last
		                // time the count grew, which is what the timeout measures.
		                int i = 0;
		                int j = 0;
		                var now = DateTime.Now;
		                while (code == AutoloaderCacheCode.NeedReadLock)
		                {
		                    code = m_oDataAccessModule.GetReadLock(ref ReadLock, FilePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders);
		                    if (code == AutoloaderCacheCode.NeedReadLock)
		                    {
		                        // Progress is reported only when the count grows. Example with
		                        // FileCount 10: the count goes from 3 to 7, the status shows 3
		                        // files remaining, the bar advances by 4, and i becomes 7.
		                        if (m_oDataAccessModule.GetFileCount(ref j, FilePath, FileFormat) == AutoloaderCacheCode.Success && j > i)
		                        {
		                            if (ThreadHelper != null)
		                            {
		                                AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus,
		                                    string.Format(Resources.Strings.CacheIsBeingWrittenTo, FileCount - j));
		                                AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, "--");
		                                AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBarInt, j - i);
		                            }
		                            i = j;
		                            now = DateTime.Now;
		                        }
		                        // The 120-second limit counts from the last growth, not from the
		                        // start. A writer that keeps adding files never times out, while
		                        // one that stalls for over two minutes turns the code into Error
		                        // and ends the wait.
		                        if (DateTime.Now.Subtract(now).TotalSeconds > 120)
		                        {
		                            code = AutoloaderCacheCode.Error;
		                        }
		                        else
		                        {
		                            // Polls once a second while waiting.
		                            System.Threading.Thread.Sleep(1000);
		                        }
		                    }
		                }
		                if (code == AutoloaderCacheCode.Success && ThreadHelper != null)
		                    AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus,
		                        Resources.Strings.UpdatingFromCache);
		            }
                    // Any code other than Success, including None from the write-lock path and
                    // Error from a stall, makes this false and switches the status text to
                    // downloading from the server.
                    bIsDataValid = (code == AutoloaderCacheCode.Success);
                    if (!bIsDataValid && ThreadHelper != null)
                        AutoloaderStatusThreadHelper.RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateStatus,
                            Resources.Strings.DownloadingFromServer);
		        }
			}
		    catch (Exception oError)
		    {
		        // The error is logged with the version and path, and the caller gets the same
		        // false it gets for an unusable cache.
		        PostMessageToLogFile(
		            "Error getting cache lock for version " + FileVersion + " of " + FilePath + ": " + oError.Message,
		            "Autoloader.GetCacheLock");
		        return false;
		    }
			return (bIsDataValid);
		}

		/// <summary>
		/// Loads the cache options without forcing caching.
		/// </summary>
		public void LoadDataCacheOptions(Guid UserID, Guid MachineID)
		{
		    LoadDataCacheOptions(UserID, MachineID, false);
		}

		/// <summary>
		/// Decides whether the local data cache is used, and where, from the options XML that the
		/// data access module returns for UserID and MachineID. ForceCaching is also turned on when
		/// RootDirectory\AutoloaderFiles already exists. It makes RootDirectory the fallback cache
		/// location in each case where the options would otherwise turn caching off.
		/// </summary>
		public void LoadDataCacheOptions(Guid UserID, Guid MachineID, bool ForceCaching)
		{
		    ForceCaching |= System.IO.Directory.Exists(RootDirectory+"\\AutoloaderFiles");
			// Without forced caching, a disabled flag stops here before the data access module is
			// contacted.
			if (!m_bDataCacheEnabled && !ForceCaching)
			{
				PostMessageToLogFile("Data caching is not enabled.", "AutoloaderLib.LoadDataCacheOptions");
				return;
			}

			if (m_oDataAccessModule == null)
				InitDataAccessModule();

			// A null or empty answer means no options XML exists for this user and machine.
			string sResults = m_oDataAccessModule.GetDataCacheOptions(UserID, MachineID);
			if (string.IsNullOrEmpty(sResults))
			{
			    if (ForceCaching)
			    {
			        // With forced caching and no options, the flag stays as LoadCachePath leaves
			        // it; a failure is only logged.
			        if (!LoadCachePath(RootDirectory))
			            PostMessageToLogFile(
			                "Data caching is not enabled because a cache directory could not be obtained.",
			                "AutoloaderLib.LoadDataCacheOptions");
			        return;
			    }
			    else
			    {
			        m_bDataCacheEnabled = false;
			        PostMessageToLogFile("Data caching is not enabled because the user does not have an options xml.",
			            "AutoloaderLib.LoadDataCacheOptions");
			        return;
			    }
			}

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sResults);

			XmlNode xmlOptions = doc.DocumentElement;
			XmlNode xmlOption;

			if (xmlOptions != null)
			{
				// bool.TryParse writes false to m_bDataCacheEnabled when the text does not parse,
				// so an unreadable value turns caching off just like "false"; a missing node
				// leaves the current flag unchanged.
				xmlOption = xmlOptions.SelectSingleNode("AutoloaderCacheEnabled");
				if (xmlOption != null)
					bool.TryParse(xmlOption.InnerText, out m_bDataCacheEnabled);

				if (m_bDataCacheEnabled)//Doesn't matter if defaulted to true
				{
					// Both the local and the UNC directory are read, and a missing node leaves its
					// value empty.
					string sCacheDirectory = string.Empty;
					xmlOption = xmlOptions.SelectSingleNode("CacheDirectory");
					if (xmlOption != null)
						sCacheDirectory = xmlOption.InnerText;

					string sCacheDirectoryUNC = string.Empty;
					xmlOption = xmlOptions.SelectSingleNode("CacheDirectoryUNC");
					if (xmlOption != null)
						sCacheDirectoryUNC = xmlOption.InnerText;

					xmlOption = xmlOptions.SelectSingleNode("CacheDirectory");
					if (!string.IsNullOrEmpty(sCacheDirectory) || !string.IsNullOrEmpty(sCacheDirectoryUNC))
					{
					    // Candidates are tried in the order local, UNC, then RootDirectory when
					    // forced, stopping at the first that LoadCachePath accepts. Each attempt
					    // resets m_bDataCacheEnabled, so the last attempt decides the flag. An
					    // empty candidate fails as not rooted and is logged as invalid before the
					    // next is tried: with only a UNC value set, the empty local path is logged
					    // and the UNC share is then used.
					    if (LoadCachePath(sCacheDirectory) || LoadCachePath(sCacheDirectoryUNC) || (ForceCaching && LoadCachePath(RootDirectory))) {}
                        else
					    {
                            m_bDataCacheEnabled = false;
                            PostMessageToLogFile("Data caching is not enabled because a cache directory could not be obtained.", "AutoloaderLib.LoadDataCacheOptions");
                            return;
						}
					}
					else if (ForceCaching)
						LoadCachePath(RootDirectory);
					else
					{
						m_bDataCacheEnabled = false;
						PostMessageToLogFile("Data caching is not enabled because a cache path is not specified.", "AutoloaderLib.LoadDataCacheOptions");
						return;
					}
				}
				else
				{
					// When the config turns caching off, forced caching still uses RootDirectory,
					// because LoadCachePath sets the flag back to true on success.
					if (ForceCaching)
						LoadCachePath(RootDirectory);
					else
					{
						PostMessageToLogFile("Data caching is not enabled because it is turned off in the config.", "AutoloaderLib.LoadDataCacheOptions");
						return;
					}
				}
			}
			else
			{
				// A document with no root element also falls back to RootDirectory when caching is
				// forced.
				if (ForceCaching)
					LoadCachePath(RootDirectory);
				else
				{
					PostMessageToLogFile("Data caching is not enabled because the user does not have a valid options xml.", "AutoloaderLib.LoadDataCacheOptions");
					return;
				}
			}
			// Logs the case where a forced fallback above, whose LoadCachePath result is not
			// checked, could not set up the root cache.
			if (!m_bDataCacheEnabled)
				PostMessageToLogFile("Data caching is not enabled because a cache directory could not be obtained.", "AutoloaderLib.LoadDataCacheOptions");
		}

		/// <summary>
		/// Makes sCachePath\AutoloaderFiles the cache directory, creating it if absent, and points
		/// the data access module at it through Init. It returns whether this worked and stores
		/// that in m_bDataCacheEnabled. The base path must be rooted and must already exist, and
		/// m_oDataAccessModule must already be created, which the callers here ensure before
		/// calling.
		/// </summary>
		private bool LoadCachePath(string sCachePath)
		{
			m_bDataCacheEnabled = true;
            // Rejects a path with exactly one leading backslash, such as "\cache", which
            // Path.IsPathRooted would otherwise accept even though it depends on the current
            // drive. A UNC path like "\\server\share" passes on to the rooted check.
            if (sCachePath.StartsWith("\\") && !sCachePath.Remove(0, 1).StartsWith("\\"))
            {
                m_bDataCacheEnabled = false;
                PostMessageToLogFile("Cache path (" + sCachePath + ") is invalid.", "AutoloaderLib.LoadDataCacheOptions");
            }
			else if (System.IO.Path.IsPathRooted(sCachePath) && System.IO.Directory.Exists(sCachePath))
			{
				//The cache path is accessible, use it.
				sCachePath += @"\AutoloaderFiles";
				if (!System.IO.Directory.Exists(sCachePath))
				{
					try
					{
						// The new folder's attributes are set to Hidden, and m_sDataCacheDirectory
						// takes the full path of the created DirectoryInfo.
						System.IO.DirectoryInfo di = System.IO.Directory.CreateDirectory(sCachePath);
                        di.Attributes = System.IO.FileAttributes.Hidden;
						m_sDataCacheDirectory = di.FullName;
						m_oDataAccessModule.Init(m_sDataCacheDirectory);
						PostMessageToLogFile("Data caching is enabled using cache at " + m_sDataCacheDirectory + ".", "AutoloaderLib.LoadDataCacheOptions");
					}
					catch (Exception oError)
					{
						// If the folder cannot be created, for example without write access,
						// caching is turned off and the failure is logged; the module's Init is
						// not called in that case.
						m_bDataCacheEnabled = false;
						PostMessageToLogFile("Could not create autoloader cache at " + sCachePath + " because " + oError.Message + ".", "AutoloaderLib.LoadDataCacheOptions");
					}
				}
				else
				{
					m_sDataCacheDirectory = sCachePath;
					m_oDataAccessModule.Init(m_sDataCacheDirectory);
					PostMessageToLogFile("Data caching is enabled using cache at " + m_sDataCacheDirectory + ".", "AutoloaderLib.LoadDataCacheOptions");
				}
			}
			else
			{
				m_bDataCacheEnabled = false;
				PostMessageToLogFile("Cache path (" + sCachePath + ") is invalid.", "AutoloaderLib.LoadDataCacheOptions");
			}
			return m_bDataCacheEnabled;
		}

		/// <summary>
		/// Returns true only when global caching is on, the user is not internal, and the module
		/// finds the AutoloaderFiles folder in the global cache. In the internal-user and
		/// missing-folder cases, global caching is switched off both here and in the data access
		/// module, so later calls skip it.
		/// </summary>
		public bool ValidateGlobalDataCache()
		{
			bool bActiveCache = false;
			if (m_bGlobalCacheEnabled)
			{
				if (m_oDataAccessModule == null)
					InitDataAccessModule();

				if (IsInternalUser)
                {
                    //Do not use the global cache if the user is internal.
				    m_bGlobalCacheEnabled = false;
				    m_oDataAccessModule.GlobalCacheEnabled = false;
				    PostMessageToLogFile("Global data caching is enabled but will not be used because the user is internal.", "AutoloaderLib.ValidateGlobalDataCache");
				}
				else if (m_oDataAccessModule.DoesGlobalCacheExist("\\AutoloaderFiles"))
				{
					//The global cache is valid, use it.
					PostMessageToLogFile("Global data caching is available at " + m_sGlobalCacheLocation + ".", "AutoloaderLib.ValidateGlobalDataCache");
					bActiveCache = true;
				}
				else
				{
					m_bGlobalCacheEnabled = false;
					m_oDataAccessModule.GlobalCacheEnabled = false;
					PostMessageToLogFile("Global data caching is not enabled because the cache directory ( " + m_sGlobalCacheLocation + "//\\AutoloaderFiles) is not available.", "AutoloaderLib.ValidateGlobalDataCache");
				}
			}
			else
				PostMessageToLogFile("Global data caching is not enabled.", "AutoloaderLib.ValidateGlobalDataCache");
			return bActiveCache;
		}

		/// <summary>
		/// Logs the clearing, then returns the data access module's result; when no module exists
		/// it returns true without contacting one.
		/// </summary>
		public bool ClearOldCacheLocks()
		{
			//Remove old lock files from the cache.
			PostMessageToLogFile("Clearing any old lock files from the cache.", "AutoloaderLib.ClearOldCacheLocks");
			if (m_oDataAccessModule == null)
				return true;//assume old lock files were cleared during initization.
			return m_oDataAccessModule.ClearOldCacheLocks();
		}

		/// <summary>
		/// The getter honours the stored flag only when the cache role is UpdateFromServer, so
		/// setting true and reading back can still give false under other roles.
		/// CheckForReportingDatabaseUpdate reads it when deciding whether to consult the cache.
		/// </summary>
		public bool SkipManifestCacheCheck
		{
			get { return m_bSkipManifestCacheCheck && m_oCacheRole == CacheRoles.UpdateFromServer; }
			set { m_bSkipManifestCacheCheck = value; }
		}

		/// <summary>
		/// True when the local-machine registry key opens and holds an IsInstalled value with any
		/// content; a missing key or a missing value gives false.
		/// </summary>
		public bool IsBaseCampInstalled()
		{
			Microsoft.Win32.RegistryKey baseCampKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\FENMEROParadigm\\BaseCamp");
			return baseCampKey != null && baseCampKey.GetValue("IsInstalled") != null;
		}

		public string BaseCampDownloadRequestedFilename
		{
			get { return BASE_CAMP_DOWNLOAD_REQUESTED_FILENAME; }
		}

		public bool IsInternalUser
		{
			// Reads straight from the data access module without creating it, so the module must
			// already exist.
			get { return m_oDataAccessModule.IsInternalUser; }
		}

		public bool IsGlobalDataCacheValid(string filePath, int fileCount, string fileVersion)
		{
			// Same precondition as IsInternalUser; forwards the path, count and version to the
			// module's global cache check.
			return m_oDataAccessModule.GlobalDataCacheIsValid(filePath, fileCount, fileVersion);
		}

		/// <summary>
		/// Sets up application versioning while ApplicationVersioning is not yet initialized, then
		/// tells the data access module which web service versions to use. Local versioning comes
		/// from RootDirectory. The application and custom versions are then sent to the server, and
		/// its answer initializes server versioning. A failed server call or any exception is only
		/// logged.
		/// </summary>
		public void InitializeVersioning()
		{
			try
			{
				if (!ApplicationVersioning.Initialized)
				{
					ApplicationVersioning.InitializeLocalVersioning(RootDirectory);
					VersioningInitializationInput versioningInput = new VersioningInitializationInput();
					versioningInput.ApplicationVersion = ApplicationVersioning.ApplicationVersion.ToString();
					versioningInput.ApplicationCustomVersion = ApplicationVersioning.ApplicationCustomVersion.ToString();
					versioningInput.ForAutoloader = true;
					string sVersioningOutput;
					AutoloaderReturnCode returnCode = m_oDataAccessModule.InitializeVersioning(versioningInput.GetSerialization(), out sVersioningOutput);
					if (returnCode == AutoloaderReturnCode.Success)
					{
						VersioningInitializationOutput versioningOutput = new VersioningInitializationOutput();
						versioningOutput.LoadSerialization(sVersioningOutput);
						ApplicationVersioning.InitializeServerVersioning(versioningOutput);
						oLogUtil.PostMessage(ApplicationVersioning.GetAutoloaderLogMessage(), "AutoloaderLib.InitializeVersioning");
					}
					else
						oLogUtil.PostMessage("Failed to initialize versioning information: " + returnCode.ToString(), "AutoloaderLib.InitializeVersioning");
				}
				// Runs even when versioning was initialized earlier. A service missing from
				// ServerVersionMapping gets version 1: a mapping holding only AutoloaderServices
				// at 3 sets that service to 3 and SecureServices to 1.
				if (ApplicationVersioning.Initialized && ApplicationVersioning.Enabled)
				{
					int iServiceVersion;
					if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out iServiceVersion))
						iServiceVersion = 1;
					m_oDataAccessModule.SetWebServiceVersion("AutoloaderServices", iServiceVersion);
					if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("SecureServices", out iServiceVersion))
						iServiceVersion = 1;
					m_oDataAccessModule.SetWebServiceVersion("SecureServices", iServiceVersion);
				}
			}
			catch (Exception oError)
			{
				oLogUtil.PostMessage("Failed to initialize versioning information: " + oError.Message, "AutoloaderLib.InitializeVersioning");
			}
		}

		/// <summary>
		/// Collects at most one filtering-rule zip per accessible brand from the data cache, chosen
		/// by the version walk below. Rules sit under
		/// m_sDataCacheDirectory\CenterPoint\CentralizedProductFilterRuleVersions\&lt;brand&gt;\&lt;version&gt;,
		/// and folders whose names are not numbers are ignored. Any exception stops the scan, puts
		/// its full text in ErrorMessage and returns the rules collected so far.
		/// </summary>
		[Obsolete("This function should no longer be used because it does not validate the cache data.")]
		public List<ZipFileStruct> GetCentralizedFilteringRulesFromDataCache(out string ErrorMessage)
		{
			List<ZipFileStruct> alRules = new List<ZipFileStruct>();
			ErrorMessage = string.Empty;
			versionsLoaded = false;
			try
			{
				string sRuleVersionsPath = string.Format("{0}\\CenterPoint\\CentralizedProductFilterRuleVersions", m_sDataCacheDirectory);
				if (System.IO.Directory.Exists(sRuleVersionsPath))
				{
					foreach (string sBrandDirectory in System.IO.Directory.GetDirectories(sRuleVersionsPath))
					{
						System.IO.DirectoryInfo brandInfo = new System.IO.DirectoryInfo(sBrandDirectory);
						int iBrandID;
						if (int.TryParse(brandInfo.Name, out iBrandID))
						{
							if (HasAccessToBrand(iBrandID))
							{
								string sBrandPath = CombinePath(sRuleVersionsPath, iBrandID.ToString());
								// The highest numeric version folder wins; when no folder is
								// numeric, iLatestVersion stays 0 and the brand is skipped.
								int iLatestVersion = 0;
								foreach (string sVersionDirectory in System.IO.Directory.GetDirectories(sBrandPath))
								{
									System.IO.DirectoryInfo versionInfo = new System.IO.DirectoryInfo(sVersionDirectory);
									int iFolderVersion = 0;
									if (int.TryParse(versionInfo.Name, out iFolderVersion) && iFolderVersion > iLatestVersion)
										iLatestVersion = iFolderVersion;
								}
								if (iLatestVersion > 0)
								{
									int iCurrentVersion = GetCentralizedFilteringRuleVersionForBrand(iBrandID);
									string sBasePath = CombinePath("\\CentralizedProductFilterRuleVersions\\", iBrandID.ToString());
									// Walks down from the newest version to the installed one.
									// Example with latest 5 and installed 3: if version 5 holds a
									// .wlk lock file it is skipped and 4 is tried. A version with
									// no lock file and an existing first chunk ending ".zip.1"
									// becomes a candidate. If the installed version is newer than
									// the latest folder, the loop does not run.
									for (int iVersion = iLatestVersion; iVersion >= iCurrentVersion; iVersion--)
									{
										string sVersionPath = CombinePath(sBrandPath, iVersion.ToString());
										string sZipFileName = CentralizedFilterRuleFileName + iBrandID.ToString() + "_v" + iVersion.ToString() + ".zip";
										string sFirstChunk = CombinePath(sVersionPath, sZipFileName + ".1");
										if (System.IO.Directory.Exists(sVersionPath))
										{
											string[] lockFiles = System.IO.Directory.GetFiles(sVersionPath, "*.wlk");
											if (lockFiles.Length > 0)
												PostMessageToLogFile("Centralized filtering rule is available for brand ID " + iBrandID.ToString() + " but not will not be downloaded because a lock file exists.", "AutoloaderLib.GetCentralizedFilteringRulesFromDataCache");
											else if (System.IO.File.Exists(sFirstChunk))
											{
												ZipFileStruct rule = new ZipFileStruct();
												rule.FileName = sZipFileName;
												rule.BasePath = sBasePath;
												rule.Version = iVersion;
												rule.BrandID = iBrandID;
												rule.CurrentUserHasAccessToBrand = HasAccessToBrand(iBrandID);
												rule.AddVersionToBasePath = true;
												// GetFileChunkInfo fills the rule's chunk field and
												// its size from the chunked zip in this version
												// folder.
												GetFileChunkInfo(CombinePath(sVersionPath, sZipFileName), out rule.FileChunk, out int iFileSize);
												rule.FileSize = iFileSize;
												string sRulesXml = CombinePath(RootDirectory, rule.BasePath);
												sRulesXml = CombinePath(sRulesXml, rule.Version.ToString());
												sRulesXml = CombinePath(sRulesXml, CentralizedFilterRuleXMLFileName);
												// Reaching the installed version means no newer one
												// qualified. It is flagged SkipRuleUpdate and added
												// only when its rules XML is missing under
												// RootDirectory\<BasePath>\<version>. Any addition
												// ends the loop, so each brand yields at most one
												// rule.
												if (iVersion == iCurrentVersion)
													rule.SkipRuleUpdate = true;
												if (iVersion != iCurrentVersion || !System.IO.File.Exists(sRulesXml))
												{
													alRules.Add(rule);
													break;
												}
											}
										}
									}
								}
							}
							else
								PostMessageToLogFile("Skipping inaccessible brand " + iBrandID.ToString() + ".", "AutoloaderLib.GetCentralizedFilteringRulesFromDataCache");
						}
					}
				}
			}
			catch (Exception oError)
			{
				ErrorMessage = oError.ToString();
			}
			return alRules;
		}

		/// <summary>
		/// Strips leading backslashes from path2 because Path.Combine returns path2 alone when it
		/// is rooted; ("C:\cache", "\X\1") gives "C:\cache\X\1" rather than "\X\1".
		/// </summary>
		public static string CombinePath(string path1, string path2)
		{
			path2 = path2.TrimStart('\\');
			return System.IO.Path.Combine(path1, path2);
		}

		/// <summary>
		/// True when the local SQL CE database exists and either its password file is missing, or
		/// the server's password differs from the one in that file. The server's password is
		/// Base64-decoded and decrypted with the Rijndael provider under CENTERPOINT_PASSWORD_KEY
		/// before the comparison. No local database, or a server call that does not succeed, gives
		/// false.
		/// </summary>
		private bool CheckForCenterpointDBPasswordChanged()
		{
            // Don't do this from the remote service.
            if (RunningFromService)
                return false;

		    if (System.IO.File.Exists(RootDirectory + CENTERPOINT_DB_SQLCE))
		    {
                if (System.IO.File.Exists(RootDirectory + CENTERPOINT_DB_PASSWORD_FILE))
                {
                    string encryptedRemotePw = String.Empty;
                    string localPw = LocalDatabaseHelper.GetCenterpointLocalDBPasswordFromFile(RootDirectory + CENTERPOINT_DB_PASSWORD_FILE);
                    if (m_oDataAccessModule.GetCenterpointDBPassword(out encryptedRemotePw, SessionID) ==
                        AutoloaderReturnCode.Success)
                    {
                        var cipher = new Symmetric(Symmetric.Provider.Rijndael, true) { Key = new Data(CENTERPOINT_PASSWORD_KEY) };
                        Data encryptedData = new Data(Convert.FromBase64String(encryptedRemotePw));
                        Data decryptedCenterpointPassword = cipher.Decrypt(encryptedData);
                        if (decryptedCenterpointPassword.Text != localPw)
                            return true;
                    }
                }
                else
                    return true;
		    }

		    return false;
		}

		private bool CheckForCenterpointDBConversion()
		{
            // Don't do this from the remote service.
            if (RunningFromService)
                return false;

            // This function will determine if the user can do a CenterPoint DB Conversion
            // it will return true if the Centerpoint.mdb exists and the Centerpoint.sdf does NOT

		    if (!m_bAllowConversionOfCenterpointDatabase)
				return false;

			// Both files are looked up directly under RootDirectory.
			bool centerpoint_mdb_exists = System.IO.File.Exists(RootDirectory + CENTERPOINT_DB_ACCESS);
            bool centerpoint_sdf_exists = System.IO.File.Exists(RootDirectory + CENTERPOINT_DB_SQLCE);

            return centerpoint_mdb_exists && !centerpoint_sdf_exists;
		}

        /// <summary>
        /// Decides whether a newer reporting database must be fetched by comparing the local
        /// version with ReportingDBVersion. For a client it returns true whenever the server
        /// version is newer, and sets DownloadsAvailable when the cache cannot supply the file.
        /// Under the service it returns true only when the cache was checked, lacks the file, and
        /// either the role populates the full cache or a newer version exists. Cache validation
        /// messages go into cacheValidationErrors when that list is given.
        /// </summary>
        private bool CheckForReportingDatabaseUpdate(int ReportingDBVersion, ref int LocalReportingDBVersion, ref bool DownloadsAvailable,
            ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool bGotNewReportingDBUpdate = false;
            // The SQLite file name is used when ReportingDatabaseIsSQLite finds that format under
            // RootDirectory.
            var reportingFilePath = ReportingDatabaseIsSQLite(RootDirectory) ? REPORTING_SQLITE_DB : REPORTING_DB;
            List<string> validationErrorMsgs = new List<string>();
            LocalReportingDBVersion = GetCurrentReportingDBVersion();
            var hasNewReportingDB = LocalReportingDBVersion < ReportingDBVersion;
            // The cache is always consulted when populating the full cache. Otherwise it is
            // consulted only for a newer version, when the manifest cache check is not skipped,
            // and when this is the service, downloads are not yet known to be available, or the
            // role is cache-only. Example: local 12, server 14, a client, DownloadsAvailable
            // false, role UpdateFromServer; if the cache lacks version 14, DownloadsAvailable
            // becomes true and the method returns true.
            var attemptToGetNewReportingDB = 
                m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache ||
                (hasNewReportingDB &&
                    !SkipManifestCacheCheck &&
                    (RunningFromService || !DownloadsAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly));
            if (attemptToGetNewReportingDB)
            {
                // The cache path is "\Centerpoint" plus the reporting file name, checked at
                // ReportingDBVersion.
                if (CheckCacheForVersionedFile(@"\Centerpoint" + reportingFilePath, ReportingDBVersion.ToString(), ref validationErrorMsgs))
                {
                    if (RunningFromService)
                        oLogUtil.PostMessage("New " + reportingFilePath.Replace("\\", string.Empty) + " already in the cache; " +
                            "new version: " + ReportingDBVersion + ", old version: " + LocalReportingDBVersion, "AutoloaderLib.CheckForReportingDatabaseUpdate");
                }
                else
                {
                    //Check if running in the Remote Service.
                    //If not, then just download the FileRequiredStruct info.
                    if (!RunningFromService)
                    {
                        if (hasNewReportingDB)
                            DownloadsAvailable = true;
                    }
                    else if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache || (RunningFromService && hasNewReportingDB != false))
                        bGotNewReportingDBUpdate = true;
                    else if(m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                    {
                        if (hasNewReportingDB)
                        {
                            ErrorMessages += VER_SUITE_TERMINAL + ":pk" + ReportingDBVersion + "\n";
                            FailedSections = (AutoloaderSectionsThatCanFail)((int)FailedSections +
                                (int)AutoloaderSectionsThatCanFail.ReportingDatabase);
                        }
                    }
                }
                // Each message is recorded against the CacheValidation update record.
                if (cacheValidationErrors != null && validationErrorMsgs.Count > 0)
                {
                    foreach (var errMsg in validationErrorMsgs)
                    {
                        var updateRecord =
                            cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                        cacheValidationErrors.RecordUpdateError(updateRecord, errMsg);
                    }
                }
            }
            // For a client, a newer version always counts as an update, whether or not the cache
            // holds it.
            if (!RunningFromService && hasNewReportingDB)
            {
                oLogUtil.PostMessage("New " + reportingFilePath.Replace("\\", string.Empty) + " detected; new version: " + ReportingDBVersion +
                ", old version: " + LocalReportingDBVersion, "AutoloaderLib.CheckForReportingDatabaseUpdate");
                bGotNewReportingDBUpdate = true;
            }

            return bGotNewReportingDBUpdate;
        }

		private bool CheckCacheForDatabaseSupportManifest(DBStruct DbDatabase)
		{
            if (string.IsNullOrEmpty(DbDatabase.SupportManifestName))
                return true;
			bool cacheValidForSupportManifest = false;
			// The manifest sits beside the database: DBPath "A\B\db.mdb" and manifest name "m"
			// give "A\B\m".
			string sRemoteManifestName = DbDatabase.DBPath.Substring(0, DbDatabase.DBPath.LastIndexOf("\\")) + "\\" + DbDatabase.SupportManifestName;
			string sExpanded = string.Empty;
			if (GetServerZippedManifest(out sExpanded, sRemoteManifestName) && !string.IsNullOrEmpty(sExpanded))
			{
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(sExpanded);
				if (doc.DocumentElement != null)
				{
					XmlNodeList files = doc.DocumentElement.SelectNodes("file");
					if (files.Count > 0 && files.Item(0).Attributes.GetNamedItem("name") != null)
					{
						string sFile = files.Item(0).Attributes.GetNamedItem("name").Value;
						string sExtension = sFile.Substring(sFile.LastIndexOf("\\"));
						sExtension = sExtension.Substring(0, sExtension.LastIndexOf("."));
						string sPath = @"\Centerpoint\" + sFile.Remove(sFile.LastIndexOf("\\"));
                        List<string> cacheValidationErrors = new List<string>();
						cacheValidForSupportManifest = m_oDataAccessModule.IsCacheDataValid(sPath, sExtension, files.Count, DbDatabase.DBVersion, null, ref cacheValidationErrors, false) == AutoloaderCacheCode.NeedReadLock;
					}
				}
			}
			return cacheValidForSupportManifest;
		}

		/// <summary>
		/// True when the base database package and every table package with a non-empty GUID are
		/// cached at their versions; the table checks stop at the first miss. Messages from every
		/// check made are added to cacheValidationErrors when that list is given.
		/// </summary>
		private bool CheckCacheForDatabase(DBStruct DbDatabase, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
		{
		    List<string> validationErrorMsgs = new List<string>();
			bool cacheValidForBasePk = CheckCacheForVersionedFile(@"\Centerpoint\" + DbDatabase.DBPath, DbDatabase.DBVersion, ref validationErrorMsgs);
			if (cacheValidForBasePk)
			{
				foreach (DBTable oTable in DbDatabase.alTables)
				{
					if (oTable.GUID != Guid.Empty)
					{
						// A table package is named <TableName>_<GUID>.mdb inside the database
						// folder and is checked against the table's NewVersion.
						string sPK = @"\Centerpoint\" + DbDatabase.DBPath + @"\" + oTable.TableName + "_" + oTable.GUID.ToString() + ".mdb";
						cacheValidForBasePk &= CheckCacheForVersionedFile(sPK, oTable.NewVersion.ToString(), ref validationErrorMsgs);
					}
					if (!cacheValidForBasePk)
						break;
				}
			}
            if (cacheValidationErrors != null && validationErrorMsgs.Count > 0)
            {
                foreach (var errMsg in validationErrorMsgs)
                {
                    var updateRecord =
                        cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                    cacheValidationErrors.RecordUpdateError(updateRecord, errMsg);
                }
            }
			return cacheValidForBasePk;
		}
		
		/// <summary>
		/// Gets the chunk count for FileName at Version through GetTotalFileChunk; if that fails,
		/// the result is false. It then checks the folder FileName\Version for that many chunks
		/// named after the file's stem with ".zip." appended. Example: "\Centerpoint\X.db" at
		/// version "14" checks folder "\Centerpoint\X.db\14" with pattern "\X.zip.", where the stem
		/// keeps its leading backslash.
		/// </summary>
		private bool CheckCacheForVersionedFile(string FileName, string Version, ref List<string> cacheValidationErrors)
		{
			bool cacheValidForFileVersion = false;
			int iFileCount = 0;
		    string errMsg = null;
			if (GetTotalFileChunk(ref iFileCount, FileName, -1, Version))
			{
				string sPath = FileName + @"\" + Version.ToString();
				string sExtension = FileName.Substring(FileName.LastIndexOf("\\"));
				sExtension = sExtension.Substring(0, sExtension.LastIndexOf("."));
				sExtension += ".zip.";
				cacheValidForFileVersion = m_oDataAccessModule.IsCacheDataValid(sPath, sExtension, iFileCount, Version, null, ref cacheValidationErrors, false) == AutoloaderCacheCode.NeedReadLock;
			}
			return cacheValidForFileVersion;
		}

		/// <summary>
		/// Checks the cache for an incremental update's chunks. The folder is "\Centerpoint\", then
		/// the database name with its provider file extension and a backslash when DBName is set,
		/// then Internal or External, then the table name and a backslash when set, then the table
		/// GUID and the update version. The pattern is the version followed by ".zip.". Example: no
		/// database name, internal, table "T", version 7 gives
		/// "\Centerpoint\Internal\T\&lt;guid&gt;\7" with pattern "7.zip.".
		/// </summary>
		private bool CheckCacheForSqlToAccessIncrementalUpdate(DBStruct DbDatabase, DBTable DbTable, bool InternalUser, SqlToAccessIncrementalUpdate IncrementalUpdate, ref List<string> cacheValidationErrors)
		{
			// An update with no chunks is never counted as cached.
			if (IncrementalUpdate.ChunkCount <= 0)
				return false;

			string sPath = @"\Centerpoint\" +
									(string.IsNullOrEmpty(DbDatabase.DBName) ? string.Empty :
									DbDatabase.DBName + DBFactory.GetDbFileExtension(DBFactory.GetDataProviderType(DbDatabase.DBPath), true) + @"\") +
									(InternalUser ? "Internal" : "External") + @"\" +
									(string.IsNullOrEmpty(DbTable.TableName) ? string.Empty : DbTable.TableName + @"\") +
									DbTable.GUID.ToString() + @"\" + IncrementalUpdate.Version;
			string sExtension = IncrementalUpdate.Version + ".zip.";
			return m_oDataAccessModule.IsCacheDataValid(sPath, sExtension,
									IncrementalUpdate.ChunkCount, IncrementalUpdate.Version.ToString(), null, ref cacheValidationErrors, false) == AutoloaderCacheCode.NeedReadLock;
		}
    }
}
