/*
 * Cache and PK-manifest handling for the autoloader, centred on the folder in RootDirectory. It
 * checks free disk space on the drive that holds RootDirectory and reads or deletes the manifest
 * XML files kept there. Cache queries, deletions and server lookups go to m_oDataAccessModule,
 * which most methods create through InitDataAccessModule the first time they need it.
 * ProcessBrandManifests parses each brand's manifest text into a shared FileStructList and into
 * per-brand lists. SavePKManifest writes a list to PKManifest.xml with every entry "open".
 * GetChunkedPKFiles downloads each entry in chunks through GetFileChunked, then calls
 * UpdatePKManifest to mark that entry "closed". Most failures are logged through
 * PostMessageToLogFile and turned into a false result rather than thrown.
 */
#region "Using"

using System;
using System.IO;
using System.Text;

using System.Xml;
using System.Collections.Generic;
using System.Linq;
using ADODB;
using System.Data.SqlServerCe;
using Ionic.Zip;
using System.Xml.Linq;
using SQLNET = System.Data.SQLite;
using System.Collections;

using System.Data.SqlClient;
using System.Data.OleDb;
using ZALDETIA.AutoloaderLib.Resources;
using ZALDETIA.AutoloaderLib.Shared;

using LogicalDisk = ZALDETIA.AutoloaderLib.Shared.LogicalDisk;
using EnumExtensions = ZALDETIA.AutoloaderLib.Shared.EnumExtensions;

#endregion

namespace ZALDETIA.AutoloaderLib
{
	public partial class AutoloaderLib
	{

		#region "Methods"

		#region "Public Methods"

		/// <summary>
		/// Returns false only when the free-space text for the drive of RootDirectory parses to a
		/// number that is too small. Every case it cannot read counts as enough space: a name
		/// containing "98", no disk entry, "Not Available", empty text, or a parse failure. On
		/// false, result is used as a format template, and its {0}, {1} and {2} receive the
		/// minimum, the drive and the parsed megabytes.
		/// </summary>
		public bool IsEnoughDiskSpace(clsMachineInfo machineInfo, ref string result)
		{
			bool retVal = false;

			// if Win98 or if there is no disk info for the processing drive, then just assume we are fine since we have no way to determine if we're really out of disk space
			if (machineInfo.OSName.IndexOf("98") > 0 || !machineInfo.LogicalDisks.Exists(d => d.LogicalDiskName == RootDirectory.Substring(0, 2)))
			{
				return true;
			}

			// The drive is the first two characters of RootDirectory, so "C:\Centerpoint" gives
			// "C:". The entry in LogicalDisks must be named in the same form to match.
			var processingDrive = RootDirectory.Substring(0, 2);
			int diskSpace = 0;
			for (int disk = 0; disk <= machineInfo.LogicalDisks.Count - 1; disk++)
			{
				LogicalDisk currentDisk = machineInfo.LogicalDisks[disk];
				if (currentDisk.LogicalDiskName == processingDrive)
				{
					// An empty free-space value or "Not Available" is treated as enough space.
					if (!string.IsNullOrEmpty(currentDisk.LogicalDiskFreeSpace) && currentDisk.LogicalDiskFreeSpace != "Not Available")
					{
						string spaceTmp = "";

						// remove the 'MB' characters
						if (currentDisk.LogicalDiskFreeSpace.IndexOf("MB") > 0)
						{
							int index = currentDisk.LogicalDiskFreeSpace.IndexOf("MB");
							spaceTmp = currentDisk.LogicalDiskFreeSpace.Remove(index, 2);

							if (spaceTmp != null && spaceTmp.Length > 0)
							{
								// delete the first comma
								int commaComma = 0;
								// Only the first comma is removed. "12,345 MB" becomes "12345",
								// which Convert accepts. "1,234,567 MB" keeps a comma, makes
								// Convert throw, and is then treated as enough space by the catch.
								if (spaceTmp.IndexOf(",") > 0)
								{
									commaComma = spaceTmp.IndexOf(",");
									spaceTmp = spaceTmp.Remove(commaComma, 1);
								}									

								try
								{
									diskSpace = Convert.ToInt32(spaceTmp.Trim());
									// The megabyte count is divided by KILO_BITS and rounded to
									// one decimal place. It passes only when the result is
									// strictly greater than MIN_DISK_SPACE, so a value exactly
									// equal to the minimum fails.
									if ((float)(Math.Round((decimal)(diskSpace / KILO_BITS), 1)) > MIN_DISK_SPACE)
									{
										retVal = true;
									}
								}
								catch
								{
									// assume the user has enough disk space
									retVal = true;
								}

							}
							else
							{
								// assume the user has enough disk space
								retVal = true;
							}

						}
					}
					else
					{
						// assume the user has enough disk space
						retVal = true;
					}
					// Only the first disk whose name matches the processing drive is checked.
					break; // break from the loop since we're done
				}
			}


			// diskSpace still holds the parsed megabytes here, or 0 if nothing was parsed. The
			// same number goes into both the log text and the formatted result.
			if (retVal == false)
			{
				// there was not enough room, so report the error
				var warningMessage = "WARNING: To safely get an update, your machine should have at least " + MIN_DISK_SPACE_STR + " of disk space available on the " +
														 processingDrive + " drive.  ";
				warningMessage = warningMessage + "You currenly have " + diskSpace.ToString() + " MB available.";

				PostMessageToLogFile(warningMessage, "AutoloaderLib.IsEnoughDiskSpace", true);
				result = string.Format(result, MIN_DISK_SPACE_STR, processingDrive, diskSpace.ToString());
			}
			else
			{
				PostMessageToLogFile("The machine has more than " + MIN_DISK_SPACE_STR + " of disk space in " + processingDrive + " drive to run autoloader.", "AutoloaderLib.IsEnoughDiskSpace", false);
			}

			return retVal;
		}

		/// <summary>
		/// Reads AutoloaderManifest.xml in RootDirectory and selects the child of the root element
		/// named by nodeType.GetNodeName(). Returns true only when that node's status attribute
		/// equals "open", ignoring case. A missing file, node or attribute gives false. A load or
		/// XPath error is logged and also gives false.
		/// </summary>
		public bool CheckManifestNode(NodeTypes nodeType)
		{
			bool retVal = false;

			try
			{
				string manifestFile = Path.Combine(RootDirectory, "AutoloaderManifest.xml");
				if (new FileInfo(manifestFile).Exists)
				{
					var xmlDoc = new XmlDocument();
					xmlDoc.Load(manifestFile);

					if (xmlDoc.DocumentElement != null)
					{
						{
							// SelectSingleNode is relative to the document element, so the name is
							// matched below the root and not against the root itself.
							var node = xmlDoc.DocumentElement.SelectSingleNode(nodeType.GetNodeName());
							if (node != null)
							{
								var statusNode = node.Attributes["status"];
								if (statusNode != null && !string.IsNullOrEmpty(statusNode.Value))
								{
									retVal = statusNode.Value.Equals("open", StringComparison.InvariantCultureIgnoreCase);
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				PostMessageToLogFile("Error occurred trying to check the manifest node: " + ex.Message, "Autoloader.CheckManifestNode", true);
			}

			return retVal;
		}

		/// <summary>
		/// Removes the manifest files from RootDirectory. The configurator and PK manifests are
		/// each wrapped in a try, so an error there is logged as non-critical and the method goes
		/// on. Deleting AutoloaderManifest.xml, and AutoloaderStatus.xml when bDeleteAlStatus is
		/// set, has no try, so an exception from those calls reaches the caller.
		/// </summary>
		public void DeleteManifests(bool bDeleteAlStatus)
		{
			FileInfo fileInfo;

			// delete autoloader manifest file
			fileInfo = new FileInfo(RootDirectory + "\\AutoloaderManifest.xml");
			if (fileInfo.Exists)
			{
				fileInfo.Delete();
			}

			fileInfo = new FileInfo(RootDirectory + "\\ConfiguratorManifest.xml");
			if (fileInfo.Exists)
			{
				try
				{
					fileInfo.Delete();
				}
				catch (Exception ex)
				{
					PostMessageToLogFile($"Ignoring non-critical issue deleting {fileInfo.Name}: {ex.Message}", nameof(AutoloaderLib) + "." + nameof(DeleteManifests), false);
				}
			}


			fileInfo = new FileInfo(RootDirectory + "\\PKManifest.xml");
			if (fileInfo.Exists)
			{
				try
				{
					fileInfo.Delete();
				}
				catch (Exception ex)
				{
						PostMessageToLogFile($"Ignoring non-critical issue deleting {fileInfo.Name}: {ex.Message}", nameof(AutoloaderLib) + "." + nameof(DeleteManifests), false);
				}
			}

			if (bDeleteAlStatus)
			{
				fileInfo = new FileInfo(RootDirectory + "\\AutoloaderStatus.xml");
				if (fileInfo.Exists)
				{
					fileInfo.Delete();
				}
			}

			fileInfo = null;
			return;
		}

		/// <summary>
		/// Creates the data access module on first use, then hands the session times and IDs to it.
		/// A bad MachineID string makes the Guid constructor throw. That error is caught and logged
		/// like any failure in the write.
		/// </summary>
		public void WriteCacheManagerSessionData(DateTime startTime, DateTime endTime, Guid userID)
		{
			if (m_oDataAccessModule == null)
			{
				InitDataAccessModule();
			}

			try
			{
				m_oDataAccessModule.WriteCacheManagerSessionData(startTime, endTime, userID, new Guid(MachineID), DataCacheDirectory, UpdateServer, SessionID);
			}
			catch (Exception ex)
			{
				PostMessageToLogFile(ex.ToString(), "AutoloaderLib.WriteCacheManagerSessionData", true);
			}

		}

		/// <summary>
		/// Unlike the methods around it, this does not create m_oDataAccessModule, so it must
		/// already be initialised. Returns true only when the file count call succeeds and reports
		/// zero files. A failed count is reported as not empty.
		/// </summary>
		public bool CheckIfCacheFolderEmpty(string directoryPath)
		{
			int intFileCount = 0;
			bool bRetVal = false;

			if (m_oDataAccessModule.GetFileCount(ref intFileCount, directoryPath, string.Empty) == AutoloaderCacheCode.Success && intFileCount == 0)
			{
				bRetVal = true;
			}

			return bRetVal;
		}

		/// <summary>
		/// Returns an empty list when no names are given, without calling the server. Otherwise the
		/// names are joined with commas, so "a.zip" and "b.zip" become "a.zip,b.zip". The
		/// serialized reply is loaded into the list only when the call succeeds and the reply is
		/// not empty. Both failure cases are logged, and an empty list is returned.
		/// </summary>
		public ImageReleaseVersionsList GetImageReleaseVersions(IEnumerable<string> zipFileNames)
		{
			var serializedImageVersionList = string.Empty;
			var retResults = new ImageReleaseVersionsList();

			if (zipFileNames.Count() > 0)
			{
				if (m_oDataAccessModule == null)
				{
					InitDataAccessModule();
				}

				// Aggregate throws on an empty sequence, and the Count check above is what keeps
				// it safe from that case.
				string zipFileNamesStr = zipFileNames.Aggregate((s1, s2) => s1 + "," + s2);
				if (m_oDataAccessModule.GetImageReleaseVersions(zipFileNamesStr, ref serializedImageVersionList, UpdateServer, SessionID) == AutoloaderReturnCode.Success)
				{
					if (!string.IsNullOrEmpty(serializedImageVersionList))
					{
						retResults.LoadSerialization(serializedImageVersionList);
					}
					else
					{
						PostMessageToLogFile(Strings.NoImageVersionsAreAvailableToPurge, "AutoloaderLib.GetImageReleaseVersions", false);
					}
				}
				else
				{
					PostMessageToLogFile(Strings.FailedToGetImageReleaseVersionFromServer, "AutoloaderLib.GetImageReleaseVersions", true);
				}
			}
			return retResults;
		}

		/// <summary>
		/// Asks the data access module for subdirectories of directoryPath, passing false for both
		/// flags. On any exception the method logs, returns false and leaves subDirectories as the
		/// caller passed it.
		/// </summary>
		public bool FindPKDirectoriesInCache(string directoryPath, ref IEnumerable<string> subDirectories)
		{
			bool retVal = true;

			if (m_oDataAccessModule == null)
			{
				InitDataAccessModule();
			}

			try
			{
				subDirectories = m_oDataAccessModule.FindDirectoriesInCache(directoryPath, false, false);
			}
			catch (DirectoryNotFoundException)
			{
				retVal = false;
				PostMessageToLogFile("Directory not found: " + directoryPath, "AutoloaderLib.FindPKDirectoriesInCache", true);
			}
			catch (Exception ex)
			{
				retVal = false;
				PostMessageToLogFile(ex.ToString(), "AutoloaderLib.FindPKDirectoriesInCache", true);
			}

			return retVal;
		}

		/// <summary>
		/// Looks up managed directories, with the first flag false, and manual directories, with
		/// the first flag true, under the same cache path. A DirectoryNotFoundException in either
		/// lookup is logged, and that output is left as an empty list while the method still
		/// returns true. Any other exception skips the remaining lookup and returns false.
		/// </summary>
		public bool FindImagesDirectoriesInCache(string cachePath, ref IEnumerable<string> managedDirectories, ref IEnumerable<string> manualDirectories)
		{
			bool retVal = true;

			if (m_oDataAccessModule == null)
			{
				InitDataAccessModule();
			}

			try
			{
				try
				{
					// QA 55893:  change managed image folder to store empty string if none are found
					managedDirectories = new List<string>();
					managedDirectories = m_oDataAccessModule.FindDirectoriesInCache(cachePath, false, true);

				}
				catch (DirectoryNotFoundException ex1)
				{
					PostMessageToLogFile(ex1.Message, "AutoloaderLib.FindImagesDirectoriesInCache", true);
				}

				try
				{
					// QA 55893:  change managed image folder to store empty string if none are found
					manualDirectories = new List<string>();
					manualDirectories = m_oDataAccessModule.FindDirectoriesInCache(cachePath, true, true);
				}
				catch (DirectoryNotFoundException ex2)
				{
					PostMessageToLogFile(ex2.Message, "AutoloaderLib.FindImagesDirectoriesInCache", true);
				}
			}
			catch (Exception ex)
			{
				retVal = false;
				PostMessageToLogFile(ex.ToString(), "AutoloaderLib.FindImagesDirectoriesInCache", true);
			}

			return retVal;
		}

		/// <summary>
		/// Deletes folders only, by passing an empty file list to the combined method.
		/// </summary>
		public bool TryDeletingFoldersInCache(IEnumerable<string> foldersToDelete, bool mockDelete = false)
		{
			return TryDeletingFilesFoldersInCache(foldersToDelete, new List<string>(), mockDelete);
		}

		/// <summary>
		/// The data access module decides the result and returns its messages serialized. Those
		/// messages are always logged as non-errors, even when deletion failed. mockDelete is
		/// passed on unchanged. An exception is logged as an error and gives false.
		/// </summary>
		public bool TryDeletingFilesFoldersInCache(IEnumerable<string> foldersToDelete, IEnumerable<string> filesToDelete, bool mockDelete = false)
		{
			bool retVal = true;

			var serializedDeletionErrorMessages = string.Empty;

			if (m_oDataAccessModule == null)
			{
				InitDataAccessModule();
			}

			try
			{
				retVal = m_oDataAccessModule.TryDeletingFilesFoldersInCache(foldersToDelete, filesToDelete, out serializedDeletionErrorMessages, mockDelete);

				PostMessageToLogFile(serializedDeletionErrorMessages, "AutoloaderLib.TryDeletingFilesFoldersInCache", false);
			}
			catch (Exception ex)
			{
				retVal = false;
				PostMessageToLogFile(ex.ToString(), "AutoloaderLib.TryDeletingFilesFoldersInCache", true);
			}

			return retVal;
		}

		/// <summary>
		/// Null or empty inputParams gives false at once, without creating the module. The method
		/// returns false when the server call fails or returns empty outputParams. outputParams may
		/// still have been changed by the call in that case.
		/// </summary>
		public bool GetCacheManagerPKTargets(string inputParams, ref string outputParams)
		{
			bool retVal = true;

			if (string.IsNullOrEmpty(inputParams))
			{
				return false;
			}

			if (m_oDataAccessModule == null)
			{
				InitDataAccessModule();
			}

			try
			{
				if (m_oDataAccessModule.GetCacheManagerPKTargets(inputParams, ref outputParams, UpdateServer, SessionID) != AutoloaderReturnCode.Success || string.IsNullOrEmpty(outputParams))
				{
					retVal = false;
				}
			}
			catch (Exception ex)
			{
				retVal = false;
				PostMessageToLogFile(ex.ToString(), "AutoloaderLib.GetPKsToArchive", true);
			}

			return retVal;
		}


		/// <summary>
		/// This method takes a serialized xml fileList (previously downloaded from the server),
		/// extracts information from it and places the information into a fillStruct
		/// </summary>
		/// <param name="manifest"></param>
		/// <param name="listToFill"></param>
		/// <remarks></remarks>
		public void ProcessSecondaryManifest(string manifest, FileStructList listToFill)
		{
			// manifest is the XML text itself, not a file path. Empty text is logged as an error
			// and adds nothing. Parsed entries are appended to listToFill, which is never cleared.
			// Malformed XML throws out of this method.
			if (string.IsNullOrEmpty(manifest))
			{
				PostMessageToLogFile("Failed to process Secondary Manifest. The PK manifest file was empty.", "AutoloaderLib.ProcessSecondaryManifest", true);
				return;
			}

			// With XmlNodeType.Document, this XmlTextReader constructor parses the string as XML
			// content. Setting XmlResolver to null stops it from fetching external resources named
			// in the text.
			using (var xntsr = new XmlTextReader(manifest, XmlNodeType.Document, null))
			{
				xntsr.WhitespaceHandling = WhitespaceHandling.None;
				xntsr.XmlResolver = null;

				var xnDoc = new XmlDocument();
				xnDoc.Load(xntsr);

				TraverseSecondaryManifest(xnDoc.DocumentElement, listToFill);
			}
		}

		/// <summary>
		/// Walks the tree depth-first in document order. Each node is handled before its children,
		/// and then the walk moves on to the next sibling. Every element is visited, however deeply
		/// it is nested.
		/// </summary>
		private void TraverseSecondaryManifest(XmlNode node, FileStructList listToFill)
		{
			if (node != null)
			{
				ProcessSecondaryManifestNode(node, listToFill);
			}

			if (node.HasChildNodes)
			{
				node = node.FirstChild;

				while (node != null)
				{
					TraverseSecondaryManifest(node, listToFill);
					node = node.NextSibling;
				}
			}
		}

		/// <summary>
		/// Only elements named exactly "file", in lower case, add an entry. Other elements are
		/// ignored, but their children are still visited by the walk. A missing name gives "" and a
		/// missing filesize gives 0. For example, name="\pk12\a.zip" filesize="1024" yields
		/// FileName "\pk12\a.zip" and FileSize 1024.
		/// </summary>
		private void ProcessSecondaryManifestNode(XmlNode node, FileStructList listToFill)
		{
			if (node.NodeType == XmlNodeType.Element)
			{
				FileStruct file = new FileStruct();
				file = new FileStruct();
				if (node.Name == "file")
				{
					string fileName = "";
					long fileSize = 0;
					foreach (XmlAttribute atts in node.Attributes)
					{
						if (atts.Name == "name")
						{
							fileName = atts.Value;
						}
						else if (atts.Name == "filesize")
						{
							// Int64.Parse throws on a non-numeric or out-of-range size, and that
							// exception ends the whole parse.
							fileSize = Int64.Parse(atts.Value);
						}
					}
					file.FileName = fileName;
					file.FileSize = fileSize;
					listToFill.Add(file);
				}
			}
		}





		/// <summary>
		///  This method takes a complete list of PK files and writes it out to PKManifest.xml.
		///  This manifest is used later in autoloader's processing, when the PK files are actually downloaded.
		/// </summary>
		/// <param name="fileList"></param>
		/// <remarks></remarks>
		public void SavePKManifest(FileStructList fileList)
		{
			// Overwrites PKManifest.xml with a "File" element for each entry. Each element has its
			// name, a status of "open" and its size, in that attribute order. UpdatePKManifest
			// relies on the name attribute coming before status. The file is UTF-8 without a byte
			// order mark and has no XML declaration. Write errors are logged as non-critical and
			// are not thrown.
			try
			{
				using (var writer = new XmlTextWriter(RootDirectory + "\\PKManifest.xml", new UTF8Encoding(false)))
				{

					writer.Formatting = Formatting.Indented;
					writer.WriteStartElement("PKManifest");
					writer.WriteAttributeString("version", "1.0");
					writer.WriteStartElement("Files");

					foreach (FileStruct file in fileList)
					{
						writer.WriteStartElement("File");
						writer.WriteAttributeString("name", file.FileName);
						writer.WriteAttributeString("status", "open");
						writer.WriteAttributeString("filesize", file.FileSize.ToString());
						writer.WriteEndElement();   // File

					}

					writer.WriteEndElement();   // Files
					writer.WriteEndElement();   // PKManifest
					writer.Flush();
				}
			}
			catch (Exception ex)
			{
				PostMessageToLogFile($"Ignoring non-critical issue updating PKManifest.xml: {ex.Message}", nameof(AutoloaderLib) + "." + nameof(AutoloaderLib.SavePKManifest), false);
			}
		}

		/// <summary>
		/// Sets status to "closed" for each file element whose name attribute equals finishedFile
		/// exactly, case included. The file is saved only when at least one value changed.
		/// Otherwise a non-error message is logged. A missing file or missing /PKManifest/Files
		/// node throws inside the try and is logged as non-critical.
		/// </summary>
		public void UpdatePKManifest(string finishedFile, string manifestFile)
		{
			try
			{
				var fileClosed = false;
				var doc = new XmlDocument();
				doc.Load(manifestFile);

				foreach (XmlNode node in doc.SelectSingleNode("/PKManifest/Files"))
				{
					// fileNameFound is reset for each element, so only the matching element
					// changes. Once the name is seen, any later attribute whose value is "open" is
					// closed. This works because SavePKManifest writes status after name.
					var fileNameFound = false;
					foreach (XmlAttribute attribute in node.Attributes)
					{
						if (attribute.Name == "name" && attribute.Value == finishedFile)
						{
							fileNameFound = true;
						}


						if ((attribute.Value == "open") & fileNameFound)
						{
							fileClosed = true;
							attribute.Value = "closed";

						}
					}
				}

				if (!fileClosed)
				{
					PostMessageToLogFile("Failed to update status for file " + finishedFile, "AutoloaderLib.UpdatePKManifest", false);
				}
				else
				{
					doc.Save(manifestFile);
				}
			}
			catch (Exception ex)
			{
				PostMessageToLogFile($"Ignoring non-critical issue updating {manifestFile}: {ex.Message}", $"{nameof(AutoloaderLib)}.{nameof(AutoloaderLib.UpdatePKManifest)}", false);
			}
		}

		// Unzip all brand managed PKs which we've downloaded
		public bool UnZipManagedOrManualFiles(BrandVersion brand, int pkVersion, BrandVersionList brandVersions,
			AutoloaderStatusThreadHelper threadHelper, List<int> brandsProcessedByManualFiles,
			string tempDirectory, string configuratorPath,
			List<string> previousTempDirectories, ref string autoloaderErrorMessage)
		{
			// Does nothing and returns true when the brand's PK version differs from pkVersion.
			// Only the first file of the chosen list is unzipped. The manual list is used when the
			// brand was handled by manual files and has one. Otherwise the managed list is used.
			// If neither list has a file, the method returns false without logging.
			var bRetVal = true;
			if (brand.BrandPKVersion == pkVersion)
			{
				string pkVersionFolderName = string.Empty;
				string brandName = string.Empty;

				// A branded PK (BrandID > 0) goes into a pk<version> subfolder, so PKVersion 12
				// gives RootDirectory\configuratorPath\pk12. An unbranded PK goes straight into
				// RootDirectory\configuratorPath. brandName holds the status text and is reused in
				// the error message.
				if (brand.BrandID > 0)
				{
					pkVersionFolderName = "\\pk" + brandVersions.PKVersion;
					brandName = string.Format(Strings.UnzippingAllPKFilesBranded, brand.BrandName);
				}
				else
				{
					brandName = Strings.UnzippingAllPKFiles;
				}

				AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDSetFileType, "--");
				AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDSetFileName, "--");
				AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDUpdateStatus,
					brandName + " " + Strings.ThisMayTakeSeveralMinutes);
				AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDSetEstTimeLeft,
					Strings.Unzipping);
				var zipFile = string.Empty;
				if (brandsProcessedByManualFiles.Contains(brand.BrandID) && brand.PkManualFiles != null && brand.PkManualFiles.Count() > 0)
				{
					zipFile = tempDirectory + brand.PkManualFiles[0].FileName;
				}
				else
				{
					if (brand.PkFiles != null && brand.PkFiles.Count > 0)
					{
						zipFile = tempDirectory + brand.PkFiles[0].FileName;
					}
				}

				if (!string.IsNullOrEmpty(zipFile))
				{

					// When unzipping fails, the same relative PK folder is removed under each
					// non-empty previous temp directory before the method reports failure.
					if (!UnZip(zipFile,
						RootDirectory + "\\" + configuratorPath + pkVersionFolderName, threadHelper.oTStatus))
					{
						//if failed, remove this extracted pk folder

						foreach (var previousTempDirectory in previousTempDirectories)
						{
							if (!string.IsNullOrEmpty(previousTempDirectory))
							{
								string tempPk = previousTempDirectory + "\\" + configuratorPath + pkVersionFolderName;
								if (Directory.Exists(tempPk))
								{
									PostMessageToLogFile("Deleting previous temp PK directory.", nameof(UnZipManagedOrManualFiles), false);
									Directory.Delete(tempPk, true);
								}
							}
						}


						bRetVal = false;
						autoloaderErrorMessage = "An error occurred while unzipping PK files" + brandName + ". ";
						PostMessageToLogFile(autoloaderErrorMessage, nameof(UnZipManagedOrManualFiles), true);
					}
				}
				else
				{
					bRetVal = false;
				}
			}

			return bRetVal;
		}

		/// <summary>
		/// Creates a combined file list of all managed and manual pk files for all updated brands.
		/// The combined list is filled into pkFileList.
		/// For each brand whose BrandPKVersion matches pkVersion, the brand's manifests are read
		/// and its managed, patch, unzipped and manual pk file lists are filled.
		/// </summary>
		/// <param name="pkFileList"></param>
		/// <remarks></remarks>
		public bool ProcessBrandManifests(Guid configuratorID, int configuratorVersion, int pkVersion, FileStructList pkFileList, BrandVersionList brandVersions, List<int> missingBrands, string configuratorPath)
		{
			// For every accessible brand, all five per-brand file lists are replaced with empty
			// ones, including brands whose PK version differs from pkVersion. If manifests cannot
			// be found for a matching brand, the loop stops and returns false. Later brands are
			// then left untouched, and earlier ones keep their filled lists.
			var bRetVal = true;

			//NOTE:  The logic for saving the manifests has been changed.  We save all of the managed PKs now (separate directory for each version)
			//       But, we save a single manual pk manifest now for all versions.  We don't need one manifest per version, as we've done in the past.

			foreach (var brand in GetAccessibleBrandVersions(brandVersions, (missingBrands != null), missingBrands))
			{
				brand.PkFiles = new FileStructList();
				brand.PkPatchFiles = new FileStructList();
				brand.PkUnzippedFiles = new FileStructList();
				brand.PkManualFiles = new FileStructList();
				brand.PkManualPatchFiles = new FileStructList();

				if (brand.BrandPKVersion == pkVersion)
				{
					// The count before parsing marks where this brand's entries begin in the
					// shared list. If pkFileList held 5 entries and the manifest adds 3, entries 5
					// to 7 are cloned into brand.PkFiles.
					int i = pkFileList.Count;

					string combinedPkManifest = string.Empty;
					string combinedPkPatchManifest = string.Empty;

					string combinedUnzippedPkManifest;
					string combinedManualPkManifest;
					string combinedManualPkPatchManifest;
					var foundManifests = GetZippedPKManifest(ref combinedPkManifest, configuratorVersion, pkVersion, brand.BrandName, out combinedPkPatchManifest, out combinedUnzippedPkManifest, @"\Centerpoint\" + configuratorPath, out combinedManualPkManifest, out combinedManualPkPatchManifest);

					if (!foundManifests)
					{
						bRetVal = false;
						break; //exit for
					}

					ProcessSecondaryManifest(combinedPkManifest, pkFileList);
					for (int intTemp = i; intTemp < pkFileList.Count; intTemp++)
					{
						brand.PkFiles.Add(pkFileList[intTemp].Clone());
					}
					brand.PkFiles.Version = pkVersion;

					// Incremental Updates - binary diff patch files
					if (UsePKPatchFiles)
					{
						var tempManifest = new FileStructList();
						// An empty patch manifest text makes ProcessSecondaryManifest log an error
						// and add nothing.
						ProcessSecondaryManifest(combinedPkPatchManifest, tempManifest);    //28217

						for (var j = 0; j < tempManifest.Count; j++)
						{
							brand.PkPatchFiles.Add(tempManifest[j].Clone());
						}
						brand.PkPatchFiles.Version = pkVersion;

						// Patch entries are added to the shared pkFileList as well as to the
						// brand. Unzipped and manual entries are kept only on the brand.
						pkFileList.AddRange(tempManifest);

						// The unzipped-file list is filled only when the cache role is
						// UpdateFromCacheOnly, and only when patch files are in use.
						if (CacheRole == CacheRoles.UpdateFromCacheOnly)
						{
							var temPkUnzippedManifest = new FileStructList();
							ProcessSecondaryManifest(combinedUnzippedPkManifest, temPkUnzippedManifest);

							for (var j = 0; j < temPkUnzippedManifest.Count; j++)
							{
								brand.PkUnzippedFiles.Add(temPkUnzippedManifest[j].Clone());
							}
							brand.PkUnzippedFiles.Version = pkVersion;
						}

						if (!string.IsNullOrEmpty(combinedManualPkPatchManifest))
						{
							var tempManualPatchManifest = new FileStructList();
							ProcessSecondaryManifest(combinedManualPkPatchManifest, tempManualPatchManifest);

							for (var j = 0; j < tempManualPatchManifest.Count; j++)
							{
								brand.PkManualPatchFiles.Add(tempManualPatchManifest[j].Clone());
							}
							brand.PkManualPatchFiles.Version = pkVersion;
						}
					}
					// incorporate manual PK read.
					if (!string.IsNullOrEmpty(combinedManualPkManifest))
					{
						var tempManualManifest = new FileStructList();
						ProcessSecondaryManifest(combinedManualPkManifest, tempManualManifest);

						for (var j = 0; j < tempManualManifest.Count; j++)
						{
							brand.PkManualFiles.Add(tempManualManifest[j].Clone());    //28217
						}
						brand.PkManualFiles.Version = pkVersion;
					}
				}
			}

			return bRetVal;
		}

		/// <summary>
		/// Calculate the brands for which we should download manual pks.
		/// Criteria: brand id == 0 OR oBrandVersions.BrandID is in oMissingBrandsForComputation list OR oBrandVersions.BrandID is in oBrandDependencies list
		/// </summary>
		/// <param name="oBrandVersions"></param>
		/// <param name="oMissingBrandsForComputation"></param>
		/// <param name="oBrandDependencies"></param>
		/// <returns></returns>
		public List<int> ComputeBrandsToDownload(BrandVersionList oBrandVersions, List<int> oMissingBrandsForComputation, List<int> oBrandDependencies)
		{
			// Brand 0 is always added when no missing-brands list is given. Any other brand must
			// appear in oBrandDependencies when that list is given, and in
			// oMissingBrandsForComputation when that list is given. When both lists are null,
			// every brand is returned. For example, with missing [3], no dependencies and brands
			// 0, 3 and 5, only 3 is returned, because 0 is not in the missing list.
			var brandsToDownload = new List<int>();

			//brandID == 0 , no filtering, download unmanaged pk
			//1. if brandId in missing brands or brand = 0 ; & in brand dependencies
			//2. if brandId in missing brands or brand = 0 ; & no brand dependencies
			//3. if no missing brands and no brand dependencies, 
			//             for all brands in brand versions, check brand id and download manual pk
			foreach (BrandVersion brand in oBrandVersions)
			{
				var brandId = brand.BrandID;

				//can be brandID = 0 OR BrandDependencies = 0 OR both are 0
				if (oMissingBrandsForComputation == null && brandId == 0)
				{
					brandsToDownload.Add(brand.BrandID);
				}
				else
				{
					//checking to see it brand present in brandDependency list
					if (oBrandDependencies != null)
					{
						var bFoundInDependency = false;
						foreach (var dependency in oBrandDependencies)
						{
							if (dependency == brandId)
							{
								bFoundInDependency = true;
								break;
							}
						}

						if (!bFoundInDependency)
						{
							continue;
						}
					}

					//for brand = 0 , can also be the case if MissingBrands are 0
					if (oMissingBrandsForComputation != null)
					{
						var bFoundInMissingBrand = false;
						foreach (var missingBrand in oMissingBrandsForComputation)
						{
							if (missingBrand == brandId)
							{
								bFoundInMissingBrand = true;
								break;
							}
						}

						if (!bFoundInMissingBrand)
						{
							continue;
						}
					}

					// Brands are added in the order of oBrandVersions. A brand listed twice there
					// is added twice.
					brandsToDownload.Add(brand.BrandID);

				}
			}

			return brandsToDownload;
		}

		/// <summary>
		/// Asks for the file size, then fetches the file in CHUNK_SIZE pieces into fileStream, and
		/// the last piece is shortened to fit. With size 250 and chunk 100, it fetches 0–99,
		/// 100–199 and 200–249, and the progress bar is set to 3 steps. A failed chunk makes the
		/// result false, but the remaining chunks are still fetched. A zero-size file returns true
		/// with nothing written.
		/// </summary>
		public bool GetFileChunked(AutoloaderStatusThreadHelper threadHelper, ref FileStream fileStream, string fileName)
		{
			var start = 0;
			var fileSize = 0;
			var chunkSize = CHUNK_SIZE;
			var bRetVal = false;

			var fileSizeChecked = GetFileSize(ref fileSize, fileName);

			// this is 'file x of x'
			AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDSetFileName, fileName);

			//this bar now exists only for one time when pk is downloaded.

			AutoloaderStatus.InitializeProgressBar((fileSize / chunkSize) + 1, 1, false, threadHelper);

			if (fileSizeChecked)
			{
				bRetVal = true;
				while (start < fileSize)
				{
					if (start + chunkSize > fileSize)
					{
						chunkSize = fileSize - start;
					}

					bRetVal &= GetChunked(ref fileStream, fileName, start, chunkSize);

					// use multithreding for Progress Bar, with updating more frequently
					AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDUpdateProgressBar, null);

					start += chunkSize;
				}

				// The stream is flushed and closed here only when the size was read. When the size
				// lookup fails, the stream is left to the caller.
				fileStream.Flush();
				fileStream.Close();
			}
			else
			{
				PostMessageToLogFile("Failed getting chunk " + start + " for file " + fileName, "AutoloaderLib.GetFileChunked", true);
			}

			return bRetVal;
		}



		/// <summary>
		/// Downloads manual pks for brands.
		/// getPatchFiles is true if we want patch files.
		/// </summary>
		/// <param name="pkDownloadThreadHelper"></param>
		/// <param name="tempPath"></param>
		/// <param name="usingPkDownloadThread"></param>
		/// <param name="brandVersions"></param>
		/// <param name="missingBrands"></param>
		/// <param name="updateRecord"></param>
		/// <param name="getPatchFiles"></param>
		/// <param name="brandsToSkip"></param>
		/// <param name="brandsProcessedByManualFiles"></param>
		/// <param name="configuratorPath"></param>
		public void GetChunkedNZippedManualPKFiles(AutoloaderStatusThreadHelper pkDownloadThreadHelper, string tempPath, bool usingPkDownloadThread, 
			BrandVersionList brandVersions, List<int> missingBrands, AutoloaderServerSideUpdateRecord updateRecord, bool getPatchFiles, 
			List<int> brandsToSkip, ref List<int> brandsProcessedByManualFiles, string configuratorPath, ref string cacheLock, 
			AutoloaderServerSideUpdateRecordList serverSideCacheValidationErrors, AutoloaderStatusThreadHelper overallStatusThreadHelper, 
			bool isSilentMode, List<string> previousTempDirectories, clsDownloadInfo downloadInfo, 
			AutoloaderPerformanceData autoloaderPerformanceDataContainer, bool runFromBaseCamp)
		{
			// Handles each accessible brand that is not in brandsToSkip. When getPatchFiles is
			// set, only the manual patch list is used, never the plain manual list. That patch
			// list is set to null when its base PK version is not installed, so such a brand
			// downloads nothing. Each brand that downloads successfully is added to
			// brandsProcessedByManualFiles and recorded in updateRecord, if one was given.
			// Failures are not reported to the caller.
			foreach (BrandVersion brand in GetAccessibleBrandVersions(brandVersions, (missingBrands != null), missingBrands))
			{
				FileStructList manualFileStruct = new FileStructList();
				if (brandsToSkip == null || !brandsToSkip.Contains(brand.BrandID))
				{
					// Prefer using Manual patch files as default (SQLToCpt doesn't know about patch files)
					// We still accept manual non-patch files for SQLToCpt
					manualFileStruct = brand.PkManualFiles;        // getPatchFile needs to be handled for manual files as well.
					if (getPatchFiles)
					{
						if (brand.BinaryDiffVersion > 0 &&
							!IsPKExistForBrand(configuratorPath, brand, brand.BinaryDiffVersion))
						{
							brand.PkManualPatchFiles = null;
						}
						manualFileStruct = (brand.PkManualPatchFiles);
					}

					if (manualFileStruct != null && manualFileStruct.Count != 0 &&
						GetChunkedNZippedPKFilesForBrand(pkDownloadThreadHelper, tempPath, usingPkDownloadThread, manualFileStruct,
							brand, getPatchFiles, true, configuratorPath, ref cacheLock, serverSideCacheValidationErrors,
							overallStatusThreadHelper, isSilentMode, previousTempDirectories, downloadInfo, autoloaderPerformanceDataContainer, runFromBaseCamp))
					{
						brandsProcessedByManualFiles.Add(brand.BrandID);

						if (updateRecord != null)
						{
							updateRecord.RecordBrandProcessed(brand.BrandName);
							updateRecord.RecordBrandVersionProcessed(brand.BrandID, brand.BrandPKVersion);
						}
					}
				}
			}

		}

		/// <summary>
		/// Downloads each listed file to RootDirectory plus its FileName. It stops at the first
		/// rejected path or failed download. Files already fetched stay marked closed in
		/// PKManifest.xml. An empty list returns true.
		/// </summary>
		public bool GetChunkedPKFiles(AutoloaderStatusThreadHelper threadHelper, FileStructList pkFileList)
		{
			var retVal = false;
			var allSuccess = true;
			var manifestFile = RootDirectory + @"\PKManifest.xml";

			foreach (var file in pkFileList)
			{
				AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDSetFileName, file.FileName);

				if (!IsInsideRootDirectory(RootDirectory + file.FileName))
				{
					allSuccess = false;
					PostMessageToLogFile("Failed to update file " + file.FileName + ": the path is outside of " + RootDirectory, "AutoloaderLib.GetChunkedPKFiles", true);
					break;
				}

				// FileName must contain a backslash, since the folder to create is everything
				// before the last one. Without one, Substring receives -1 and throws.
				var myDirectory = new DirectoryInfo(RootDirectory + file.FileName.Substring(0, file.FileName.LastIndexOf("\\")));
				if (!myDirectory.Exists)
				{
					myDirectory.Create();
				}
				var myFile = new FileInfo(RootDirectory + file.FileName);
				// FileInfo.Create creates the file or truncates an existing one, so a failed
				// download can leave a partial or empty file behind.
				var fileStream = myFile.Create();

				string fileName;
				// file.FileName may not yet include "\Centerpoint\"
				if (file.FileName.IndexOf(CENTERPOINT_BASE_PATH) == -1)
				{
					fileName = CENTERPOINT_BASE_PATH + file.FileName;
				}
				else
				{
					fileName = file.FileName;
				}
				retVal = GetFileChunked(threadHelper, ref fileStream, fileName);

				allSuccess &= retVal;

				if (retVal)
				{
					// Update Manifest
					UpdatePKManifest(file.FileName, manifestFile);

					AutoloaderStatus.RunDelegateOnThreadedUI(threadHelper.oThreadedUI, threadHelper.oDUpdateTotalProgressBar, null);
				}
				else
				{
					PostMessageToLogFile("Failed to update file " + file.FileName, "AutoloaderLib.GetChunkedPKFiles", true);
					break;
				}

				fileStream.Close();
				fileStream = null;
			}

			if (!allSuccess)
			{
				PostMessageToLogFile("Some parts of updating PK failed", "AutoloaderLib.GetChunkedPKFiles", true);
			}

			return allSuccess;
		}

		/// <summary>
		/// Both paths are normalised with GetFullPath, so ".." segments are resolved before the
		/// comparison. The root gets exactly one trailing backslash, so "C:\Root2\x" does not pass
		/// for root "C:\Root". A name such as "\..\Other\a.pk" resolves outside the root and is
		/// rejected. An empty RootDirectory stands for the root of the current drive.
		/// </summary>
		private bool IsInsideRootDirectory(string path)
		{
			var root = Path.GetFullPath(string.IsNullOrEmpty(RootDirectory) ? "\\" : RootDirectory).TrimEnd('\\') + "\\";
			var fullPath = Path.GetFullPath(path);
			return fullPath.StartsWith(root, StringComparison.OrdinalIgnoreCase);
		}





		/// <summary>
		/// Downloads both managed and manual pk files.
		/// </summary>
		/// <param name="pkDownloadThreadHelper"></param>
		/// <param name="tempPath"></param>
		/// <param name="usingPkDownloadThread"></param>
		/// <param name="pkFileList"></param>
		/// <param name="brandVersions"></param>
		/// <param name="missingBrands"></param>
		/// <param name="updateRecord"></param>
		/// <param name="getPatchFiles"></param>
		/// <param name="brandsToSkip"></param>
		/// <param name="brandsProcessedByManualFiles"></param>
		/// <param name="failPKDownloadIfManagedPKNotAvailable"></param>
		/// <returns></returns>
		public bool GetChunkedNZippedPKFiles(AutoloaderStatusThreadHelper pkDownloadThreadHelper, string tempPath, bool usingPkDownloadThread,
			FileStructList pkFileList, BrandVersionList brandVersions, List<int> missingBrands, AutoloaderServerSideUpdateRecord updateRecord,
			bool getPatchFiles, List<int> brandsToSkip, List<int> brandsProcessedByManualFiles, bool failPKDownloadIfManagedPKNotAvailable, 
			string configuratorPath, ref string cacheLock, AutoloaderServerSideUpdateRecordList serverSideCacheValidationErrors, 
			AutoloaderStatusThreadHelper overallStatusThreadHelper, bool isSilentMode, List<string> previousTempDirectories, 
			clsDownloadInfo downloadInfo, AutoloaderPerformanceData autoloaderPerformanceDataContainer, bool runFromBaseCamp)
		{
			// With no brand list, pkFileList is downloaded as one unbranded set and is recorded
			// under an empty brand name. Otherwise each accessible brand is handled in turn, and
			// the loop stops at the first failed download.
			var allSuccess = true;

			if (brandVersions == null || brandVersions.Count == 0)
			{
				allSuccess = GetChunkedNZippedPKFilesForBrand(pkDownloadThreadHelper, tempPath,
					usingPkDownloadThread, pkFileList, null, getPatchFiles, false, configuratorPath,
					ref cacheLock, serverSideCacheValidationErrors, overallStatusThreadHelper,
					isSilentMode, previousTempDirectories, downloadInfo,
					autoloaderPerformanceDataContainer, runFromBaseCamp);

				if (allSuccess && updateRecord != null)
				{
					updateRecord.RecordBrandProcessed(string.Empty);
				}
			}

			//for each brandVersion file list found in the xml file:
			else
			{
				//download the pk version which has not already been downloaded and processed as manual

				foreach (BrandVersion oBrand in GetAccessibleBrandVersions(brandVersions, (missingBrands != null), missingBrands))
				{

					if (brandsToSkip == null || !brandsToSkip.Contains(oBrand.BrandID))
					{
						if (brandsProcessedByManualFiles == null || !brandsProcessedByManualFiles.Contains(oBrand.BrandID))
						{
							FileStructList tempFileStruct;

							// For a patch download, the patch list is set to null when its base PK
							// version is missing. The brand then goes through the empty-list case
							// below.
							if (getPatchFiles)
							{
								if (oBrand.BinaryDiffVersion > 0 && !IsPKExistForBrand(configuratorPath, oBrand, oBrand.BinaryDiffVersion))
								{
									PostMessageToLogFile(string.Format("PK {0} is required for using patches on Brand {1}'s PK {2}. Skipping applying patches.", oBrand.BinaryDiffVersion, oBrand.BrandName, oBrand.PKVersion), nameof(AutoloaderLib.GetChunkedNZippedPKFiles), false);
									oBrand.PkPatchFiles = null;
								}
								tempFileStruct = oBrand.PkPatchFiles;
							}
							else
							{
								tempFileStruct = oBrand.PkFiles;
							}

							// An empty list fails the whole call only when the brand's PK version
							// equals its target version and failPKDownloadIfManagedPKNotAvailable
							// is set. In every other case the brand is passed over.
							if (tempFileStruct == null || tempFileStruct.Count <= 0)
							{
								if (oBrand.BrandPKVersion.Equals(oBrand.PKVersion) & failPKDownloadIfManagedPKNotAvailable)
								{
									allSuccess = false;
									break;
								}
								continue;
							}

							allSuccess = GetChunkedNZippedPKFilesForBrand(pkDownloadThreadHelper, tempPath,
								usingPkDownloadThread, tempFileStruct, oBrand, getPatchFiles, false,
								configuratorPath, ref cacheLock, serverSideCacheValidationErrors,
								overallStatusThreadHelper, isSilentMode, previousTempDirectories, downloadInfo, autoloaderPerformanceDataContainer, runFromBaseCamp);

							if (!allSuccess)
							{
								break;
							}

							
							if (updateRecord != null)
							{
								updateRecord.RecordBrandProcessed(oBrand.BrandName);
								updateRecord.RecordBrandVersionProcessed(oBrand.BrandID, oBrand.BrandPKVersion);
							}
						}
					}
					else
					{
						// A skipped brand downloads nothing, but each of its managed files still
						// moves the total progress bar one step. Percent completed and estimated
						// time left are also refreshed from downloadInfo between the start and
						// stop of its timer.
						foreach (FileStruct originalFileStruct in oBrand.PkFiles)
						{
							// update the progress bar for the skipped brand's files

							downloadInfo.StartTimer();

							AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI,
								pkDownloadThreadHelper.oDUpdateTotalProgressBar, null);
							AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI,
								pkDownloadThreadHelper.oDSetPercentCompleted, downloadInfo.PercentCompleted.ToString());
							AutoloaderStatus.RunDelegateOnThreadedUI(pkDownloadThreadHelper.oThreadedUI,
								pkDownloadThreadHelper.oDSetEstTimeLeft, downloadInfo.EstTimeLeft);

							downloadInfo.StopTimer(0);
						}
					}
				}

			}


			return allSuccess;
		}
		#endregion

		#endregion

	}
}
