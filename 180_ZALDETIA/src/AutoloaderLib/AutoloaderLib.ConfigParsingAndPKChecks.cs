/*
 * Reads autoloader settings from the attributes of an XML element into fields, then provides the
 * helpers an update run relies on. The helpers split SCCM exception lists, confirm that config
 * files are present, sort archive names by suffix, and rebuild chunked or base64 zip archives
 * before extracting them. They also read configurator lists from the local database and from the
 * server, hash files, and check that PK directories exist on disk. Server calls create
 * m_oDataAccessModule on first use through InitDataAccessModule, which copies the cache,
 * credential and WCF fields that ProcessNode sets. Attributes parsed after that first call
 * therefore do not reach the module.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using Microsoft.Win32;
using Xceed.Compression;
using Xceed.FileSystem;
using Xceed.Zip;

using ZALDETIA.Autoloader;
using ZALDETIA.AutoloaderDataAccessManager;

namespace ZALDETIA.AutoloaderLib
{
	public partial class AutoloaderLib
	{
		/// <summary>
		/// Applies each attribute of an element node to the setting named in the switch; other node
		/// types are skipped and unknown attribute names are ignored. Cases that use bool.Parse,
		/// Int32.Parse or Convert.ToInt32 throw on malformed text, which stops the loop and leaves
		/// later attributes unread. Cases that TryParse straight into a field reset that field to
		/// false or 0 on bad text, and cases guarded by if (TryParse) keep the earlier value.
		/// </summary>
		private void ProcessNode(XmlNode node)
		{
			if (XmlNodeType.Element == node.NodeType)
			{
				XmlNamedNodeMap attributes = node.Attributes;
				foreach (XmlNode attribute in attributes)
				{
					switch (attribute.Name)
					{
						case "RemoteServer1":
							RemoteServer1 = attribute.Value;
							break;
						case "WebHostingServer":
							// Every WebHostingServer attribute appends to the list, and the list
							// is not cleared here, so a repeated value is stored twice.
							string tmp = attribute.Value;
							m_alWebHostingServers.Add(tmp);
							break;
						case "SecureService":
							SecureService = attribute.Value;
							break;
						case "AutoloaderService":
							AutoloaderService = attribute.Value;
							break;
						case "SkipAutoloader":
							SkipAutoloader = bool.Parse(attribute.Value);
							break;
						case "AlwaysAcceptAvailableUpdate":
							AlwaysAcceptAvailableUpdate = bool.Parse(attribute.Value);
							break;
						case "AllowConversionOfCenterpointDatabase":
							m_bAllowConversionOfCenterpointDatabase = bool.Parse(attribute.Value);
							break;
						case "SkipSkipAutoloaderDialog":
							// bool.TryParse writes its out field even on failure, so text such as
							// "yes" sets this flag to false rather than keeping its earlier value.
							bool.TryParse(attribute.Value, out SkipSkipAutoloaderDialog);
							break;
						case "SkipAutoloaderAllowRunAutoloader":
							bool.TryParse(attribute.Value, out SkipAutoloaderAllowRunAutoloader);
							break;
						case "IgnoreTempDirectories":
							bool ignore = false;
							bool.TryParse(attribute.Value, out ignore);
							IgnoreTempDirectories = ignore;
							break;
						case "GlobalCacheLocation":
							m_sGlobalCacheLocation = attribute.Value;
							// The cache location also acts as the on/off switch: an empty value
							// disables the global cache and any non-empty path enables it.
							if (string.IsNullOrEmpty(m_sGlobalCacheLocation))
								m_bGlobalCacheEnabled = false;
							else
								m_bGlobalCacheEnabled = true;
							break;
						case "GlobalCacheUser":
							m_sGlobalCacheUser = attribute.Value;
							break;
						case "GlobalCachePassword":
							m_sGlobalCachePassword = attribute.Value;
							break;
						case "GlobalCacheDomain":
							m_sGlobalCacheDomain = attribute.Value;
							break;
						case "InternalUser":
							m_bInternalUser = bool.Parse(attribute.Value);
							break;
						case "ApplicationName":
                            BrandingConfiguration.ApplicationName = attribute.Value;
							break;
						case "ApplicationLogo":
                            BrandingConfiguration.ApplicationLogo = attribute.Value;
							break;
						case "ApplicationIcon":
							BrandingConfiguration.ApplicationIcon = attribute.Value;
							break;
						case "ProcessPKDeletes":
							m_bProcessPKDeletes = bool.Parse(attribute.Value);
							break;
						case "SkipPKUpdateForMP":
							m_SkipPKupdateForMP = bool.Parse(attribute.Value);
							break;
						case "UseProfileFolderForTempDir":
							m_UseProfileFolderForTempDir = bool.Parse(attribute.Value);
							break;
						case "TerminalServerDatabaseDirectory":
							// An empty value keeps the previous directory. One trailing backslash
							// is removed, e.g. "D:\TS\" becomes "D:\TS", because LastIndexOf finds
							// that final character.
							if (attribute.Value.Length > 0)
							{
								m_sTerminalServerDatabaseDirectory = attribute.Value;
								if (m_sTerminalServerDatabaseDirectory.EndsWith(@"\"))
									m_sTerminalServerDatabaseDirectory = m_sTerminalServerDatabaseDirectory.Substring(0, m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
							}
							break;
						case "WebAuthenticationKey":
							m_sWebAuthenticationKey = attribute.Value;
							break;
						case "PortFilesPath":
							m_sPortsFileDirectory = attribute.Value;
							break;
						case "MinutesFromWarningToShutdown":
							// A non-numeric value sets the shutdown warning time to 0.
							int.TryParse(attribute.Value, out m_iMinutesFromWarningToShutdownForTS);
							break;
						case "ForceTerminalServicesShutdown":
							bool.TryParse(attribute.Value, out m_bForceTerminalServicesShutdown);
							break;
						case "EmailServer":
							m_sEmailServer = attribute.Value;
							break;
						case "EmailFrom":
							m_sEmailFrom = attribute.Value;
							break;
						case "EmailTo":
							m_sEmailTo = attribute.Value;
							break;
						case "PKUpdateFailedError":
							m_sPKUpdateFailedError = attribute.Value;
							break;
						case "InternalUsersDatabaseUpdateTimeFrame":
							// Convert.ToInt32 throws on non-numeric text, and a zero or negative
							// value is ignored, so the previous time frame is kept.
							int iTimeFrame = Convert.ToInt32(attribute.Value);
							if (iTimeFrame > 0)
								m_iInternalUsersDatabaseUpdateTimeFrame = iTimeFrame;
							break;
						case "ExternalUsersDatabaseUpdateTimeFrame":
							// iTimeFrame is the variable declared in the previous case, since all
							// switch sections share one scope.
							iTimeFrame = Convert.ToInt32(attribute.Value);
							if (iTimeFrame > 0)
								m_iExternalUsersDatabaseUpdateTimeFrame = iTimeFrame;
							break;
						case "CustomDBName":
							if (attribute.Value.Length > 0)
								m_lstCustomDatabaseNames.Add(attribute.Value.ToUpper());
							break;
						case "ExcludedLocalManifestDirectory":
							if (attribute.Value.Length > 0)
								m_lstExcludedLocalManifestDirectories.Add(attribute.Value.ToUpper());
							break;
						case "ExcludedLocalManifestFile":
							if (attribute.Value.Length > 0)
								m_lstExcludedLocalManifestFiles.Add(attribute.Value.ToUpper());
							break;
						case "WriteManifestDebugXmlFiles":
							if (!bool.TryParse(attribute.Value, out m_WriteManifestDebugXmlFiles))
								m_WriteManifestDebugXmlFiles = false;
							break;
						case "UseMachineIDForCustomDBUpdates":
							m_bUseMachineIDForCustomDBUpdates = bool.Parse(attribute.Value);
							break;
						case "AllowDataCaching":
							bool.TryParse(attribute.Value, out m_bDataCacheEnabled);
							break;
						case "AutoloaderFailedUpdatesThatPreventLogin":
							try
							{
								// A name that Enum.Parse rejects, including empty text, is
								// swallowed and the previous value stays.
								m_AutoloaderFailedUpdatesThatPreventLogin = (AutoloaderSectionsThatCanFail)Enum.Parse(typeof(AutoloaderSectionsThatCanFail), attribute.Value);
							}
							catch
							{
							}
							break;
						case "AutoloaderFailedUpdatesThatDisplayWarning":
							try
							{
								m_AutoloaderFailedUpdatesThatDisplayWarning = (AutoloaderSectionsThatCanFail)Enum.Parse(typeof(AutoloaderSectionsThatCanFail), attribute.Value);
							}
							catch
							{
							}
							break;
						case "DisableBaseCampLink":
							if (!bool.TryParse(attribute.Value, out m_bDisableBaseCampLink))
								m_bDisableBaseCampLink = false;
							break;
						case "UpgradeButtonTimerSeconds":
							// Unlike the surrounding guarded cases, a failed parse here still
							// assigns, so invalid text sets the timer to 0.
							int.TryParse(attribute.Value, out iTimeFrame);
							m_iUpgradeButtonTimer = iTimeFrame;
							break;
						case "CompactAndRepairCenterPointDBBeforeUpdate":
							m_bCompactAndRepairCenterPointDBBeforeUpdate = bool.Parse(attribute.Value);
							break;
						case "BypassBaseCamp":
							bool.TryParse(attribute.Value, out m_bBypassBaseCamp);
							break;
						case "DownloadNowButtonTimerSeconds":
							// Only whole numbers from 5 to 30 inclusive are taken; "45" or "abc"
							// keeps the earlier setting.
							if (int.TryParse(attribute.Value, out iTimeFrame) && iTimeFrame >= 5 && iTimeFrame <= 30)
								m_iDownloadNowButtonTimerSeconds = iTimeFrame;
							break;
						case "DeleteObsoleteFiles":
							DeleteObsoleteFiles = bool.Parse(attribute.Value);
							break;
						case "CacheRole":
							try
							{
								m_oCacheRole = (CacheRoles)Enum.Parse(typeof(CacheRoles), attribute.Value);
							}
							catch
							{
							}
							break;
						    case "WCFHttpsViaProxy":
							    bool.TryParse(attribute.Value, out m_bWCFHttpsViaProxy);
							    break;
						    case "WCFMaxMessageSize":
							    // Int32.Parse throws on anything that is not a valid Int32, so a
							    // bad size ends attribute processing.
							    m_iWCFMaxMessageSize = Int32.Parse(attribute.Value);
							    break;
						    case "WCFTimeOutMinutes":
							    int iTimeOutMinutes;
							    // Only a successfully parsed value replaces the timeout; otherwise
							    // the earlier one remains.
							    if (int.TryParse(attribute.Value, out iTimeOutMinutes))
								    m_iWCFTimeOutMinutes = iTimeOutMinutes;
							    break;
						    case "AutoloaderThrottlingProfile":
							    m_sAutoloaderThrottlingProfile = attribute.Value;
							    break;
						    case "EnablePKManagementOnTerminalServers":
							    bool.TryParse(attribute.Value, out m_bEnablePKManagementOnTerminalServers);
							    break;
						    case "DaysToKeepPKThatIsNotBeingUsedOnTerminalServers":
							    // A failed parse sets the retention period to 0 days.
							    int.TryParse(attribute.Value, out m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers);
							    break;
						    case "UpdateNativeImages":
							    bool updateNativeImages = false;
							    bool.TryParse(attribute.Value, out updateNativeImages);
							    UpdateNativeImages = updateNativeImages;
							    break;
						    case "BypassNativeImageVersioning":
							    bool bypassVersioning = false;
							    bool.TryParse(attribute.Value, out bypassVersioning);
							    BypassNativeImageVersioning = bypassVersioning;
							    break;
						    case "UseSCCM":
							    bool useSccm = false;
							    bool.TryParse(attribute.Value, out useSccm);
							    UseSCCM = useSccm;
							    break;
						    case "SCCMExceptionFiles":
							    // Reset our in memory lists
							    SccmExceptionFiles = new List<string>();
							    SccmExceptionFilePatterns = new List<string>();
							    // Because both lists were just recreated, the last
							    // SCCMExceptionFiles attribute replaces earlier ones instead of
							    // merging with them.
							    ProcessExceptionFileNode(attribute.Value);
							    break;
						    case "UsePKPatchFiles":
							    // Boolean.Parse throws on invalid text. A true value is then
							    // cleared on systems whose OS major version is below 6.
							    UsePKPatchFiles = Boolean.Parse(attribute.Value);
							    if (UsePKPatchFiles)
							    {
								    // only supported on 2008 or above.
								    if (Environment.OSVersion.Version.Major < 6)
									    UsePKPatchFiles = false;
							    }
							    break;
                            case "DisplayGenericErrorMessage":
                                DisplayGenericErrorMessage = Boolean.Parse(attribute.Value);
                                break;
                            case "GenericErrorMessageText":
								GenericErrorMessageText = attribute.Value;
								// Turns the two-character text backslash-n into a real newline, so
								// "Line1\nLine2" in the config becomes two lines.
								GenericErrorMessageText = GenericErrorMessageText.Replace("\\n", "\n");
                                break;
							case "ProcessPerformanceData":
								bool enabled = false;
								if (bool.TryParse(attribute.Value, out enabled))
									m_bProcessPerformanceData = enabled;
								break;
							case "PerformanceDataURL":
								if (!string.IsNullOrEmpty(attribute.Value))
									m_sPerformanceDataURL = attribute.Value;
								break;
							// Both spellings set the same branding flag, and unparsable text
							// leaves it unchanged.
							case "HideFENMEROLogo":
							case "HideFenmeroLogo":
								bool hideFenmeroLogo = false;
								if (bool.TryParse(attribute.Value, out hideFenmeroLogo))
									BrandingConfiguration.HideFenmeroLogo = hideFenmeroLogo;
								break;
						    case "ShowCancelButton":
							    // The true initializer does not survive a failed parse, because
							    // bool.TryParse sets its out value to false; invalid text
							    // therefore sets ShowCancelButton to false.
							    bool showCancelButton = true;
							    bool.TryParse(attribute.Value, out showCancelButton);
							    ShowCancelButton = showCancelButton;
							    break;
						    case "ValidateCacheTotalFileSize":
							    // Guarded by the TryParse result, so bad text keeps the current
							    // value, unlike the unguarded cases above.
							    bool validateCacheTotalFileSize = false;
							    if (bool.TryParse(attribute.Value, out validateCacheTotalFileSize))
								    ValidateCacheTotalFileSize = validateCacheTotalFileSize;
							    break;
						    case "SkipImages":
							    bool skipImages = false;
							    if (bool.TryParse(attribute.Value, out skipImages))
								    SkipImages = skipImages;
							    break;
                        case "CPFRulesSkipCacheOnly":
                                bool cpfSkipCacheOnly = false;
                                if (bool.TryParse(attribute.Value, out cpfSkipCacheOnly))
                                    CPFRulesSkipCacheOnly = cpfSkipCacheOnly;
							    break;
						case "ExtractToClientTempDirectory":
							bool extractToClientTemp = false;
							if (bool.TryParse(attribute.Value, out extractToClientTemp))
								ExtractToClientTempDirectory = extractToClientTemp;
							break;
					}
				}
			}
		}

		/// <summary>
		/// Splits a pipe-delimited list, trims and lower-cases each entry, and sorts entries into
		/// exact names or anchored regex patterns. It appends to the current lists, which
		/// ProcessNode recreates just before calling it.
		/// </summary>
		private void ProcessExceptionFileNode(string exceptionFiles)
		{
			if (!string.IsNullOrEmpty(exceptionFiles))
			{
				// The file has a pipe (|) delimiter, so we have to split it
				foreach (string fileName in exceptionFiles.Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries))
				{
					// Wildcards become regex after escaping. For example, "*.LOG" is lower-cased
					// to "*.log", escaped to "\*\.log", and turned into "^.*\.log$"; a "?" becomes
					// "." so it matches exactly one character.
					string processedFileName = fileName.Trim().ToLower();

					// If the file name contains a * or ?, we need to parse it out further
					if (processedFileName.IndexOf('*') > -1 || processedFileName.IndexOf('?') > -1)
						SccmExceptionFilePatterns.Add("^" + Regex.Escape(processedFileName).Replace("\\*", ".*").Replace("\\?", ".") + "$");
					else
						SccmExceptionFiles.Add(processedFileName);
				}
			}
		}

		/// <summary>
		/// Returns true only when both the encrypted config and the IP config exist. The loop stops
		/// at the first missing file.
		/// </summary>
		private bool NewConfigFileExist(string configFileDirectory)
		{
			bool bFound = true;
			// The directory and file name are joined by plain concatenation with no separator
			// added.
			string strConfigFile = configFileDirectory + AutoloaderEncryptedConfig;

			FileInfo fi = new FileInfo(strConfigFile);
			strConfigFile = configFileDirectory + AutoloaderIPConfig;
			FileInfo fiIP = new FileInfo(strConfigFile);
			ArrayList alConfigFiles = new System.Collections.ArrayList();
			alConfigFiles.Add(fi);
			alConfigFiles.Add(fiIP);
			foreach (FileInfo cf in alConfigFiles)
			{
				if (!cf.Exists)
				{
					bFound = false;
					break;
				}
			}
			return bFound;
		}

		/// <summary>
		/// Sorts an archive path by suffix using case-sensitive regexes, so ".ZIP" comes back
		/// Invalid.
		/// </summary>
		private UnZipType ValidateUnZipFileName(string fullpath)
		{
			// The name keeps its leading backslash. A path with no backslash makes LastIndexOf
			// return -1, and Substring then throws.
			string fileName = fullpath.Substring(fullpath.LastIndexOf("\\"));
			//.zip$
			Regex regexZipExpressionRG = new Regex(@".+\.zip$");
			//.zip.b64$
			Regex regexZipb64ExpressionRG = new Regex(@".+\.zip\.b64$");
			//.zip.b64.digit$
			Regex regexZipb64ChunkExpressionRG = new Regex(@".+\.zip\.b64\.[0-9]+$");
			//.zip.digit$
			Regex regexZipChunkExpressionRG = new Regex(@".+\.zip\.[0-9]+$");
			//.zip.manual.digit$
			Regex regexZipChunkManualExpressionRG = new Regex(@".+\.zip\.manual.[0-9]+$");

			Match matchZip = regexZipExpressionRG.Match(fileName);
			Match matchZipb64 = regexZipb64ExpressionRG.Match(fileName);
			Match matchZipb64Chunk = regexZipb64ChunkExpressionRG.Match(fileName);
			Match matchZipChunk = regexZipChunkExpressionRG.Match(fileName);
			Match matchZipChunkManual = regexZipChunkManualExpressionRG.Match(fileName);

			// Checked in order. "pkg.zip.b64.3" fails the first two tests and returns
			// UnZipUnBase64Chunk, "pkg.zip.3" or "pkg.zip.manual.3" returns UnZipChunk, and
			// anything else is Invalid.
			if (matchZip.Success) return UnZipType.UnZip;
			if (matchZipb64.Success) return UnZipType.UnZipUnBase64;
			if (matchZipb64Chunk.Success) return UnZipType.UnZipUnBase64Chunk;
			if (matchZipChunk.Success || matchZipChunkManual.Success) return UnZipType.UnZipChunk;

			return UnZipType.Invalid;
		}

		/// <summary>
		/// Walks a directory tree and sets every file's attributes to Normal, which clears
		/// read-only among others. Any exception ends the walk at that level and is swallowed, so
		/// later entries may be left unchanged.
		/// </summary>
		private void RecurseDirectoryMakingAllFilesWritable(string DirectoryPath)
		{
			if (!Directory.Exists(DirectoryPath))
				return;

			try
			{
				// Appending the separator lets each file's path be rebuilt below as directory plus
				// name.
				if (DirectoryPath[DirectoryPath.Length - 1] != Path.DirectorySeparatorChar)
					DirectoryPath += Path.DirectorySeparatorChar;
				string[] Files = Directory.GetFileSystemEntries(DirectoryPath);
				foreach (string file in Files)
				{
					if (Directory.Exists(file))
						RecurseDirectoryMakingAllFilesWritable(file);
					else
					{
						if (File.Exists(DirectoryPath + Path.GetFileName(file)))
							File.SetAttributes(DirectoryPath + Path.GetFileName(file), FileAttributes.Normal);
					}
				}
			}
			catch { }
			return;
		}

		private void UnZipChunk(string source, string destination)
		{
			string zipSource = source;
			PostMessageToLogFile(" Start ReChunking " + source, "AutoloaderLib.UnZipChunk");
			// Joins all numbered chunks into a single zip under the destination and returns its
			// path.
			zipSource = GetAllChunk(source, destination, false);

			PostMessageToLogFile(" Start UnZipping " + zipSource, "AutoloaderLib.UnZipChunk");
			// Attributes in the destination tree are reset before the archive's entries are
			// extracted over it.
			RecurseDirectoryMakingAllFilesWritable(destination);
			QuickZip.Unzip(zipSource, destination, true, true, true, new string[] { "*" });

			// Only the rebuilt zip is deleted here; the chunk files at the source stay where they
			// are.
			if (File.Exists(zipSource))
				File.Delete(zipSource);

			PostMessageToLogFile(" UnZipping " + zipSource + " --> Success ", "AutoloaderLib.UnZipChunk");
		}

		/// <summary>
		/// Concatenates a numbered chunk series into one zip in destination, decoding each chunk
		/// from base64 when asked. Reading starts at the given chunk and stops at the first number
		/// with no file.
		/// </summary>
		private string GetAllChunk(string fullpath, string destination, bool base64)
		{
			int numRead;
			byte[] bytes;
			StringBuilder fileBuff = new StringBuilder();

			string chunkFileName = fullpath;
			// Strips the chunk number: "C:\in\pkg.zip.1" gives "C:\in\pkg.zip", and in base64 mode
			// "C:\in\pkg.zip.b64.1" gives "C:\in\pkg.zip.b64".
			string destinationFileName = fullpath.Substring(0, fullpath.LastIndexOf("."));

			string zipFileName;
			if (base64)
			{
				// Base64 mode also strips ".b64", so the output is named "pkg.zip" in both modes.
				zipFileName = destinationFileName.Substring(0, destinationFileName.LastIndexOf("."));
			}
			else
			{
				zipFileName = destinationFileName;
			}
			// Keeps the leading backslash of the name. With destination "D:\out", the output is
			// "D:\out\pkg.zip", so destination needs no trailing separator.
			zipFileName = destination + zipFileName.Substring(destinationFileName.LastIndexOf("\\"));
			FileInfo fi = new FileInfo(chunkFileName);
			FileInfo fiZip = new FileInfo(zipFileName);
			DirectoryInfo fdi = new DirectoryInfo(fiZip.DirectoryName);
			// Creates the output folder if needed. Create() truncates any existing zip of the same
			// name, so chunk bytes are never appended to an old archive.
			if (!fdi.Exists) fdi.Create();
			using (FileStream outFile = fiZip.Create())
			{
				int reChunkCnt = 1;
				byte[] rechunkBytes = null;
				if (base64)
					fileBuff = new StringBuilder();
				// The counter starts at 1 whatever the first file's number is, so the second file
				// read is always ".2", then ".3", and so on until one is missing.
				while (fi.Exists)
				{
					if (base64)
					{
						// Each chunk is decoded on its own and the buffer is cleared afterward, so
						// every chunk file must be complete base64 by itself.
						fileBuff.Append(File.ReadAllText(chunkFileName));
						if (fileBuff.Length > 0)
						{
							rechunkBytes = Convert.FromBase64String(fileBuff.ToString());
							fileBuff.Length = 0;
						}
						outFile.Write(rechunkBytes, 0, rechunkBytes.Length);
					}
					else if (fi.Length <= 32 * 1024 * 1024)
					{
						// Chunks of up to 32 MiB are read whole. Larger ones take the branch below
						// and are copied through a 32 MiB buffer, so a single read never exceeds
						// that size.
						rechunkBytes = File.ReadAllBytes(chunkFileName);
						outFile.Write(rechunkBytes, 0, rechunkBytes.Length);
					}
					else
					{
						using (FileStream chunkFile = new FileStream(fi.FullName, FileMode.Open))
						{
							bytes = new byte[32 * 1024 * 1024];

							while ((numRead = chunkFile.Read(bytes, 0, bytes.Length)) > 0)
							{
								outFile.Write(bytes, 0, numRead);
							}
						}
					}

					// Pre-increment gives the next number before the name is built.
					chunkFileName = destinationFileName + "." + ++reChunkCnt;
					fi = new FileInfo(chunkFileName);
				}
			}
			return zipFileName;
		}

		private void UnZipUnBase64Chunk(string source, string destination, IAutoloaderThread oAlStatus)
		{
			string zipSource = source;
			PostMessageToLogFile(" Start UnZipping " + source, "AutoloaderLib.UnZipUnBase64Chunk");
			// Rebuilds the zip from the base64 chunk series, decoding chunk by chunk, then
			// extracts it the same way as UnZipChunk.
			zipSource = GetAllChunk(source, destination, true);

			RecurseDirectoryMakingAllFilesWritable(destination);
			QuickZip.Unzip(zipSource, destination, true, true, true, new string[] { "*" });

			FileInfo fi = new FileInfo(zipSource);

			if (fi.Exists)
				fi.Delete();
			fi = null;


			PostMessageToLogFile(" UnZipping " + source + " --> Success ", "AutoloaderLib.UnZipUnBase64Chunk");
		}

		/// <summary>
		/// Appends one ConfiguratorStruct for each local configurator row, joined to its current
		/// version. It returns false and logs if opening or querying fails.
		/// </summary>
		private bool GetLocalConfigurators(ArrayList alLocalConfigurators, int LocalCenterpointVersion)
		{
			bool bReturn = false;
			DbCommand command = null;
			DbDataReader reader = null;
			DbConnection dbConnection = null;

			// Databases with a version above 113 have the secondary name and class columns, so
			// they are only selected then. For version 113 or lower the secondary fields are set
			// to empty strings.
			bool bExtendConfigurators = LocalCenterpointVersion > 113;

			try
			{
				dbConnection = DBFactory.GetConnection(m_eDataProviderType, this.Connection_String);
				dbConnection.Open();

				string strSQL = "SELECT Configurators.ConfiguratorID, Configurators.ConfiguratorName, Versions.VersionID, Versions.Version, Versions.WorkingPath, Versions.PKVersion";
				if (bExtendConfigurators)
				{
					strSQL += ", Configurators.SecondaryConfiguratorName, Configurators.SecondaryClassName";
				}
				strSQL += " FROM Configurators INNER JOIN Versions ON Configurators.CurrentVersion = Versions.VersionID";
				
				command = DBFactory.GetCommand(m_eDataProviderType, strSQL, dbConnection);
				command.CommandType = CommandType.Text;
				reader = command.ExecuteReader();
				// Set as soon as the query runs, so a result with no rows still counts as success.
				bReturn = true;
				while (reader.Read())
				{
					ConfiguratorStruct NewUpgrade = new ConfiguratorStruct();
					// A row is kept only if all six core columns, 0 through 5, are non-null; a
					// null in any of them drops the row without logging.
					if (!reader.IsDBNull(0))
					{
						NewUpgrade.ConfiguratorID = reader.GetGuid(0);
						if (!reader.IsDBNull(1))
						{
							NewUpgrade.ConfiguratorName = reader.GetString(1);
							if (!reader.IsDBNull(2))
							{
								NewUpgrade.ConfiguratorVersionID = reader.GetGuid(2);
								if (!reader.IsDBNull(3))
								{
									NewUpgrade.ConfiguratorVersion = reader.GetInt32(3);
									if (!reader.IsDBNull(4))
									{
										NewUpgrade.WorkingPath = reader.GetString(4);
										if (!reader.IsDBNull(5))
										{
											NewUpgrade.PKVersion = reader.GetInt32(5);

											//For new configurators
											if (bExtendConfigurators && !reader.IsDBNull(6))
											{
												NewUpgrade.SecondaryConfiguratorName = reader.GetString(6);
											}
											else
											{
												NewUpgrade.SecondaryConfiguratorName = string.Empty;
											}
											if (bExtendConfigurators && !reader.IsDBNull(7))
											{
												NewUpgrade.SecondaryClassName = reader.GetString(7);
											}
											else
											{
												NewUpgrade.SecondaryClassName = string.Empty;
											}

											alLocalConfigurators.Add(NewUpgrade);
										}
									}
								}
							}
						}
					}
				}
				if (!bReturn)
				{
					oLogUtil.PostMessage("Failed to get local Configurators list", "AutoloaderLib.GetLocalConfigurators");
				}
			}
			catch (Exception e)
			{
				// Rows read before the exception stay in the caller's list even though false is
				// returned.
				bReturn = false;
				oLogUtil.PostMessage("Failed to get local Configurators list: " + e.Message, "AutoloaderLib.GetLocalConfigurators");
			}
			finally
			{
				dbConnection.Close();
			}
			return bReturn;
		}

		/// <summary>
		/// Fetches the server's configurator list and appends one entry per record to the caller's
		/// list. It returns false when the session is invalid, and that case is not logged.
		/// </summary>
		private bool GetServerConfigurators(ArrayList alServerConfigurators, Guid UserID)
		{
			if (m_oDataAccessModule == null)
				InitDataAccessModule();

			if (!IsSessionIdValid())
				return false;

			string[] serverConfigurators = null;
			AutoloaderReturnCode eReturnCode = m_oDataAccessModule.GetServerConfigurators(out serverConfigurators, UserID, UpdateServer, SessionID);
			if (eReturnCode == AutoloaderReturnCode.Success && serverConfigurators != null)
			{
				// The server returns a flat string array with 8 fields per configurator. 16
				// strings give 2 entries, and a leftover partial record, as in 17 strings, is
				// dropped by the integer division.
				for (int i = 0; i < serverConfigurators.Length / 8; i++)
				{
					ConfiguratorStruct NewUpgrade = new ConfiguratorStruct();

					// new Guid and int.Parse throw on a malformed field; there is no catch here.
					NewUpgrade.ConfiguratorID = new Guid(serverConfigurators[i * 8]);
					NewUpgrade.ConfiguratorName = serverConfigurators[i * 8 + 1];
					NewUpgrade.ConfiguratorVersionID = new Guid(serverConfigurators[i * 8 + 2]);
					// Server values go into the New-version fields, while GetLocalConfigurators
					// fills ConfiguratorVersion and PKVersion, so the two lists can be compared.
					NewUpgrade.ConfiguratorNewVersion = int.Parse(serverConfigurators[i * 8 + 3]);
					NewUpgrade.WorkingPath = serverConfigurators[i * 8 + 4];
					NewUpgrade.PKNewVersion = int.Parse(serverConfigurators[i * 8 + 5]);
					NewUpgrade.SecondaryConfiguratorName = serverConfigurators[i * 8 + 6];
					NewUpgrade.SecondaryClassName = serverConfigurators[i * 8 + 7];
					alServerConfigurators.Add(NewUpgrade);
				}

				return true;
			}
			else
			{
				oLogUtil.PostMessage("Failed to get latest centerpoint database version from server " + UpdateServer, "AutoloaderLib.GetServerConfigurators");
				return false;
			}
		}

		private bool GetAutheticationTicket(ref string ticket)
		{
			if (m_oDataAccessModule == null)
				InitDataAccessModule();
			bool bReturn = true;
			AutoloaderReturnCode iResult = m_oDataAccessModule.GetAuthenticationTicket(ref ticket, UpdateServer, SessionID);
			// A success code paired with an empty ticket still counts as failure.
			if (iResult != AutoloaderReturnCode.Success || string.IsNullOrEmpty(ticket))
			{
				oLogUtil.PostMessage("Failed to get Authentication Ticket from server " + UpdateServer, "AutoloaderLib.GetAutheticationTicket");
				bReturn = false;
			}
			return bReturn;
		}

		/// <summary>
		/// Replaces AutoloaderFiles with the server's file names, upper-cased and with empty names
		/// skipped. The returned flag and the list are filled independently.
		/// </summary>
		private bool GetAutoloaderFiles()
		{
			if (m_oDataAccessModule == null)
				InitDataAccessModule();

			bool bReturn = true;
			AutoloaderFiles = new List<string>();

			AutoloaderReturnCode iResult = m_oDataAccessModule.GetListOfAutoloaderFilesWithVersions(out arAutoloaderFiles, out arAutoloaderFileVersions, UpdateServer, SessionID);

			if (iResult != AutoloaderReturnCode.Success || arAutoloaderFiles == null || arAutoloaderFileVersions == null)
			{
				oLogUtil.PostMessage("Failed to get the list of autoloader files and versions from server " + UpdateServer, "AutoloaderLib.GetAutoloaderFiles");
				bReturn = false;
			}

			// The list is still filled from any non-null name array, even when the call reported
			// failure and false will be returned.
			if (arAutoloaderFiles != null)
			{
				for (int i = 0; i < arAutoloaderFiles.Length; i++)
				{
					if (!string.IsNullOrEmpty(arAutoloaderFiles[i]))
					{
						AutoloaderFiles.Add(arAutoloaderFiles[i].ToUpper());
					}
				}
			}

			return bReturn;
		}

		/// <summary>
		/// Hashes a file's contents with m_oMD5 and returns the digest as lowercase hex, two digits
		/// per byte. For example, bytes 0x0A and 0xFF become "0aff", and a 16-byte digest gives 32
		/// characters.
		/// </summary>
		public string GenerateHashValue(string FileName)
		{
			byte[] HashArray;
			using (System.IO.Stream s = System.IO.File.OpenRead(FileName))
			{
				HashArray = m_oMD5.ComputeHash(s);
			}

			System.Text.StringBuilder sb = new System.Text.StringBuilder(HashArray.Length);
			for (int i = 0; i < HashArray.Length; ++i)
				sb.Append(HashArray[i].ToString("x2"));
			return sb.ToString();
		}

		/// <summary>
		/// Returns the CultureName of every Localizations row. On any error it logs and returns the
		/// names read so far, which may be none.
		/// </summary>
		private List<string> GetInstalledLocalizations()
		{
			List<string> installedLocalizations = new List<string>();

			try
			{
				using (DbConnection dbConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
				{
					using (DbCommand dbCommand = DBFactory.GetCommand(m_eDataProviderType))
					{
						dbConnection.Open();
						string strSQL = "SELECT CultureName from Localizations";
						dbCommand.Connection = dbConnection;
						dbCommand.CommandText = strSQL;
						dbCommand.CommandType = CommandType.Text;

						using (DbDataReader reader = dbCommand.ExecuteReader())
						{
							while (reader.Read())
							{
								installedLocalizations.Add(reader.GetString(0));
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				oLogUtil.PostMessage("Failed to get installed localizations list: " + e.Message, "AutoloaderLib.GetInstalledLocalizations");
			}

			return installedLocalizations;
		}

		/// <summary>
		/// Counts files in the same folder named like the given file plus a numeric extension, and
		/// sums their sizes. For "pkg.zip", "pkg.zip.1" and "PKG.ZIP.2" both count, while
		/// "pkg.zip.b64" does not.
		/// </summary>
		private void GetFileChunkInfo(string filePath, out int chunks, out int totalFileSize)
		{
			string file = Path.GetFileName(filePath);
			FileInfo f = new FileInfo(filePath);
			chunks = 0;
			totalFileSize = 0;

			foreach (string s in Directory.GetFiles(f.Directory.ToString()))
			{
				FileInfo fi = new FileInfo(s);
				string test = Path.GetFileNameWithoutExtension(fi.Name);
				decimal testExtension;
				// Path.GetFileNameWithoutExtension("pkg.zip.3") gives "pkg.zip". Then
				// decimal.TryParse(".3") succeeds, so any extension that parses as a number
				// counts.
				if (file.ToLower() == test.ToLower() && decimal.TryParse(fi.Extension, out testExtension))
				{
					chunks++;
					// Convert.ToInt32 throws an OverflowException for a single chunk larger than
					// Int32.MaxValue bytes.
					totalFileSize = totalFileSize + Convert.ToInt32(fi.Length);
				}
			}
		}

		/// <summary>
		/// Builds a new data access manager from the current settings and then runs
		/// InitializeVersioning. Each call replaces the existing module.
		/// </summary>
		private void InitDataAccessModule()
		{
			m_oDataAccessModule = new DataAccessManager();
			m_oDataAccessModule.Init(GetWebServers(), SecureService, m_bDataCacheEnabled, m_sDataCacheDirectory,
				m_sGlobalCacheLocation, m_sGlobalCacheUser, m_sGlobalCachePassword, m_sGlobalCacheDomain, m_bInternalUser, m_bGlobalCacheEnabled,
				m_bWCFHttpsViaProxy, m_iWCFMaxMessageSize, m_iWCFTimeOutMinutes);
			InitializeVersioning();
		}

        private List<string> GetWebServers()
        {
            // Only RemoteServer1 is passed to the data access manager; the WebHostingServer
            // entries gathered by ProcessNode are not part of this list.
            List<string> List = new List<string>();
            List.Add(RemoteServer1);
            return List;
        }

        /// <summary>
        /// Checks to see if all branded PKs are download in the working directory.
        /// </summary>
        public bool IsPKExist(string workingPath, int pkVersion, BrandVersionList PKBrandVersions, out BrandVersionList MissingBrands, List<int> BrandsToCheck)
        {
            MissingBrands = null;

            bool bReturn = false;
            // With RootDirectory "C:\App", workingPath "Cfg" and pkVersion 12, the path is
            // "C:\App\Cfg\pk12", and either ParadigmPlus.mdb or ParadigmPlus.db3 satisfies the
            // check.
            string pkPath = RootDirectory + "\\" + workingPath + "\\pk" + pkVersion.ToString();
            bReturn = File.Exists(pkPath + "\\ParadigmPlus.mdb") || File.Exists(pkPath + "\\ParadigmPlus.db3");
            if (bReturn)
            {
                // Brand folders are only checked when the base PK exists. If the base is missing,
                // false is returned and MissingBrands stays null.
                List<BrandVersion> accessibleBrandVersions = GetAccessibleBrandVersions(PKBrandVersions, (BrandsToCheck != null), BrandsToCheck);
                foreach (BrandVersion brandVersion in accessibleBrandVersions)
                {
                    // BrandID 0 is skipped; every other accessible brand needs its own subfolder
                    // with one of the two database files, and each missing brand is collected.
                    if (brandVersion.BrandID != 0)
                    {
                        //check for *.mdb or *.db3 SQLite
                        if ((!File.Exists(pkPath + "\\" + brandVersion.BrandName + "\\ParadigmPlus.mdb"))
                            && (!File.Exists(pkPath + "\\" + brandVersion.BrandName + "\\ParadigmPlus.db3")))
                        {
                            bReturn = false;
                            if (MissingBrands == null)
                            {
                                MissingBrands = new BrandVersionList();
                            }
                            MissingBrands.Add(brandVersion);
                        }
                    }
                }
            }
            return bReturn;
        }

        public bool IsPKExistForBrand(string workingPath, BrandVersion PKBrandVersion, int iPKVersionToCheck)
        {
            string pkPath = RootDirectory + "\\" + workingPath + "\\pk" + iPKVersionToCheck.ToString();
            // An empty brand name checks the base PK folder instead of a brand subfolder.
            if (PKBrandVersion.BrandName != string.Empty)
            {
                    pkPath +=  "\\" + PKBrandVersion.BrandName;
            }
            bool bReturn = File.Exists(pkPath + "\\ParadigmPlus.mdb") || File.Exists(pkPath + "\\ParadigmPlus.db3");
            return bReturn;

        }

        /// <summary>
        /// Compares the PK folder on disk with the Versions row for versionID and repairs any
        /// mismatch. It returns true only when the folder exists, the row's PKVersion equals
        /// pkVersion, and no accessible brand folder is missing.
        /// </summary>
        public bool IsPKExist(Guid versionID, string workingPath, int pkVersion, BrandVersionList PKBrandVersions, out BrandVersionList MissingBrands, List<int> BrandsToCheck)
        {
            MissingBrands = null;

            bool bReturnedValue = false;
            string pkPath = RootDirectory + "\\" + workingPath + "\\pk" + pkVersion.ToString();
            bReturnedValue = File.Exists(pkPath + "\\ParadigmPlus.mdb") || File.Exists(pkPath + "\\ParadigmPlus.db3");

            // The version ID is inserted into the SQL text directly, so the query matches on its
            // Guid string form.
            string strSQL = "SELECT PKVersion, VersionID FROM Versions WHERE VersionID = '" + versionID + "'";
            DbConnection dbConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
            dbConnection.Open();
            DbDataAdapter dataAdapter = DBFactory.GetDataAdapter(m_eDataProviderType, strSQL, dbConnection);
            DBFactory.GetCommandBuilder(m_eDataProviderType, dataAdapter);
            DataSet dataSet = new DataSet();
            dataAdapter.Fill(dataSet);

            bool bPKVersionOK = false;
            // A match needs exactly one row with a non-null PKVersion equal to pkVersion; a stored
            // 11 against a requested 12 fails.
            if (dataSet.Tables[0].Rows.Count == 1 && dataSet.Tables[0].Rows[0][0] != System.DBNull.Value && Convert.ToInt32(dataSet.Tables[0].Rows[0][0]) == pkVersion)
            {
                bPKVersionOK = true;
            }

            bool bIsPKtheRightVersion = false;
            // Files present with a matching row pass. Files present without a matching row cause
            // the whole PK folder to be deleted, with errors ignored. A matching row with no files
            // on disk is deleted from Versions.
            if (bReturnedValue && bPKVersionOK != false)
                bIsPKtheRightVersion = true;
            else if (bReturnedValue && !bPKVersionOK)
            {
                //Delete the PK directory; because it is not in the right version.
                try
                {
                    DirectoryInfo f = new DirectoryInfo(pkPath);
                    f.Delete(true);
                }
                catch
                {
                }
            }
            else if (!bReturnedValue)
            {
                if (bPKVersionOK)
                {
                    //If PK does not exist on the disk, remove the version record.
                    dataSet.Tables[0].Rows[0].Delete();
                    // Update sends the row deletion to the database through the adapter set up
                    // with the command builder above.
                    dataAdapter.Update(dataSet);
                }
            }

            // The connection is closed before the brand scan, which only reads the file system.
            dbConnection.Close();
            if (bIsPKtheRightVersion)
            {
                List<BrandVersion> accessibleBrandVersions = GetAccessibleBrandVersions(PKBrandVersions, (BrandsToCheck != null), BrandsToCheck);
                foreach (BrandVersion brandVersion in accessibleBrandVersions)
                {
                    if (brandVersion.BrandID != 0)
                    {
                        //Check for either *.mdb or *.db3 SQLite
                        if ((!File.Exists(pkPath + "\\" + brandVersion.BrandName + "\\ParadigmPlus.mdb"))
                                && (!File.Exists(pkPath + "\\" + brandVersion.BrandName + "\\ParadigmPlus.db3")))
                        {
                            // The result is cleared when the first missing brand creates the list,
                            // so any missing brand makes the method return false.
                            if (MissingBrands == null)
                            {
                                bIsPKtheRightVersion = false;
                                MissingBrands = new BrandVersionList();
                            }
                            MissingBrands.Add(brandVersion);
                        }
                    }
                }
            }
            return bIsPKtheRightVersion;
        }
	}
}
