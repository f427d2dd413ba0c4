using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Threading;
using System.Reflection;

namespace ZALDETIA.Autoloader
{
	/// <summary>
	/// This class performs the work necessary to use cached files.  It contains methods for creating and validating
	/// cached items on the local machine.  Typical data is the PK files.
	/// </summary>
	class AutoloaderCacheDataAccess : IAutoloaderCacheDataAccess
	{
		#region Variables/Properties
		private string m_sAutoLoaderCacheDirectory = string.Empty;
		/// <summary>
		/// This is the number of attempts for every retry loop, with 500 ms between attempts.
		/// </summary>
		private int m_iLoopCounter = 5;
		private bool m_bAllowLogging = true;
		private const string WRITE_LOCK_EXT = ".wlk";
		private const string READ_LOCK_EXT = ".rlk";
		private const string VERSION_FILE = "File.ver";
		private const string VERSION_FILE_VERSION = "v2:";

		/// <summary>
		/// The logging object for errors, warnings, and information
		/// </summary>
		private DataAccessLogUtility m_oLog;
		public DataAccessLogUtility Log
		{
			get
			{
				return m_oLog;
			}
			set
			{
				m_oLog = value;
			}
		}
		#endregion

		#region Public Methods

		public void Init(string AutoLoaderCacheDirectory)
		{
			m_sAutoLoaderCacheDirectory = AutoLoaderCacheDirectory;
		}

		/// <summary>
		/// This method validates the integrity of PK files stored in the cache.
		/// </summary>
		/// <param name="cachePath">Cache path of the item.</param>
		/// <param name="fileName">File expected in the cache path.</param>
		/// <param name="cacheValidationErrors"></param>
		/// <returns>AutoloaderCacheCode: For file found(MaybeWriter), file or folder missing(LocalWriter) and error(NoCacheOrError)</returns>
		public AutoloaderCacheCode IsCacheDataValid(string cachePath,
			string fileName,
			ref List<string> cacheValidationErrors)
		{
			return this.IsCacheDataValid(cachePath, fileName, ref cacheValidationErrors, true);
		}

		/// <summary>
		/// This method validates the integrity of PK files stored in the cache.
		/// </summary>
		/// <param name="cachePath">Cache path of the item.</param>
		/// <param name="fileName">File expected in the cache path.</param>
		/// <param name="cacheValidationErrors"></param>
		/// <param name="createFolderIfDoesNotExist">Whether to create the cache folder if it is missing</param>
		/// <returns>AutoloaderCacheCode: For file found(MaybeWriter), file or folder missing(LocalWriter) and error(NoCacheOrError)</returns>
		public AutoloaderCacheCode IsCacheDataValid(string cachePath,
			string fileName,
			ref List<string> cacheValidationErrors,
			bool createFolderIfDoesNotExist)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;

			string sTargetCachePath = cachePath;
			// Check for an attempted breakout of the cache.
			if (this.ValidateCachePath(ref sTargetCachePath))
			{                
				// Check to see if the cache exists for this item.
				returnCode = this.CacheDirectoryExists(sTargetCachePath, createFolderIfDoesNotExist);
				if (returnCode == AutoloaderCacheCode.LocalWriter)
				{
					// If the cache path does not already exist do not proceed any further.
					return returnCode;
				}
				else if (returnCode == AutoloaderCacheCode.NoCacheOrError)
				{
					if (cacheValidationErrors != null)
					{
						cacheValidationErrors.Add("The cache directory does not exist for " + cachePath);
					}
				}
				else
				{
					// The file counts as present only when a file name is given. An empty name
					// always yields LocalWriter.
					if(!string.IsNullOrEmpty(fileName) && File.Exists(sTargetCachePath + @"\" + fileName))
					{
						returnCode = AutoloaderCacheCode.MaybeWriter;
					}
					else
					{
						returnCode = AutoloaderCacheCode.LocalWriter;
					}
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method validates the integrity of PK files stored in the cache.
		/// </summary>
		/// <param name="CachePath">Cache path of the item.</param>
		/// <param name="FileFormat">File name pattern of the cached files.</param>
		/// <param name="FileCount">Number of orioginal files to be found in the cache for this particular item.
		/// If FileCount is zero or -1 the FileCount will not be validated, otherwise if it is 
		/// not the correct number it will return a false value</param>
		/// <param name="FileVersion">File version file for version number verification.</param>
		/// <param name="fileChunkSize">File size in Bytes.</param>
		/// <param name="cacheValidationErrors"></param>
		/// <param name="includeSubFolders">Whether to include subfolders during validation</param>
		/// <returns>AutoloaderCacheCode: For valid data or a write in progress(MaybeWriter), invalid data(LocalWriter) and error(NoCacheOrError)</returns>
		public AutoloaderCacheCode IsCacheDataValid(string CachePath,
			string FileFormat,
			int FileCount,
			string FileVersion,
			long? fileChunkSize,
			ref List<string> cacheValidationErrors,
			bool includeSubFolders)
		{
			return this.IsCacheDataValid(CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders, true);
		}

		/// <summary>
		/// This method validates the integrity of PK files stored in the cache.
		/// </summary>
		/// <param name="CachePath">Cache path of the item.</param>
		/// <param name="FileFormat">File name pattern of the cached files.</param>
		/// <param name="FileCount">Number of orioginal files to be found in the cache for this particular item.
		/// If FileCount is zero or -1 the FileCount will not be validated, otherwise if it is 
		/// not the correct number it will return a false value</param>
		/// <param name="FileVersion">File version file for version number verification.</param>
		/// <param name="fileChunkSize">File size in Bytes.</param>
		/// <param name="cacheValidationErrors"></param>
		/// <param name="includeSubFolders">Whether to include subfolders during validation</param>
		/// <param name="createFolderIfDoesNotExist">Whether to create the cache folder if it is missing</param>
		/// <returns>AutoloaderCacheCode: For valid data or a write in progress(MaybeWriter), invalid data(LocalWriter) and error(NoCacheOrError)</returns>
		public AutoloaderCacheCode IsCacheDataValid(string CachePath,
			string FileFormat,
			int FileCount,
			string FileVersion,
			long? fileChunkSize,
			ref List<string> cacheValidationErrors,
			bool includeSubFolders,
			bool createFolderIfDoesNotExist)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;

			string sTargetCachePath = CachePath;
			// Check for an attempted breakout of the cache.
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				// Check to see if the cache exists for this item.
				returnCode = this.CacheDirectoryExists(sTargetCachePath, createFolderIfDoesNotExist);
				if (returnCode == AutoloaderCacheCode.LocalWriter)
				{
					// If the cache path does not already exist do not proceed any further.
					return returnCode;
				}
				else if (returnCode == AutoloaderCacheCode.NoCacheOrError)
				{
					if (cacheValidationErrors != null)
					{
						cacheValidationErrors.Add("The cache directory does not exist for " + CachePath);
					}
					return returnCode;
				}

				DirectoryInfo diCache = new DirectoryInfo(sTargetCachePath);

				// Check to see if the version numbers match for the cache data.
				returnCode = this.ValidateVersionFile(diCache, FileVersion);
				if (returnCode == AutoloaderCacheCode.NoCacheOrError)
				{
					if (cacheValidationErrors != null)
					{
						cacheValidationErrors.Add("The File.ver file is missing or corrupt for " + diCache + @"\" + FileFormat);
					}
					return returnCode;
				}
				else if (returnCode == AutoloaderCacheCode.LocalWriter)
				{
					// Even though the version file is missing or not correct, it should be checked
					// for a write lock.  The write lock could have been created to rewrite the version file.
					if (this.WriteLockExists(sTargetCachePath))
					{
						return AutoloaderCacheCode.MaybeWriter;
					}
					else
					{
						if (cacheValidationErrors != null)
						{
							cacheValidationErrors.Add("The File.ver file is missing or corrupt for " + diCache + @"\" + FileFormat);
						}
						return returnCode;
					}
				}

				// Check the number of files in the cache.
				if (this.ValidateCacheFileCount(diCache, FileFormat, FileCount, ref cacheValidationErrors, includeSubFolders))
				{
					returnCode = AutoloaderCacheCode.MaybeWriter;

					// Check the total size of the cached file(s).
					if (fileChunkSize.HasValue && !this.ValidateCacheFileSize(diCache, FileFormat, fileChunkSize, ref cacheValidationErrors, includeSubFolders))
					{
						returnCode = AutoloaderCacheCode.LocalWriter;
					}
				}
				else
				{
					returnCode = AutoloaderCacheCode.LocalWriter;
				}

				// Check for write lock before returning any errors.  A misplaced write lock may prevent the files
				// from being validated during a write event.  If so, proceed as if the files are valid.
				if (returnCode == AutoloaderCacheCode.LocalWriter && this.WriteLockExists(sTargetCachePath))
				{
					returnCode = AutoloaderCacheCode.MaybeWriter;
				}
			}
			else
			{
				if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("The cache path does not exist. " + sTargetCachePath);
				}
			}
			return returnCode;
		}

		public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath,
			int FileCount,
			List<string> BrandNamesToSkip)
		{
			long? fileChunkSize = null;
			List<string> cacheValidationErrors = null;
			return this.IsUnzippedCacheDataValid(CachePath, FileCount, BrandNamesToSkip, fileChunkSize, ref cacheValidationErrors);
		}

		public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath,
			int FileCount,
			List<string> BrandNamesToSkip,
			long? fileChunkSize,
			ref List<string> cacheValidationErrors)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;

			string sTargetCachePath = CachePath;
			// Check for an attempted breakout of the cache.
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				// Check to see if the cache exists for this item.
				returnCode = this.CacheDirectoryExists(sTargetCachePath);
				if (returnCode == AutoloaderCacheCode.LocalWriter)
				{
					// If the cache path does not already exist do not proceed any further.
					return returnCode;
				}
				else if (returnCode == AutoloaderCacheCode.NoCacheOrError)
				{
					if (cacheValidationErrors != null)
					{
						cacheValidationErrors.Add("The cache directory does not exist for " + sTargetCachePath);
					}
					return returnCode;
				}

				DirectoryInfo diCache = new DirectoryInfo(sTargetCachePath);

				// Check the number of files in the cache.
				if (this.ValidateUnzippedCacheFileCount(diCache, FileCount, BrandNamesToSkip, ref cacheValidationErrors))
				{
					returnCode = AutoloaderCacheCode.MaybeWriter;

					// Check the total file chunk size(s)
					if (fileChunkSize.HasValue && !this.ValidateUnzippedCacheFileSize(diCache, BrandNamesToSkip, fileChunkSize, ref cacheValidationErrors))
					{
						returnCode = AutoloaderCacheCode.LocalWriter;
					}
				}
				else
				{
					returnCode = AutoloaderCacheCode.LocalWriter;
				}

				// Check for write lock before returning any errors.  A misplaced write lock may prevent the files
				// from being validated during a write event.  If so, proceed as if the files are valid.
				if (returnCode == AutoloaderCacheCode.LocalWriter && this.WriteLockExists(sTargetCachePath))
				{
					returnCode = AutoloaderCacheCode.MaybeWriter;
				}
			}
			else
			{
				if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("The cache path does not exist. " + sTargetCachePath);
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method is used to retrieve the number of original files currently located in the cache.
		/// </summary>
		/// <param name="FileCount"></param>
		/// <param name="CachePath"></param>
		/// <param name="FileFormat"></param>
		/// <returns></returns>
		public AutoloaderCacheCode GetFileCount(ref int FileCount,
			string CachePath,
			string FileFormat)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;

			string sTargetCachePath = CachePath;
			// Check for an attempted breakout of the cache.
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				DirectoryInfo diCache = new DirectoryInfo(sTargetCachePath);
				if (diCache.Exists)
				{
					FileCount = this.GetFileCount(diCache, FileFormat);
					returnCode = AutoloaderCacheCode.Success;
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method will create a read lock on the cache based upon PK file.  If there
		/// is a write lock on the system, it will not be allowed to create the read lock.
		/// </summary>
		/// <param name="ReadLock"></param>
		/// <param name="CachePath"></param>
		/// <param name="FileFormat"></param>
		/// <param name="FileCount">Number of orioginal files to be found in the cache for this particular item.
		/// If FileCount is zero or -1 the FileCount will not be validated, otherwise if it is 
		/// not the correct number it will return a false value</param>
		/// <param name="FileVersion">File version file for version number verification.</param>
		/// <param name="fileChunkSize">File size in Bytes.</param>
		/// <param name="cacheValidationErrors"></param>
		/// <param name="includeSubFolders">Whether to include subfolders during validation</param>
		/// <returns>AutoloaderCacheCode: For read lock was obtained(Success), read lock could not
		/// be obtained(MaybeWriter) and error(NoCacheOrError).</returns>
		public AutoloaderCacheCode GetReadLock(
			ref string ReadLock,
			string CachePath,
			string FileFormat,
			int FileCount,
			string FileVersion,
			long? fileChunkSize,
			ref List<string> cacheValidationErrors,
			bool includeSubFolders)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;

			string sTargetCachePath = CachePath;
			// Check for an attempted breakout of the cache.
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				Guid guidRead = Guid.NewGuid();
				returnCode = AutoloaderCacheCode.Unknown;
				while (returnCode == AutoloaderCacheCode.Unknown)
				{
					String sFileName = string.Empty;
					if (!Directory.Exists(sTargetCachePath))
					{
						returnCode = AutoloaderCacheCode.NoCacheOrError;
						this.PostMessage("Error: The cache directory is no longer available.", "GetReadLock");
						break;
					}
					// This is checked before any file is created, so a reader never adds a lock to
					// a folder that is already being written.
					if (this.WriteLockExists(sTargetCachePath))
					{
						returnCode = AutoloaderCacheCode.MaybeWriter;
						break;
					}

					sFileName = guidRead.ToString() + AutoloaderCacheDataAccess.READ_LOCK_EXT;
					string newSourceFile = sTargetCachePath + @"\" + sFileName;

					// Create the read lock file.
					FileInfo fiReadLock = new FileInfo(newSourceFile);
					if (this.ValidateVersionFile(fiReadLock.Directory, FileVersion) != AutoloaderCacheCode.Success)
					{
						returnCode = AutoloaderCacheCode.NoCacheOrError;
						this.PostMessage("Error: The version file is no longer valid.", "GetReadLock");
					}
					else if (!this.ValidateCacheFileCount(fiReadLock.Directory, FileFormat, FileCount, ref cacheValidationErrors, includeSubFolders))
					{
						returnCode = AutoloaderCacheCode.NoCacheOrError;
						this.PostMessage("Error: The cache files have been altered.", "GetReadLock");
					}
					else
					{
						if (fiReadLock.Exists)
						{
							fiReadLock.Delete();
						}

						// Check to see if the new lock was written properly
						if (this.CreateFile(fiReadLock.FullName, Environment.MachineName))
						{
							// Verify that write lock files were not added before this read lock
							if (!this.WriteLockExists(fiReadLock.DirectoryName))
							{
								ReadLock = fiReadLock.FullName;
								returnCode = AutoloaderCacheCode.Success;
							}
							else if (this.DeleteFile(fiReadLock))
							{
								returnCode = AutoloaderCacheCode.MaybeWriter;
							}
							else
							{
								returnCode = AutoloaderCacheCode.NoCacheOrError;
								this.PostMessage("Error: A write lock was created as the read lock was being created.", "GetReadLock");
							}
						}
						else
						{
							returnCode = AutoloaderCacheCode.MaybeWriter;
						}
					}
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method will create a write lock on the cache based upon PK file.  If there
		/// is a write or read lock on the system, it will not be allowed to create the write lock.
		/// </summary>
		/// <param name="WriteLock"></param>
		/// <param name="sCachePath"></param>
		/// <param name="DeleteOldFiles"></param>
		/// <param name="OldFilesFormat"></param>
		/// <returns>AutoloaderCacheCode: For write lock was obtained(Success), write lock could not
		/// be obtained(MaybeWriter) and error(NoCacheOrError).</returns>
		public AutoloaderCacheCode GetWriteLock(
			ref string WriteLock,
			string sCachePath,
			bool DeleteOldFiles,
			string OldFilesFormat)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;
			String sFileName = string.Empty;

			string sTargetCachePath = sCachePath;
			// Check for an attempted breakout of the cache.
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				Guid guidRead = Guid.NewGuid();
				int iLoop = m_iLoopCounter;
				returnCode = AutoloaderCacheCode.Unknown;
				while (returnCode == AutoloaderCacheCode.Unknown)
				{
					try
					{
						if (this.WriteLockExists(sTargetCachePath))
						{
							returnCode = AutoloaderCacheCode.MaybeWriter;
							break;
						}

						sFileName = guidRead.ToString() + AutoloaderCacheDataAccess.WRITE_LOCK_EXT;
						string newSourceFile = sTargetCachePath + @"\" + sFileName;

						// Now write the write file, which signals to any other agents that the local agent is writing
						// to the cache.
						if (this.CreateFile(newSourceFile, Environment.MachineName))
						{
							// Create the write lock file.
							FileInfo fiWriteLock = new FileInfo(newSourceFile);
							if (fiWriteLock.Exists)
							{
								int iNumberOfLocks = 0;
								// Verify that write lock files were not added before this write lock
								if (this.WriteLockExists(fiWriteLock.DirectoryName, ref iNumberOfLocks))
								{
									// MAGIC NUMBER(S) - Check for the presence of other write locks.
									// Actually do not use a magic number here.  It should be assumed 
									// that a large  number of other write locks would be bad.  The
									// possibility of another write lock is too high with Layer
									// Service.
									if (iNumberOfLocks > 1)
									{
										if (this.DeleteFile(fiWriteLock))
										{
											returnCode = AutoloaderCacheCode.MaybeWriter;
										}
										else
										{
											returnCode = AutoloaderCacheCode.NoCacheOrError;
											this.PostMessage("Error: Another write lock was created to the cache.", "GetWriteLock");
										}
									}
									else
									{
										// Remove any changes left over from a previous write operation
										if (DeleteOldFiles)
										{
											// Every top-level file except this agent's own lock is
											// deleted. That includes the version file and any read
											// locks, so the folder must be fully repopulated
											// afterwards.
											foreach (FileInfo fiFileToDelete in fiWriteLock.Directory.GetFiles())
											{
												if (fiFileToDelete.Name != fiWriteLock.Name)
												{
													this.DeleteFile(fiFileToDelete);
												}
											}
										}

										WriteLock = fiWriteLock.FullName;
										returnCode = AutoloaderCacheCode.Success;
									}
								}
								else
								{
									returnCode = AutoloaderCacheCode.NoCacheOrError;
									this.PostMessage("Error: The write lock was improperly removed..", "GetWriteLock");
								}
							}
						}
						else
						{
							if (this.WriteLockExists(newSourceFile))
							{
								returnCode = AutoloaderCacheCode.MaybeWriter;
							}
							else
							{
								returnCode = AutoloaderCacheCode.NoCacheOrError;
								this.PostMessage("Error: A write lock could not be created.", "GetWriteLock");
							}
						}
					}
					catch (Exception ex)
					{
						iLoop--;
						if (iLoop == 0)
						{
							returnCode = AutoloaderCacheCode.NoCacheOrError;
							this.PostMessage("Error: A write lock could not be created.", "GetWriteLock");
						}
						else
						{
							Thread.Sleep(500);
							this.PostMessage("Error obtaining write lock...trying again.", "GetWriteLock");
							this.PostMessage(ex);
						}
					}
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method will use the lock file name provided to close off the read or write operation
		/// </summary>
		/// <param name="LockFile"></param>
		/// <returns></returns>
		public bool RemoveLock(string LockFile)
		{
			bool bSuccess = false;
			if (LockFile.EndsWith(AutoloaderCacheDataAccess.WRITE_LOCK_EXT) ||
				LockFile.EndsWith(AutoloaderCacheDataAccess.READ_LOCK_EXT))
			{
				string lockPath = LockFile;
				if (this.ValidateCachePath(ref lockPath))
				{
					FileInfo fiReadLock = new FileInfo(lockPath);
					bSuccess = this.DeleteFile(fiReadLock);
				}
			}
			return bSuccess;
		}

		/// <summary>
		/// This method is used to retrieve the data file for the PK.
		/// </summary>
		/// <param name="pkManifest"></param>
		/// <param name="filePathName"></param>
		/// <returns></returns>
		public AutoloaderReturnCode GetPKManifest(out string pkManifest, string filePathName)
		{
			// Get the PK Manifest for the PK
			if (GetPKOrImageManifest(out pkManifest, filePathName))
			{
				return AutoloaderReturnCode.Success;
			}
			return AutoloaderReturnCode.PkManifestFileNotFound;
		}

		/// <summary>
		/// This method reads a manifest file from the cache.
		/// </summary>
		/// <param name="manifest"></param>
		/// <param name="filePathName"></param>
		/// <returns></returns>
		private bool GetPKOrImageManifest(out string manifest, string filePathName)
		{
			bool bSuccess = false;
			// The name is joined to the cache root with exactly one backslash, whether or not it
			// already starts with one.
			string filePath = m_sAutoLoaderCacheDirectory + (filePathName.StartsWith(@"\") ? filePathName : @"\" + filePathName);
			if (Directory.Exists(m_sAutoLoaderCacheDirectory) && this.IsInCacheDirectory(filePath) && File.Exists(filePath))
			{
				manifest = File.ReadAllText(filePath);
				bSuccess = true;
			}
			else
			{
				manifest = string.Empty;
				this.PostMessage("Error: File " + filePath + " does not exist in the cache.", "GetPKOrImageManifest");
			}
			return bSuccess;
		}

		/// <summary>
		/// This method is used to retrieve the data file for the Image.
		/// </summary>
		/// <param name="manualImageManifest"></param>
		/// <param name="filePathName"></param>
		/// <returns></returns>
		public AutoloaderReturnCode GetManualImageManifest(out string manualImageManifest, string filePathName)
		{
			// Get the manifest for the Manual Image file
			if (GetPKOrImageManifest(out manualImageManifest, filePathName))
			{
				return AutoloaderReturnCode.Success;
			}
			return AutoloaderReturnCode.PkManifestFileNotFound;
		}

		/// <summary>
		/// This methods uses the file structure to get the next available file chunk.
		/// </summary>
		/// <param name="FileChunk"></param>
		/// <param name="fileName"></param>
		/// <param name="iChunkSize"></param>
		/// <returns></returns>
		public bool GetFileChunkNZip(ref Byte[] FileChunk,
			String fileName,
			int iChunkSize)
		{
			bool bSuccess = false;
			string filePath = m_sAutoLoaderCacheDirectory + (fileName.StartsWith(@"\") ? fileName : @"\" + fileName);
			if (Directory.Exists(m_sAutoLoaderCacheDirectory) && this.IsInCacheDirectory(filePath) && File.Exists(filePath))
			{
				FileChunk = File.ReadAllBytes(filePath);
				// A chunk size of zero or less accepts a file of any length.
				if (iChunkSize > 0)
				{
					if (FileChunk.Length == iChunkSize)
					{
						bSuccess = true;
					}
					else
					{
						this.PostMessage("Error: File " + filePath + " is not the correct size.", "GetFileChunkNZip");
					}
				}
				else
				{
					bSuccess = true;
				}
			}
			else
			{
				this.PostMessage("Error: File " + filePath + " does not exist in the cache.", "GetFileChunkNZip");
			}
			return bSuccess;
		}

		/// <summary>
		/// This methods uses the file structure to get the next available file chunk.
		/// </summary>
		/// <param name="FileChunk"></param>
		/// <param name="sRelativePath"></param>
		/// <param name="index"></param>
		/// <param name="FileZipType"></param>
		/// <returns></returns>
		public bool GetFileChunkNCompress(ref Byte[] FileChunk,
			String sRelativePath,
			int index,
			int FileZipType)
		{
			bool bSuccess = false;
			if (Directory.Exists(m_sAutoLoaderCacheDirectory))
			{
				String sFile = string.Empty;
				string sSpliter = "|";
				// A "|" separates the relative folder from a path whose last segment gives the
				// file name. For example, "\a\b|x\y" with type 2 and index 3 reads
				// <cache>\a\b\y.gz.3.
				if (sRelativePath.Contains(sSpliter))
				{
					char[] charSeparators = new char[] { '|' };
					string[] sainPathPlusFileFor3Region = sRelativePath.Split(charSeparators);
					sRelativePath = sainPathPlusFileFor3Region[0];
					int iIndex = sainPathPlusFileFor3Region[1].LastIndexOf(@"\");
					if (iIndex >= 0)
						sFile = sainPathPlusFileFor3Region[1].Substring(iIndex);
					else
						sFile = @"\" + sainPathPlusFileFor3Region[1];
				}
				else
				{
					// Without "|", the file name is taken from the last backslash onward and is
					// appended to the full relative path.
					sFile = sRelativePath.Substring(sRelativePath.LastIndexOf(@"\"));
				}
				// Types 0, 1 and 2 add the extensions ".zip", ".cmp" and ".gz", each followed by
				// the chunk index. Any other type adds no suffix.
				switch (FileZipType)
				{
					case 0: { sFile += ".zip." + index; break; }
					case 1: { sFile += ".cmp." + index; break; }
					case 2: { sFile += ".gz." + index; break; }
				}
				String sFilePath = m_sAutoLoaderCacheDirectory + sRelativePath + sFile;
				if (this.IsInCacheDirectory(sFilePath) && File.Exists(sFilePath))
				{
					FileChunk = File.ReadAllBytes(sFilePath);
					bSuccess = true;
				}
				else
				{
					this.PostMessage("Error: File " + sFile + " does not exist in the cache.", "GetFileChunkNCompress");
				}
			}
			else
			{
				this.PostMessage("Error: Directory " + m_sAutoLoaderCacheDirectory + " does not exist in the cache.", "GetFileChunkNCompress");
			}
			return bSuccess;
		}

		public bool WriteFileToCache(string sRelativePath, Byte[] Data)
		{
			bool bSuccess = false;
			FileInfo file = null;
			string sTargetCachePath = sRelativePath;
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				file = new FileInfo(sTargetCachePath);
				if (!file.Directory.Exists)
				{
					file.Directory.Create();
				}
				bSuccess = this.CreateFile(file.FullName, Data);
			}
			return bSuccess;
		}

		public bool WriteFileToCache(string sRelativePath, string sFileData)
		{
			bool bSuccess = false;
			FileInfo file = null;
			string sTargetCachePath = sRelativePath;
			if (this.ValidateCachePath(ref sTargetCachePath))
			{
				file = new FileInfo(sTargetCachePath);
				if (!file.Directory.Exists)
				{
					file.Directory.Create();
				}
				bSuccess = this.CreateFile(file.FullName, sFileData);
			}
			return bSuccess;
		}

		/// <summary>
		/// This method is used to copy the file(s) used for updating from the cache to the destination folder.
		/// </summary>
		/// <param name="CachePath"></param>
		/// <param name="DestinationFolder"></param>
		/// <param name="FoldersToSkip"></param>
		/// <returns></returns>
		public bool CopyFilesFromCache(string CachePath,
			string DestinationFolder,
			List<string> FoldersToSkip)
		{
			bool bSuccess = true;
			// Copy from cache to destination folder
			string sPKCachePath = m_sAutoLoaderCacheDirectory + CachePath;
			if (!this.IsInCacheDirectory(sPKCachePath))
			{
				return false;
			}
			DirectoryInfo diCachePath = new DirectoryInfo(sPKCachePath);
			if (diCachePath.Exists)
			{
				try
				{
					// The copy only happens when no live write lock is present, so partly written
					// data is never copied out.
					if (!this.WriteLockExists(sPKCachePath))
					{
						bSuccess = this.CopyDirectory(sPKCachePath, DestinationFolder, FoldersToSkip);
					}
					else
					{
						bSuccess = false;
					}
				}
				catch
				{
					bSuccess = false;
				}
			}
			return bSuccess;
		}

		/// <summary>
		/// This method is used to copy the file(s) downloaded to the proper cache location.
		/// </summary>
		/// <param name="SourcePKFolder"></param>
		/// <param name="DestCachePath"></param>
		/// <param name="FoldersToSkip"></param>
		/// <returns></returns>
		public bool CopyFilesToCache(string SourcePKFolder,
			string DestCachePath,
			List<string> FoldersToSkip)
		{
			bool bSuccess = false;

			// Copy from source folder to cache
			string sDestCachePath = m_sAutoLoaderCacheDirectory + DestCachePath;
			if (!this.IsInCacheDirectory(sDestCachePath))
			{
				return false;
			}
			try
			{
				DirectoryInfo diDestCachePath = new DirectoryInfo(sDestCachePath);
				if (!diDestCachePath.Exists)
				{
					diDestCachePath.Create();
				}
				bSuccess = this.CopyDirectory(SourcePKFolder, sDestCachePath, FoldersToSkip);
			}
			catch
			{
				bSuccess = false;
			}
			return bSuccess;
		}

		/// <summary>
		/// This method is used to copy a folder structure recursively, preserving the structure.
		/// </summary>
		/// <param name="sourcePath"></param>
		/// <param name="destPath"></param>
		/// <param name="FoldersToSkip"></param>
		/// <returns></returns>
		private bool CopyDirectory(string sourcePath,
			string destPath,
			List<string> FoldersToSkip)
		{
			bool bSuccess = true;

			try
			{
				DirectoryInfo dir = new DirectoryInfo(sourcePath);
				// Prevent symbolic links from being copied, otherwise it will
				// create a recursive copy.
				if ((dir.Attributes & FileAttributes.ReparsePoint) == 0)  
				{
					if (!Directory.Exists(destPath))
					{
						Directory.CreateDirectory(destPath);
					}

					foreach (string file in Directory.GetFiles(sourcePath))
					{
						string dest = Path.Combine(destPath, Path.GetFileName(file));
						// Files already present at the destination are left untouched and are not
						// overwritten.
						if (!File.Exists(dest))
						{
							File.Copy(file, dest);
						}
					}

					foreach (string dir_folder in Directory.GetDirectories(sourcePath))
					{
						bool bSkipFolder = false;
						if (FoldersToSkip != null)
						{
							foreach (string sSkipFolder in FoldersToSkip)
							{
								// Skip entries are matched as suffixes of the full source folder
								// path. "old" therefore also skips a folder named "bold".
								if (dir_folder.EndsWith(sSkipFolder))
								{
									bSkipFolder = true;
									break;
								}
							}
						}
						if (!bSkipFolder)
						{
							string dest = Path.Combine(destPath, Path.GetFileName(dir_folder));
							bSuccess = this.CopyDirectory(dir_folder, dest, FoldersToSkip);
							// The first failure in a subfolder stops the copy. Files that were
							// already copied remain in place.
							if (!bSuccess)
							{
								break;
							}
						}
					}
				}
			}
			catch
			{
				bSuccess = false;
			}
			return bSuccess;
		}

		/// <summary>
		/// This verion file is to see if data was altered without knowledge of the methods used.
		/// </summary>
		/// <param name="VersionDirectory"></param>
		/// <param name="VersionData"></param>
		/// <returns></returns>
		public bool UpdateVersionFile(string VersionDirectory,
			string VersionData)
		{
			bool bSuccess = false;
			string sVersionDirectory = VersionDirectory;

			if (this.ValidateCachePath(ref sVersionDirectory))
			{
				// This writes "v2:" followed by the data, which is the format ValidateVersionFile
				// expects.
				bSuccess = CreateFile(sVersionDirectory + @"\" + AutoloaderCacheDataAccess.VERSION_FILE, 
					AutoloaderCacheDataAccess.VERSION_FILE_VERSION + VersionData);
			}
			return bSuccess;
		}

		/// <summary>
		/// This method is to clear any stale cache locks.
		/// </summary>
		/// <returns></returns>
		public bool ClearOldCacheLocks()
		{
			try
			{
				if (string.IsNullOrEmpty(m_sAutoLoaderCacheDirectory))
				{
					return true;
				}
				DirectoryInfo diCache = new DirectoryInfo(m_sAutoLoaderCacheDirectory);
				if (diCache.Exists)
				{
					string machineName = Environment.MachineName;
					// If the running assembly sits on the same drive root as the cache, the cache
					// is treated as local. Every lock there is then removed, whoever wrote it.
					// Otherwise only locks whose content is this machine's name are removed, so
					// locks held by other machines on a shared cache stay.
					bool isCacheOnLocalMachine = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
						.StartsWith(diCache.Root.ToString(),
						StringComparison.OrdinalIgnoreCase);
					// The pattern "*.?lk" matches both the ".wlk" and ".rlk" extensions, in all
					// subfolders.
					foreach (FileInfo file in diCache.GetFiles("*.?lk", SearchOption.AllDirectories))
					{
						if (isCacheOnLocalMachine)
						{
							file.Delete();
						}
						else if (machineName.Equals(ReadTextFile(file), StringComparison.OrdinalIgnoreCase))
						{
							file.Delete();
						}
					}
				}
			}
			catch (Exception ex)
			{
				this.PostMessage(ex);
				return false;
			}
			return true;
		}

		/// <summary>
		/// This method is used to copy a file chunk from Auto-Loader's cache to the desired directory.  
		/// The file chunk is assumed to exist already, otherwise the method will return false.
		/// This method validates the file size from Auto-Loader's cache.  The destination cannot be
		/// validated this way, because it may already exist.  In that case, the file should be
		/// replaced.
		/// </summary>
		/// <param name="cacheFile">File chunk location in Auto-Loader's cache.</param>
		/// <param name="destinationFilePath">File chunk destination location.</param>
		/// <param name="fileSize">File chunk size in bytes for validation.</param>
		/// <returns></returns>
		public bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, int fileSize)
		{
			bool bSuccess = false;
			if (string.IsNullOrEmpty(cacheFile) || string.IsNullOrEmpty(destinationFilePath))
			{
				this.PostMessage("Invalid Arguments", "CopyFileChunkFromCache");
				return false;
			}
			try
			{
				string sCacheFilePath = m_sAutoLoaderCacheDirectory + (cacheFile.StartsWith(@"\") ? cacheFile : @"\" + cacheFile);
				if (Directory.Exists(m_sAutoLoaderCacheDirectory))
				{
					if (this.IsInCacheDirectory(sCacheFilePath) && File.Exists(sCacheFilePath))
					{
						// A size of zero or less skips the size check. The destination is
						// overwritten if it already exists.
						if (fileSize > 0)
						{
							// Validate the file to be copied
							FileInfo sCacheFileInfo = new FileInfo(sCacheFilePath);
							// The length is cast to int, so this check only holds for files under
							// 2 GB.
							if (!fileSize.Equals((int)sCacheFileInfo.Length))
							{
								this.PostMessage("Error: File " + sCacheFilePath + " is not the correct size.", "CopyFileChunkFromCache");
								return false;
							}
						}
						// Copy the file chunk to the new location.
						File.Copy(sCacheFilePath, destinationFilePath, true);
						bSuccess = true;
					}
					else
					{
						this.PostMessage("Error: File " + sCacheFilePath + " does not exist in the cache.", "CopyFileChunkFromCache");
					}
				}
				else
				{
					this.PostMessage("Error: Directory " + m_sAutoLoaderCacheDirectory + " does not exist.", "CopyFileChunkFromCache");
				}
			}
			catch (Exception ex)
			{
				this.PostMessage(ex.ToString(), "CopyFileChunkFromCache");
			}
			return bSuccess;
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// This method checks for the combined GEOGRAPHICLIBRARYID/PKIDENTIFIER directory.
		/// If it does not exist, then it create the item in the cache to indicate that
		/// the agent is in write mode.
		/// </summary>
		/// <param name="sCachePath"></param>
		/// <returns></returns>
		private AutoloaderCacheCode CacheDirectoryExists(string sCachePath)
		{
			return this.CacheDirectoryExists(sCachePath, true);
		}

		/// <summary>
		/// This method checks for the combined GEOGRAPHICLIBRARYID/PKIDENTIFIER directory.
		/// If it does not exist, then it create the item in the cache to indicate that
		/// the agent is in write mode.
		/// </summary>
		/// <param name="sCachePath"></param>
		/// <param name="createFolderIfDoesNotExist"></param>
		/// <returns></returns>
		private AutoloaderCacheCode CacheDirectoryExists(
			string sCachePath,
			bool createFolderIfDoesNotExist)
		{
			int iLoop = m_iLoopCounter;
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.Unknown;
			while (returnCode == AutoloaderCacheCode.Unknown)
			{
				try
				{
					// By default, to all lower case.
					sCachePath = sCachePath.ToLower().Trim();

					// No not trim the leading "\\" as it is desired for creating a UNC style path
					// if the absolute path is specified.

					DirectoryInfo diCache = new DirectoryInfo(sCachePath);
					if (!diCache.Exists)
					{
						if (createFolderIfDoesNotExist)
						{
							diCache.Create();
						}

						// A folder that was missing reports LocalWriter whether or not it was
						// created just now. The caller becomes the one to fill it.
						returnCode = AutoloaderCacheCode.LocalWriter;
					}
					else
					{
						returnCode = AutoloaderCacheCode.Success;
					}
				}
				catch (Exception ex)
				{
					this.PostMessage("There was an error creating/validating the cache directory (" + sCachePath + ").", "CacheDirectoryExists");
					this.PostMessage(ex);
					// Verify there are enough loops to cause the application to become non-responsive
					iLoop--;
					if (iLoop == 0)
					{
						returnCode = AutoloaderCacheCode.NoCacheOrError;
					}
					else
					{
						Thread.Sleep(500);
					}
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method checks the path provided to see if it exists in the cache folder.
		/// </summary>
		/// <param name="CachePath"></param>
		/// <returns></returns>
		private bool ValidateCachePath(ref string CachePath)
		{
			bool bValidated = false;

			if (Directory.Exists(m_sAutoLoaderCacheDirectory))
			{
				// A single leading backslash marks a path relative to the cache root. A double
				// leading backslash is a UNC path and is left as it is. Other rooted paths are
				// also left unchanged, so only the IsInCacheDirectory check below keeps them
				// inside the cache.
				if(CachePath.StartsWith(@"\") && !CachePath.Remove(0, 1).StartsWith(@"\"))
				{
					CachePath = m_sAutoLoaderCacheDirectory + CachePath;
				}
				else if (!Path.IsPathRooted(CachePath))
				{
					// A relative path with no leading separator gets one added, so "a\b" becomes
					// <cache>\a\b.
					CachePath = m_sAutoLoaderCacheDirectory + @"\" + CachePath;
				}

				// Ensure the resolved cache path lies within the cache direcotry.
				if (this.IsInCacheDirectory(CachePath))
				{
					bValidated = true;
				}
				else
				{
					this.PostMessage("The cache path(" + CachePath + ") is not in the correct format.", "ValidateCachePath");
				}
			}
			return bValidated;
		}

		/// <summary>
		/// This method checks whether the fully resolved path lies within the cache folder.
		/// </summary>
		/// <param name="sPath"></param>
		/// <returns></returns>
		private bool IsInCacheDirectory(string sPath)
		{
			try
			{
				string sCacheRoot = Path.GetFullPath(m_sAutoLoaderCacheDirectory).TrimEnd('\\', '/');
				string sFullPath = Path.GetFullPath(sPath);
				// The separator is appended before the prefix test so that a sibling folder
				// sharing the same leading characters does not pass. With a cache of C:\cache, the
				// path C:\cache2\x is rejected and C:\cache\x is accepted. Both sides go through
				// GetFullPath, so ".." segments are resolved before the comparison.
				return sFullPath.Equals(sCacheRoot, StringComparison.OrdinalIgnoreCase) ||
					sFullPath.StartsWith(sCacheRoot + @"\", StringComparison.OrdinalIgnoreCase);
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// This method validates the item's cache length against the length of the
		/// files in the cache.
		/// </summary>
		/// <param name="diCachePath"></param>
		/// <param name="FileCount"></param>
		/// <param name="BrandNamesToSkip"></param>
		/// <param name="cacheValidationErrors"></param>
		/// <returns></returns>
		private bool ValidateUnzippedCacheFileCount(DirectoryInfo diCachePath,
			int FileCount,
			List<string> BrandNamesToSkip,
			ref List<string> cacheValidationErrors)
		{
			bool bValidated = false;

			// Check the file count.  File count of 0 obscures the file count.  Otherwise it must match.
			int iFileCount = this.GetFileCount(diCachePath, BrandNamesToSkip);
			// A positive FileCount must match exactly. Zero or a negative count only requires at
			// least one file to exist.
			if (FileCount > 0)
			{
				if (FileCount == iFileCount)
				{
					bValidated = true;
				}
				else if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("File count mismatch error for " + diCachePath);
				}
			}
			else
			{
				// No file count validation performed, however the assumption is that stating the count as -1 or 0
				// means there are some files, so validate against ZERO file count.
				if (iFileCount > 0)
				{
					bValidated = true;
				}
				else if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("File count mismatch error for " + diCachePath);
				}
			}
			return bValidated;
		}

		/// <summary>
		/// This method validates the item's cache length against the length of the
		/// files in the cache.
		/// </summary>
		/// <param name="cachePath"></param>
		/// <param name="brandNamesToSkip"></param>
		/// <param name="fileChunkSize"></param>
		/// <param name="cacheValidationErrors"></param>
		/// <returns></returns>
		private bool ValidateUnzippedCacheFileSize(DirectoryInfo cachePath,
			List<string> brandNamesToSkip,
			long? fileChunkSize,
			ref List<string> cacheValidationErrors)
		{
			bool valid = false;
			long totalFileSize = 0;
			totalFileSize = GetTotalFileSize(cachePath, brandNamesToSkip);

			// Check the total cached file size.  It must match.
			if (fileChunkSize.Value.Equals(totalFileSize))
			{
				valid = true;
			}
			else if (cacheValidationErrors != null)
			{
				cacheValidationErrors.Add("File chunk sizes do not match for " + cachePath);
			}
			return valid;
		}

		/// <summary>
		/// This method validates the item's cache length against the length of the
		/// files in the cache.
		/// </summary>
		/// <param name="diCachePath"></param>
		/// <param name="FileFormat"></param>
		/// <param name="FileCount"></param>
		/// <param name="cacheValidationErrors"></param>
		/// <param name="includeSubFolders"></param>
		/// <returns></returns>
		private bool ValidateCacheFileCount(DirectoryInfo diCachePath,
			string FileFormat,
			int FileCount,
			ref List<string> cacheValidationErrors,
			bool includeSubFolders)
		{
			bool bValidated = false;

			// Check the file count.  File count of 0 obscures the file count.  Otherwise it must match.
			FileInfo[] fileArray = this.GetFileArray(diCachePath, FileFormat, includeSubFolders);
			int iFileCount = fileArray.Length;
			if (FileCount > 0)
			{
				if (FileCount == iFileCount)
				{
					bValidated = true;
				}
				else if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("File count mismatch error for " + diCachePath + @"\" + FileFormat);
				}
			}
			else
			{
				// No file count validation performed, however the assumption is that stating the count as -1 or 0
				// means there are some files, so validate against ZERO file count.
				if (iFileCount > 0)
				{
					bValidated = true;
				}
				else if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("File count mismatch error for " + diCachePath + @"\" + FileFormat);
				}
			}
			return bValidated;
		}

		/// <summary>
		/// This method validates the item's cache length against the length of the
		/// files in the cache.
		/// </summary>
		/// <param name="diCachePath"></param>
		/// <param name="FileFormat"></param>
		/// <param name="fileChunkSize"></param>
		/// <param name="cacheValidationErrors"></param>
		/// <param name="includeSubFolders"></param>
		/// <returns></returns>
		private bool ValidateCacheFileSize(DirectoryInfo diCachePath,
			string FileFormat,
			long? fileChunkSize,
			ref List<string> cacheValidationErrors,
			bool includeSubFolders)
		{
			bool bValidated = false;

			FileInfo[] fileArray = this.GetFileArray(diCachePath, FileFormat, includeSubFolders);
			long iTotalLength = 0;
			foreach (FileInfo temp in fileArray)
			{
				iTotalLength += temp.Length;
			}

			// Check the total cached file size.  It must match.
			if (fileChunkSize.Value.Equals(iTotalLength))
			{
				bValidated = true;
			}
			else if (cacheValidationErrors != null)
			{
				cacheValidationErrors.Add("File chunk sizes do not match for " + diCachePath + @"\" + FileFormat);
			}
			return bValidated;
		}

		private string UpdateFileFormatForSearch(string FileFormat)
		{
			string fileFormat = "*";
			if (FileFormat != null && FileFormat.Length > 0)
			{
				// Separators and wildcards at both ends are trimmed, then the pattern is wrapped
				// in wildcards. For example, "\PK*" becomes "*PK*". A null or empty format becomes
				// "*", which matches every file.
				fileFormat = @"*" + FileFormat.TrimStart(new char[] { '\\', '*' }).TrimEnd(new char[] { '\\', '*' }) + @"*";
			}
			return fileFormat;
		}

		/// <summary>
		/// This method gets the number of files expected to be in the cache.
		/// </summary>
		/// <param name="diCache"></param>
		/// <param name="FoldersToSkip"></param>
		/// <returns></returns>
		private int GetFileCount(DirectoryInfo diCache,
			List<string> FoldersToSkip)
		{
			int iCount = 0;

			iCount = diCache.GetFiles("*", SearchOption.AllDirectories).Length;
			// Files under the skipped folders are subtracted from the recursive total. For
			// example, 10 files in all with 3 under a skipped folder gives 7. The skip names are
			// paths relative to the cache folder.
			if (FoldersToSkip != null)
			{
				// Check for any folders, which need to be skipped.
				foreach (string sFolderToSkip in FoldersToSkip)
				{
					DirectoryInfo di = new DirectoryInfo(diCache.FullName + @"\" + sFolderToSkip);
					if (di.Exists)
					{
						iCount -= di.GetFiles("*", SearchOption.AllDirectories).Length;
					}
				}
			}
			return iCount;
		}

		/// <summary>
		/// This method gets the total size of the files expected to be in the cache.
		/// </summary>
		/// <param name="diCache"></param>
		/// <param name="FoldersToSkip"></param>
		/// <returns></returns>
		private long GetTotalFileSize(DirectoryInfo diCache,
			List<string> FoldersToSkip)
		{
			long lSize = 0;
			FileInfo[] fiFiles = diCache.GetFiles("*", SearchOption.AllDirectories);

			foreach (FileInfo fiCachedFile in fiFiles)
			{
				lSize += fiCachedFile.Length;
			}

			// The total size is computed the same way: bytes under the skipped folders are
			// subtracted from the recursive total.
			if (FoldersToSkip != null)
			{
				// Check for any folders, which need to be skipped.
				foreach (string sFolderToSkip in FoldersToSkip)
				{
					DirectoryInfo di = new DirectoryInfo(diCache.FullName + @"\" + sFolderToSkip);
					if (di.Exists)
					{
						fiFiles = di.GetFiles("*", SearchOption.AllDirectories);
						foreach (FileInfo fiCachedFile in fiFiles)
						{
							lSize -= fiCachedFile.Length;
						}
					}
				}
			}
			return lSize;
		}

		/// <summary>
		/// This method gets the number of files expected to be in the cache.
		/// </summary>
		/// <param name="diCache"></param>
		/// <param name="FileFormat"></param>
		/// <returns></returns>
		private int GetFileCount(DirectoryInfo diCache,
			string FileFormat)
		{
			int iCount = 0;
			string sFileFormat = this.UpdateFileFormatForSearch(FileFormat);
			// Unlike GetFileArray, only the top level of the folder is counted.
			iCount = diCache.GetFiles(sFileFormat).Length;
			return iCount;
		}

		/// <summary>
		/// This method gets the files expected to be in the cache.
		/// </summary>
		/// <param name="diCache"></param>
		/// <param name="FileFormat"></param>
		/// <param name="includeSubFolders"></param>
		/// <returns></returns>
		private FileInfo[] GetFileArray(DirectoryInfo diCache,
			string FileFormat,
			bool includeSubFolders)
		{
			string sFileFormat = this.UpdateFileFormatForSearch(FileFormat);
			SearchOption intSearchOption = (includeSubFolders) ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly;
			FileInfo[] diFiles = diCache.GetFiles(sFileFormat, intSearchOption);
			return diFiles;
		}

		/// <summary>
		/// This method deletes a file.
		/// </summary>
		/// <param name="fiFileToDelete"></param>
		/// <returns></returns>
		private bool DeleteFile(FileInfo fiFileToDelete)
		{
			bool bSuccess = false;
			int iLoop = m_iLoopCounter;

			// Verify that the file was deleted, and do not proceed until
			// the file is deleted.  Not removing the file could 
			// corrupt the data.
			if (fiFileToDelete == null)
			{
				return false;
			}

			bool bStay = true;
			while (bStay)
			{
				try
				{
					// A file that is already gone counts as deleted. Only exceptions are retried.
					if (fiFileToDelete.Exists)
					{
						fiFileToDelete.Delete();
					}
					bStay = false;
					bSuccess = true;
					break;
				}
				catch (Exception ex)
				{
					iLoop--;
					if (iLoop == 0)
					{
						bStay = false;
						this.PostMessage("Could not delete file " + fiFileToDelete.Name + "...exiting.", "DeleteFile");
						this.PostMessage(ex);
					}
					else
					{
						Thread.Sleep(500);
						this.PostMessage("Could not delete file " + fiFileToDelete.Name + "...trying again.", "DeleteFile");
						this.PostMessage(ex);
					}
				}
			}
			return bSuccess;
		}

		/// <summary>
		/// This method validates the version number in the file.
		/// </summary>
		/// <param name="diPath"></param>
		/// <param name="FileVersion"></param>
		/// <returns></returns>
		private AutoloaderCacheCode ValidateVersionFile(DirectoryInfo diPath,
			string FileVersion)
		{
			AutoloaderCacheCode returnCode = AutoloaderCacheCode.NoCacheOrError;

			// A null, empty or "-1" version turns off version checking.
			if (FileVersion == null || FileVersion.Length == 0 || FileVersion == "-1")
			{
				return AutoloaderCacheCode.Success;
			}

			int iLoop = m_iLoopCounter;
			returnCode = AutoloaderCacheCode.Unknown;
			while (returnCode == AutoloaderCacheCode.Unknown)
			{
				try
				{
					// The version file must start with the "v2:" prefix and end with the expected
					// version. For example, "v2:1234" matches the version "1234". Because this is
					// a suffix test, it also matches the version "34".
					FileInfo verFile = new FileInfo(diPath.FullName + @"//" + AutoloaderCacheDataAccess.VERSION_FILE);
					if (verFile.Exists)
					{
						string verData = this.ReadTextFile(verFile);
						if (!String.IsNullOrEmpty(verData) &&
							verData.StartsWith(AutoloaderCacheDataAccess.VERSION_FILE_VERSION) &&
							verData.EndsWith(FileVersion))
						{
							returnCode = AutoloaderCacheCode.Success;
						}
						else
						{
							// A missing or mismatched version file returns LocalWriter, meaning
							// the data must be rewritten. NoCacheOrError is reserved for read
							// failures that remain after every retry.
							returnCode = AutoloaderCacheCode.LocalWriter;
						}
					}
					else
					{
						returnCode = AutoloaderCacheCode.LocalWriter;
					}
				}
				catch (Exception ex)
				{
					iLoop--;
					if (iLoop == 0)
					{
						returnCode = AutoloaderCacheCode.NoCacheOrError;
						this.PostMessage("Error reading version file...exiting.", "CheckVersionFile");
						this.PostMessage(ex);
					}
					else
					{
						Thread.Sleep(500);
						this.PostMessage("Error reading version file...trying again.", "CheckVersionFile");
						this.PostMessage(ex);
					}
				}
			}
			return returnCode;
		}

		/// <summary>
		/// This method determines if there is a write lock in the cache folder.
		/// </summary>
		/// <param name="CachePath"></param>
		/// <returns></returns>
		private bool WriteLockExists(string CachePath)
		{
			int iNumberOfLocks = 0;
			return this.WriteLockExists(CachePath, ref iNumberOfLocks);
		}

		/// <summary>
		/// This method determines if there is a write lock in the cache folder.
		/// </summary>
		/// <param name="CachePath"></param>
		/// <param name="NumberOfLocks"></param>
		/// <returns></returns>
		private bool WriteLockExists(string CachePath, ref int NumberOfLocks)
		{
			bool bExists = false;
			DirectoryInfo diCachePath = new DirectoryInfo(CachePath);
			// Only the top level of the folder is searched, so locks in subfolders do not count.
			FileInfo[] fiWriteFiles = diCachePath.GetFiles("*" + AutoloaderCacheDataAccess.WRITE_LOCK_EXT);
			NumberOfLocks = fiWriteFiles.Length;
			if (NumberOfLocks > 0)
			{
				// Write locks created more than a day ago are treated as abandoned and deleted, so
				// a crashed writer cannot block the folder forever. The count is then taken again
				// so that only the surviving locks are reported.
				DateTime dtc = DateTime.Now.AddDays(-1);
				foreach (FileInfo file in fiWriteFiles)
				{
					if (file.CreationTime <= dtc)
					{
						this.DeleteFile(file);
					}
				}

				NumberOfLocks = diCachePath.GetFiles("*" + AutoloaderCacheDataAccess.WRITE_LOCK_EXT).Length;
				if (NumberOfLocks > 0)
				{
					bExists = true;
				}
			}

			return bExists;
		}

		/// <summary>
		/// Copy a single file to the cache.
		/// </summary>
		/// <param name="FileName"></param>
		/// <param name="FileData"></param>
		/// <returns></returns>
		private bool CreateFile(string FileName, byte[] FileData)
		{
			return this.CreateFile(FileName, null, FileData);
		}

		/// <summary>
		/// Copy a single file to the cache.
		/// </summary>
		/// <param name="FileName"></param>
		/// <param name="sFileData"></param>
		/// <returns></returns>
		private bool CreateFile(string FileName, string sFileData)
		{
			return this.CreateFile(FileName, sFileData, null);
		}

		/// <summary>
		/// Copy a single file to the cache.
		/// </summary>
		/// <param name="FileName"></param>
		/// <param name="sFileData"></param>
		/// <param name="FileData"></param>
		/// <returns></returns>
		private bool CreateFile(string FileName, string sFileData, byte[] FileData)
		{
			FileInfo fi = new FileInfo(FileName);
			int iLoop = m_iLoopCounter;
			bool bComplete = false;
			bool bFinished = false;
			while (!bFinished)
			{
				try
				{
					// Bytes take priority over text. When both are null or empty, nothing is
					// written but the result is still true.
					if (FileData != null)
					{
						File.WriteAllBytes(fi.FullName, FileData);
					}
					else if (!string.IsNullOrEmpty(sFileData))
					{
						File.WriteAllText(fi.FullName, sFileData);
					}
					bComplete = true;
					bFinished = true;
				}
				catch (Exception ex)
				{
					iLoop--;
					if (iLoop == 0)
					{
						bFinished = true;
						this.PostMessage("ERROR: Could not create file " + fi.Name + "...exiting.", "CreateFile");
						this.PostMessage(ex);
					}
					else
					{
						Thread.Sleep(500);
						this.PostMessage("Could not create file " + fi.Name + "...trying again.", "CreateFile");
						this.PostMessage(ex);
					}
				}
			}
			return bComplete;
		}

		/// <summary>
		/// This method reads a text file to collect its data, if possible.
		/// </summary>
		/// <param name="TextFile"></param>
		/// <returns></returns>
		private String ReadTextFile(FileInfo TextFile)
		{
			string sData = string.Empty;
			using (StreamReader sr = TextFile.OpenText())
			{
				sData = sr.ReadToEnd();
			}
			return sData;
		}

		/// <summary>
		/// This method logs an exception.
		/// </summary>
		/// <param name="e"></param>
		private void PostMessage(Exception e)
		{
			this.PostMessage(e.Message, e.Source, e.StackTrace);
		}

		/// <summary>
		/// This method logs a message.
		/// </summary>
		/// <param name="Message"></param>
		private void PostMessage(String Message)
		{
			this.PostMessage(Message, String.Empty, String.Empty);
		}

		/// <summary>
		/// This method logs a message.
		/// </summary>
		/// <param name="Message"></param>
		/// <param name="Source"></param>
		private void PostMessage(String Message, String Source)
		{
			this.PostMessage(Message, Source, String.Empty);
		}

		/// <summary>
		/// This method logs a message.
		/// </summary>
		/// <param name="Message"></param>
		/// <param name="Source"></param>
		/// <param name="StackTrace"></param>
		private void PostMessage(String Message, String Source, String StackTrace)
		{
			//Some of the methods can't get access to the SOAP client for logging since it's on the 
			//Autoloader Agent but since this class currently only runs on the client, just wrap the 
			//posts in a try/catch
			try
			{
				if (m_oLog != null && m_bAllowLogging)
				{
					this.m_oLog.PostMessage(Message, Source, StackTrace);
				}
			}
			catch { }
		}

		#endregion
	}
}
