using System;
using System.Web;
using System.IO;
using System.IO.Compression;
using System.IO.IsolatedStorage;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Xml.XPath;
using Ionic.Zip;

using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.Autoloader
{
	/// <summary>
	/// This class provides all the logic for the autoloader which makes remote procedure calls to the
	/// update server and downloads the newest files from the Autoloader Service
	/// </summary>
	public partial class Autoloader
	{
		/// <summary>
		/// This function has the same logic as GetSqlToAccessFileChunkedNZipped, however it is called for 
		/// versions that are 353550 or greater that have the ChunkedNZippedCombined download type. For versions
		/// that are the ChunkedNZipped download type a different function needs to be called that calls into the
		/// oAutoloaderLib.GetSqlToAccessIncrementalUpdateChunkedNZipped function instead of the 
		/// oAutoloaderLib.GetSqlToAccessChunkedNZipped function as the data that is being provided to it is
		/// slightly different.
		/// </summary>
		/// <param name="ThreadHelper">Autoloader status thread helper</param>
		/// <param name="fileStream">Where to write the info to</param>
		/// <param name="IncrementalUpdate">The incremental update struct that contains the update ID</param>
		/// <param name="DatabaseName">The name of the database the file will be applied to</param>
		/// <param name="TableName">The table the file will be applied to</param>
		/// <param name="IsInternalUser">Whether the internal or external data is requested</param>
		/// <param name="FilterRecord">The GUID of a specific record in the table to be filtered on</param>
		/// <param name="Version">The version of the incremental update for this file</param>
		/// <param name="startTimer">A bool for if the timer is to be started or not</param>
		/// <param name="AllowDataCache">Whether to allow the data cache for the file being written</param>
		/// <returns>Returns what the success of the operation was as an autoloadercode</returns>
		private AutoloaderReturnCode GetSqlToAccessIncrementalUpdateChunkedNZipped(
			AutoloaderStatusThreadHelper ThreadHelper,
			ref FileStream fileStream,
			SqlToAccessIncrementalUpdate IncrementalUpdate,
			string DatabaseName,
			string TableName,
			bool IsInternalUser,
			Guid FilterRecord,
			int Version,
			bool startTimer, bool AllowDataCache)
		{
			int chunk = 1;
			int totalChunks = 0;
			AutoloaderReturnCode result = AutoloaderReturnCode.Success;
			bool success = true;
			string cachePath = string.Empty;
			string cacheFileName = string.Empty;
			bool writeToCache = false;
			bool readFromCache = false;
			bool useArchives = false;

			string FileName = DatabaseName + "." + TableName + " Filter: " + FilterRecord.ToString() +
							  " Version: " + IncrementalUpdate.Version.ToString();
			try
			{
				// With a ChunkCount of zero the loop never runs and the method returns Success
				// without writing anything.
				totalChunks = IncrementalUpdate.ChunkCount;

				//set up the progress form like normal
				RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, FileName);
				AutoloaderLib.AutoloaderStatus.InitializeProgressBar(totalChunks, 1, false, ThreadHelper);

				byte[] chunkData = null;
				if (AllowDataCache && oAutoloaderLib.DataCacheEnabled)
				{
					string sOldLockCode = string.Empty;
					string sLockCode = string.Empty;
					// The cache folder is keyed by database, internal/external, table, filter
					// record and version, so each version gets its own folder. For example,
					// version 7 with no table name gives \Centerpoint\Db.mdb\Internal\{guid}\7.
					cachePath = @"\Centerpoint\" + (string.IsNullOrEmpty(DatabaseName) ? string.Empty : DatabaseName + ".mdb\\")
						+ (IsInternalUser ? "Internal" : "External") + @"\"
						+ (string.IsNullOrEmpty(TableName) ? string.Empty : TableName + @"\")
						+ FilterRecord.ToString() + @"\"
						+ Version.ToString();
					// Chunk files are named by appending the chunk number, so version 7 chunk 3 is
					// stored as "7.zip.3".
					cacheFileName = Version.ToString() + ".zip.";

					List<string> alCacheFilePathWarnings = new List<string>();
					// A new lock code means this run fills the cache. An old lock code means a
					// complete cached copy can be read instead. If neither comes back, the
					// download goes without the cache.
					if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref sOldLockCode, ref sLockCode, cachePath, cacheFileName,
													totalChunks, IncrementalUpdate.Version.ToString(), null, ref alCacheFilePathWarnings, false))
					{
						if (!string.IsNullOrEmpty(sLockCode))
						{
							writeToCache = true;
							m_sCacheLock = sLockCode;
						}
						else if (!string.IsNullOrEmpty(sOldLockCode))
						{
							readFromCache = true;
							m_sCacheLock = sOldLockCode;
						}
					}
					if (alCacheFilePathWarnings.Count > 0)
					{
						oAutoloaderLib.LogCacheValidationErrors(alCacheFilePathWarnings, null, null, m_alCacheValidationErrors);
					}

				}

				DownloadSources downloadSource = DownloadSources.None;
				string chunkCachePath = string.Empty;
				// The loop ends either when every chunk is done or at the first failure. A failed
				// chunk is not retried.
				while (success && chunk <= totalChunks)
				{
					// Canceling returns straight away, but the finally block still closes the
					// stream and removes the lock.
					if (ThreadHelper.oThreadedUI.Canceled)
					{
						return AutoloaderReturnCode.Canceled;
					}

					// An empty path tells the library not to read from the cache, so only the
					// read-from-cache case sets a real path here.
					chunkCachePath = string.Empty;
					if (readFromCache)
					{
						chunkCachePath = Path.Combine(cachePath, (cacheFileName + chunk.ToString()));
					}

					if (startTimer)
					{
						m_oDownloadInfo.StartTimer();
					}
					// Because of &=, one failure keeps success false from then on.
					success &= oAutoloaderLib.GetSqlToAccessIncrementalUpdateChunkedNZipped(
						ref chunkData,
						IncrementalUpdate.UpdateID,
						chunk,
						chunkCachePath,
						ref useArchives,
						IncrementalUpdate.Base64, out downloadSource
					);

					if (success)
					{
						// Size is in KB with a fractional part. For example, 1536 bytes gives 1.5
						// KB for the rate and total statistics.
						double sizeInKB = chunkData.Length / 1024.0;
						if (startTimer)
						{
							m_oDownloadInfo.StopTimer(sizeInKB);
						}
						m_oDownloadInfo.AddToTotalFilesKB(useArchives, sizeInKB);
						if (writeToCache)
						{
							// The path is built again here because chunkCachePath is empty
							// whenever this run is not reading from the cache.
							chunkCachePath = Path.Combine(cachePath, (cacheFileName + chunk.ToString()));
							oAutoloaderLib.WriteFileToCache(chunkCachePath, chunkData);
						}
						if (fileStream != null)
						{
							fileStream.Write(chunkData, 0, chunkData.Length);
							// Flushing after each chunk puts the data written so far on disk even
							// if a later chunk fails.
							fileStream.Flush();
						}

						RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);
						if (startTimer)
						{
							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, (object)m_oDownloadInfo.PercentCompleted.ToString());
							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, (object)m_oDownloadInfo.EstTimeLeft);
							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetTransferRate, (object)m_oDownloadInfo.CurrentAvgTransferRate.ToString("f2"));
						}

						chunk++;
					}
					else
					{
						// Stops a timer that may have been started, recording zero KB for the
						// failed chunk.
						m_oDownloadInfo.StopTimer(0.0);
						oAutoloaderLib.PostMessageToLogFile("Failed getting chunk " + chunk.ToString() + " for file "
															+ FileName + ".[Download Source: " + downloadSource.ToString() + "]",
															"Autoloader.GetSqlToAccessFileChunkedNZipped", true);
						break;
					}
				}

				if (success)
				{
					oAutoloaderLib.PostMessageToLogFile("Updating SQL To Access incremental update " + IncrementalUpdate.UpdateID.ToString()
														+ " for Database Name: " + DatabaseName + " Table Name: " + TableName + " Filter Record: " + FilterRecord + ".[Download Source: " + downloadSource.ToString() + "]",
														"Autoloader.GetSqlToAccessIncrementalUpdateChunkedNZipped", false);
					// The version file is written only after every chunk is cached. A partial
					// cache therefore never gets marked with this version.
					if (writeToCache)
					{
						oAutoloaderLib.UpdateVersionFile(cachePath, IncrementalUpdate.Version.ToString());
					}
				}
			}
			catch (Exception ex)
			{
				oAutoloaderLib.PostMessageToLogFile("An exception has occurred when getting chunk " + chunk.ToString() + " for file "
													+ FileName + ": " + ex.Message, "Autoloader.GetSqlToAccessIncrementalUpdateChunkedNZipped", true);
				success = false;
			}
			finally
			{
				if (fileStream != null)
				{
					fileStream.Close();
				}
				// Clearing the field keeps the lock from being released twice. The cancel button
				// is enabled again only when a lock was actually held.
				if (m_sCacheLock != null && m_sCacheLock.Length > 0)
				{
					oAutoloaderLib.RemoveLock(m_sCacheLock);
					m_sCacheLock = string.Empty;
					RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
				}
			}

			// A failure or an exception is reported as SystemError. Otherwise result stays
			// Success.
			if (!success)
			{
				return AutoloaderReturnCode.SystemError;
			}
			else
			{
				return result;
			}
		}

		/// <summary>
		/// Downloads a full SQL-to-Access file in chunks. The chunk count comes from the server
		/// first. If that lookup fails, its return code is passed back unchanged and no download is
		/// attempted. The stream is closed and the cache lock released in every case.
		/// </summary>
		private AutoloaderReturnCode GetSqlToAccessFileChunkedNZipped(AutoloaderStatusThreadHelper ThreadHelper, ref FileStream fileStream,
			string DatabaseName, string TableName, bool IsInternalUser, Guid FilterRecord, string Version,
			bool startTimer, bool AllowDataCache, out DownloadSources DownloadSource)
		{
			DownloadSource = DownloadSources.None;
			int chunk = 1;
			int totalChunks = 0;
			// This starts as SystemError, so an exception thrown before the chunk count is
			// obtained still reports an error.
			AutoloaderReturnCode result = AutoloaderReturnCode.SystemError;
			bool success = true;
			string cachePath = string.Empty;
			string cacheFileName = string.Empty;
			bool writeToCache = false;
			bool readFromCache = false;
			bool useArchives = false;

			string FileName = DatabaseName + "." + TableName + " Filter: " + FilterRecord.ToString() + " Version: " + Version;
			try
			{
				// Get total file chunks
				bool isChunkedZippedFile;
				result = oAutoloaderLib.GetTotalFileChunkForSQLToAccess(ref totalChunks, DatabaseName, TableName, IsInternalUser, FilterRecord, Version,
					out isChunkedZippedFile);
				if (result == AutoloaderReturnCode.Success)
				{
					//set up the progress form like normal
					RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, FileName);
					AutoloaderLib.AutoloaderStatus.InitializeProgressBar(totalChunks, 1, false, ThreadHelper);

					byte[] chunkData = null;
					if (AllowDataCache && oAutoloaderLib.DataCacheEnabled)
					{
						string sOldLockCode = string.Empty;
						string sLockCode = string.Empty;
						// Unlike the incremental path, the folder here has no version segment. The
						// version is tracked through the version file instead.
						cachePath = @"\Centerpoint\" + (string.IsNullOrEmpty(DatabaseName) ? string.Empty : DatabaseName + ".mdb\\")
							+ (IsInternalUser ? "Internal" : "External") + @"\"
							+ (string.IsNullOrEmpty(TableName) ? string.Empty : TableName + @"\")
							+ FilterRecord.ToString();
						// The file name comes from the database and table, for example
						// "Db.Table.zip." followed by the chunk number. A null DatabaseName
						// becomes an empty string.
						cacheFileName = (DatabaseName ?? string.Empty)
							+ (string.IsNullOrEmpty(TableName) ? string.Empty : "." + TableName) + ".zip.";

						List<string> alCacheFilePathWarnings = new List<string>();
						if (oAutoloaderLib.GetCacheLock(ThreadHelper, ref sOldLockCode, ref sLockCode, cachePath, cacheFileName,
														totalChunks, Version, null, ref alCacheFilePathWarnings, false))
						{
							if (!string.IsNullOrEmpty(sLockCode))
							{
								writeToCache = true;
								m_sCacheLock = sLockCode;
							}
							else if (!string.IsNullOrEmpty(sOldLockCode))
							{
								readFromCache = true;
								m_sCacheLock = sOldLockCode;
							}
						}

						if (alCacheFilePathWarnings.Count > 0)
						{
							oAutoloaderLib.LogCacheValidationErrors(alCacheFilePathWarnings, null, null, m_alCacheValidationErrors);
						}
					}

					string chunkCachePath = string.Empty;
					while (success && chunk <= totalChunks)
					{
						if (ThreadHelper.oThreadedUI.Canceled)
						{
							return AutoloaderReturnCode.Canceled;
						}

						chunkCachePath = string.Empty;
						if (readFromCache)
						{
							chunkCachePath = Path.Combine(cachePath, (cacheFileName + chunk.ToString()));
						}

						if (startTimer)
						{
							m_oDownloadInfo.StartTimer();
						}
						// DownloadSource is overwritten by every chunk, so after the loop it holds
						// the source of the last chunk attempted.
						success &= oAutoloaderLib.GetSqlToAccessChunkedNZipped(
							ref chunkData,
							DatabaseName,
							TableName,
							FilterRecord,
							IsInternalUser,
							Version,
							chunk,
							chunkCachePath,
							ref useArchives,
							isChunkedZippedFile,
							out DownloadSource
						);

						if (success)
						{
							double sizeInKB = chunkData.Length / 1024.0;
							if (startTimer)
							{
								m_oDownloadInfo.StopTimer(sizeInKB);
							}
							m_oDownloadInfo.AddToTotalFilesKB(useArchives, sizeInKB);
							if (writeToCache)
							{
								chunkCachePath = Path.Combine(cachePath, (cacheFileName + chunk.ToString()));
								oAutoloaderLib.WriteFileToCache(chunkCachePath, chunkData);
							}
							if (fileStream != null)
							{
								fileStream.Write(chunkData, 0, chunkData.Length);
								fileStream.Flush();
							}

							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateProgressBar, null);
							if (startTimer)
							{
								RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetPercentCompleted, (object)m_oDownloadInfo.PercentCompleted.ToString());
								RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetEstTimeLeft, (object)m_oDownloadInfo.EstTimeLeft);
								RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetTransferRate, (object)m_oDownloadInfo.CurrentAvgTransferRate.ToString("f2"));
							}

							chunk++;
						}
						else
						{
							m_oDownloadInfo.StopTimer(0.0);
							oAutoloaderLib.PostMessageToLogFile("Failed getting chunk " + chunk.ToString() + " for file "
																+ FileName, "Autoloader.GetSqlToAccessFileChunkedNZipped", true);
							break;
						}
					}

					// With no version there is nothing to mark the cached copy with, so the
					// version file is skipped.
					if (success && writeToCache && !string.IsNullOrEmpty(Version))
					{
						oAutoloaderLib.UpdateVersionFile(cachePath, Version);
					}
				}
			}
			catch (Exception ex)
			{
				oAutoloaderLib.PostMessageToLogFile("An exception has occurred when getting chunk " + chunk.ToString() + " for file "
													+ FileName + ": " + ex.Message, "Autoloader.GetSqlToAccessFileChunkedNZipped", true);
				success = false;
			}
			finally
			{
				if (fileStream != null)
				{
					fileStream.Close();
				}
				if (m_sCacheLock != null && m_sCacheLock.Length > 0)
				{
					oAutoloaderLib.RemoveLock(m_sCacheLock);
					m_sCacheLock = string.Empty;
					RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDEnableCancelBtn, null);
				}
			}

			if (!success)
			{
				return AutoloaderReturnCode.SystemError;
			}
			else
			{
				return result;
			}
		}

		/// <summary>
		/// This is the main function for getting the autoloader application updates. For each file it
		/// first looks for a matching copy in the previous temp directories so that it is not downloaded again.
		/// Files without such a copy are downloaded, either compressed or one at a time depending on newWay.
		/// </summary>
		private bool GetApplicationFiles(AutoloaderStatusThreadHelper ThreadHelper, bool newWay)
		{
			bool result = false;
			bool allSucceeded = true;
			string destinationFilename = RootDirectory + @"\AutoloaderManifest.xml";

			bool chunkedNCompressed = false;
			// Both chunked download types use the compressed chunk path.
			if (alFiles.DownloadType == DownloadType.ChunkedNZipped)
			{
				chunkedNCompressed = true;
			}
			else if (alFiles.DownloadType == DownloadType.ChunkedNCompressed)
			{
				chunkedNCompressed = true;
			}

			foreach (FileStruct fileStruct in alFiles)
			{
				if (ThreadHelper.oThreadedUI.Canceled)
				{
					return false;
				}

				bool foundCopy = false;
				// First determine if this file exists in the Temp directory
				foreach (string previousTempDirectory in m_alPreviousTempDirectories)
				{
					// TrimStart keeps Path.Combine from treating a file name that starts with a
					// backslash as rooted, which would drop the previous directory.
					string TempFilePath = Path.Combine(previousTempDirectory, fileStruct.FileName.TrimStart('\\'));
					if (File.Exists(TempFilePath))
					{
						string HashValue = oAutoloaderLib.GenerateHashValue(TempFilePath);
						// A file is reused only when its hash equals the Version in the manifest
						// entry. Having the same name alone is not enough.
						if (fileStruct.Version.Equals(HashValue))
						{
							// We found a copy of the file we need
							oAutoloaderLib.PostMessageToLogFile("A copy of " + fileStruct.FileName + " already exists.",
									"GetApplicationFiles", false);
							// Copy the file
							FileInfo m_FileInfoTempFilePath = new FileInfo(TempDirectory + fileStruct.FileName);
							// Nested file names can point into subfolders that do not exist yet in
							// the new temp directory.
							if (!m_FileInfoTempFilePath.Directory.Exists)
							{
								System.IO.Directory.CreateDirectory(m_FileInfoTempFilePath.Directory.FullName);
							}
							File.Copy(TempFilePath, TempDirectory + fileStruct.FileName, true);
							// Update manifest
							oAutoloaderLib.UpdateFilesManifest(fileStruct.FileName, destinationFilename);
							RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
							foundCopy = true;
							break;
						}
					}
				}

				if (!foundCopy)
				{
					// The file was not already present, so we need to download a new copy
					RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDSetFileName, fileStruct.FileName);

					// Downloads go to the cache unless the role is update-from-cache-only, but
					// SCCM use forces caching in any case.
					bool writeToCache = oAutoloaderLib.CacheRole != CacheRoles.UpdateFromCacheOnly || oAutoloaderLib.UseSCCM;
					if (newWay)
					{
						result = GetSingleCompressedFile(ThreadHelper, fileStruct, fileStruct.BasePath, string.Empty, fileStruct.ZipType, chunkedNCompressed, writeToCache);
					}
					else
					{
						result = GetSingleFile(ThreadHelper, fileStruct.FileName, fileStruct.BasePath);
					}

					allSucceeded &= result;
					if (result == true)
					{
						oAutoloaderLib.UpdateFilesManifest(fileStruct.FileName, destinationFilename);
						RunDelegateOnThreadedUI(ThreadHelper.oThreadedUI, ThreadHelper.oDUpdateTotalProgressBar, null);
					}
					else
					{
						// break out of the foreach loop since we are not downloading the file properly
						oAutoloaderLib.PostMessageToLogFile("Failed to update file " + fileStruct.FileName,
														"Autoloader.GetApplicationFiles", true);
						break;
					}
				}
			}
			// Canceling returns false without logging anything.
			return allSucceeded;
		}
		/// <summary>
		/// This is the main function for the getting package filter updates.
		/// </summary>
		private bool GetPKFiles(AutoloaderStatusThreadHelper ThreadHelper, bool newWay, FileStructList PKFileList, BrandVersionList BrandVersions, BrandVersionList MissingBrands,
								AutoloaderServerSideUpdateRecord updateRecord, int PKVersionToGet, bool TryToGetPatchFiles)
		{
			bool success = false;
			if (newWay)
			{
				List<int> BrandsToGetPatchesBy = null;
				List<int> BrandsToGetRegularUpdatesBy = new List<int>();
				//There is a try to get the patch files option in this function as this is called a few times. We don't want to try to get patch 
				//files every time this function is called as you can imagine this can be a bit time intensive. It seemed to make sense to control the patch 
				//functionality this way.


				if (oAutoloaderLib.UsePKPatchFiles && TryToGetPatchFiles)
                {
					// First get the the needed package filter files
					oAutoloaderLib.GetChunkedNZippedManualPKFiles(ThreadHelper, TempDirectory, false, BrandVersions, GetMissingBrandIDs(MissingBrands),
						updateRecord, true, null, ref BrandsToGetRegularUpdatesBy, ConfiguratorPath, ref m_sCacheLock,
						m_alCacheValidationErrors, m_oALThreadHelper, IsSilentMode, m_alPreviousTempDirectories,
						m_oDownloadInfo, m_oAutoloaderPerformanceDataContainer, m_bRunFromBaseCamp);
					// Now get the PK files
					success = oAutoloaderLib.GetChunkedNZippedPKFiles(ThreadHelper, TempDirectory, false, PKFileList,
						BrandVersions, GetMissingBrandIDs(MissingBrands), updateRecord, true, null, BrandsToGetRegularUpdatesBy, true, ConfiguratorPath, ref m_sCacheLock,
						m_alCacheValidationErrors, m_oALThreadHelper, IsSilentMode, m_alPreviousTempDirectories,
						m_oDownloadInfo, m_oAutoloaderPerformanceDataContainer, m_bRunFromBaseCamp);
					// Patching needs the files unpacked locally, so it happens only when running
					// outside the service.
					if (success && !RunningFromService)
					{
						// If this is a new brand and we opted to go with a full file update to start, need to unzip that file before we try and get a patch file.
						success &= UnzipPKFiles(ThreadHelper, PKFileList, BrandVersions, MissingBrands, true, null,
							PKVersionToGet, BrandsToGetRegularUpdatesBy);
						if (success)
						{
							// Holds the brands that ApplyPKBinaryPatchFiles reports, and the
							// regular pass below gets them through BrandsToGetPatchesBy.
							BrandsToGetPatchesBy = ApplyPKBinaryPatchFiles(ThreadHelper, BrandVersions, MissingBrands, PKVersionToGet);
						}
					}
					else if (success && RunningFromService)
					{
						// The service only records which brands qualify: those at the requested
						// version that have at least one patch file.
						BrandsToGetPatchesBy = new List<int>();
						// If we're running from the service, all we need to do is figure out
						// which brands will be trying to get patch files. When running from the gui,
						// this will get determined as we're processing the patching.
						List<BrandVersion> BrandVersionsToUse = oAutoloaderLib.GetAccessibleBrandVersions(BrandVersions, (MissingBrands != null),
																										  BrandVersionList.GetBrandIDs(MissingBrands));
						foreach (BrandVersion m_BrandVersion in BrandVersionsToUse)
						{
							if (m_BrandVersion.BrandPKVersion == PKVersionToGet && m_BrandVersion.PkPatchFiles != null &&
								m_BrandVersion.PkPatchFiles.Count > 0)
							{
								BrandsToGetPatchesBy.Add(m_BrandVersion.BrandID);
							}
						}
					}

				}

				// The list is rebuilt by the regular pass, so brands collected during the patch
				// pass do not carry over.
				BrandsToGetRegularUpdatesBy.Clear();
				oAutoloaderLib.GetChunkedNZippedManualPKFiles(ThreadHelper, TempDirectory, false, BrandVersions, GetMissingBrandIDs(MissingBrands),
					updateRecord, false, BrandsToGetPatchesBy, ref BrandsToGetRegularUpdatesBy, ConfiguratorPath, ref m_sCacheLock,
					m_alCacheValidationErrors, m_oALThreadHelper, IsSilentMode, m_alPreviousTempDirectories,
					m_oDownloadInfo, m_oAutoloaderPerformanceDataContainer, m_bRunFromBaseCamp);
				// This overwrites the result of the patch pass, so the value returned reflects
				// only the regular pass.
				success = oAutoloaderLib.GetChunkedNZippedPKFiles(ThreadHelper, TempDirectory, false, PKFileList, BrandVersions, GetMissingBrandIDs(MissingBrands),
										updateRecord, false, BrandsToGetPatchesBy, BrandsToGetRegularUpdatesBy, true, ConfiguratorPath, ref m_sCacheLock,
										m_alCacheValidationErrors, m_oALThreadHelper, IsSilentMode, m_alPreviousTempDirectories,
										m_oDownloadInfo, m_oAutoloaderPerformanceDataContainer, m_bRunFromBaseCamp);
				if (success && !RunningFromService)
				{
					success &= UnzipPKFiles(ThreadHelper, PKFileList, BrandVersions, MissingBrands, false, BrandsToGetPatchesBy,
						PKVersionToGet, BrandsToGetRegularUpdatesBy);
				}
			}
			else
			{
				success = oAutoloaderLib.GetChunkedPKFiles(ThreadHelper, PKFileList);
			}
			return success;
		}
	}
}
