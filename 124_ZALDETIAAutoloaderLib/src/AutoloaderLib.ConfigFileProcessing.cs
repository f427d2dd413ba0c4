/*
 * Copies the attributes of a configuration XML element into this object's settings and classifies
 * and unpacks downloaded archive files. ProcessConfigFileNode maps each known attribute name onto
 * a field, property or shared settings object. For SCCMExceptionFiles it first creates new lists
 * and then calls ProcessExceptionFileNode, which sorts each entry into an exact-name list or an
 * anchored regex list. NewConfigFileExist checks that both required config files are present, and
 * ValidateUnZipFileName picks an unzip strategy from a file name's suffix. UnZipChunk rebuilds a
 * chunked archive, clears read-only attributes in the target folder so extraction can overwrite
 * files, unzips, and deletes the rebuilt archive.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.IO;
using System.Net.NetworkInformation;
using System.Text.RegularExpressions;
using System.Timers;
using System.Windows.Forms;
using System.Xml;

using System.Web.Services;
using System.Web.Services.Protocols;
using ZALDETIA.WebDav;
using Ionic;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// The core class of the Autoloader .  This is a reuseable object and is UI agnostic.
    /// </summary>
    /// <remarks></remarks>
    public partial class AutoloaderLib
    {
        /// <summary>
        /// Reads every attribute of one element and stores the settings it knows; unknown attribute
        /// names fall through the switch and are ignored. Settings held in lists, such as
        /// WebHostingServer and CustomDBName, accumulate if this is called for several elements.
        /// Scalar settings are overwritten, so the last element processed wins.
        /// </summary>
        private void ProcessConfigFileNode(System.Xml.XmlNode node)
        {
            // Scratch result shared by the TryParse cases below; each case that uses it either
            // resets it or lets TryParse overwrite it.
            bool bTempResult = false;

            // Only element nodes carry attributes here; comments, text and other node types are
            // skipped.
            if (node.NodeType == XmlNodeType.Element)
            {
                // Attribute order decides which value wins when two names map to one field, for
                // example WriteManifestDebugXmlFiles and VerboseDebugging.
                foreach (XmlNode childNode in node.Attributes)
                {
                    string childNodeName = childNode.Name;
                    // Cases using bool.Parse, int.Parse, Convert.ToInt32 or an unguarded
                    // Enum.Parse throw on a malformed value, and the catch below turns that into a
                    // logged, rethrown error.
                    try
                    {
                        switch (childNodeName)
                        {
                            case "SystemToLaunchAfterRunning":
                                SystemToLaunchAfterRunning = childNode.Value;
                                break;
                            case "RemoteServer1":
                                RemoteServer1 = childNode.Value;
                                break;
                            case "WebHostingServer":
                                string sWebHostingServer = childNode.Value;
                                // Each WebHostingServer attribute appends one entry with no
                                // duplicate check, so the list grows across elements and calls.
                                m_alWebHostingServers.Add(sWebHostingServer);
                                break;
                            case "SecureService":
                                SecureService = childNode.Value;
                                break;
                            case "AutoloaderService":
                                AutoloaderService = childNode.Value;
                                break;
                            case "SkipAutoloader":
                                SkipAutoloader = bool.Parse(childNode.Value);
                                break;
                            case "AlwaysAcceptAvailableUpdate":
                                AlwaysAcceptAvailableUpdate = bool.Parse(childNode.Value);
                                break;
                            case "AllowConversionOfCenterpointDatabase":
                                m_bAllowConversionOfCenterpointDatabase = bool.Parse(childNode.Value);
                                break;
                            case "SkipSkipAutoloaderDialog":
                                // When the value is not "true" or "false" (case-insensitive),
                                // TryParse writes false into the field, so a bad value clears it
                                // instead of keeping the previous setting.
                                bool.TryParse(childNode.Value, out SkipSkipAutoloaderDialog);
                                break;
                            case "SkipAutoloaderAllowRunAutoloader":
                                bool.TryParse(childNode.Value, out SkipAutoloaderAllowRunAutoloader);
                                break;
                            case "IgnoreTempDirectories":
                                bool bIgnoreTempDirectories;
                                bIgnoreTempDirectories = false;
                                bool.TryParse(childNode.Value, out bIgnoreTempDirectories);
                                IgnoreTempDirectories = bIgnoreTempDirectories;
                                break;
                            case "GlobalCacheLocation":
                                GlobalDataCacheServerInfo.GlobalCacheServer = childNode.Value;
                                break;
                            case "GlobalCacheUser":
                                GlobalDataCacheServerInfo.GlobalCacheUser = childNode.Value;
                                break;
                            case "GlobalCachePassword":
                                GlobalDataCacheServerInfo.GlobalCachePassword = childNode.Value;
                                break;
                            case "GlobalCacheDomain":
                                GlobalDataCacheServerInfo.GlobalCacheDomain = childNode.Value;
                                break;
                            case "GlobalCachePortNumber":
                                // Convert.ToInt32 throws on non-numeric text or values outside the
                                // Int32 range, which aborts processing of the remaining
                                // attributes.
                                GlobalDataCacheServerInfo.GlobalCachePortNumber = Convert.ToInt32(childNode.Value);
                                break;
                            case "GlobalCacheBasePath":
                                GlobalDataCacheServerInfo.BasePath = childNode.Value;
                                break;
                            case "GlobalCacheCDNType":
                                // Enum.Parse is case-sensitive here and is not wrapped, unlike
                                // CacheRole below, so an unknown CDN type name is logged and
                                // rethrown.
                                GlobalDataCacheServerInfo.CDNType = (CDNTypes)Enum.Parse(typeof(CDNTypes), childNode.Value);
                                break;
                            case "GlobalCacheCDNServer":
                                GlobalDataCacheServerInfo.CDNServer = childNode.Value;
                                break;
                            case "GlobalCacheCDNPathGenerationKey":
                                GlobalDataCacheServerInfo.CDNPathGenerationKey = childNode.Value;
                                break;
                            case "GlobalCacheDisabled":
                                GlobalDataCacheServerInfo.GlobalCacheDisabled = bool.Parse(childNode.Value);
                                break;
                            case "InternalUser":
                                m_bInternalUser = bool.Parse(childNode.Value);
                                break;
                            case "ApplicationName":
                                BrandingConfiguration.ApplicationName = childNode.Value;
                                break;
                            case "ApplicationLogo":
                                BrandingConfiguration.ApplicationLogo = childNode.Value;
                                break;
                            case "ApplicationIcon":
                                BrandingConfiguration.ApplicationIcon = childNode.Value;
                                break;
                            case "ProcessPKDeletes":
                                m_bProcessPKDeletes = bool.Parse(childNode.Value);
                                break;
                            case "SkipPKUpdateForMP":
                                m_SkipPKupdateForMP = bool.Parse(childNode.Value);
                                break;
                            case "UseProfileFolderForTempDir":
                                m_UseProfileFolderForTempDir = bool.Parse(childNode.Value);
                                break;
                            case "WebAuthenticationKey":
                                m_sWebAuthenticationKey = childNode.Value;
                                break;
                            case "PortFilesPath":
                                this.m_sPortsFileDirectory = childNode.Value;
                                break;
                            case "MinutesFromWarningToShutdown":
                                int.TryParse(childNode.Value, out this.m_iMinutesFromWarningToShutdownForTS);
                                break;
                            case "ForceTerminalServicesShutdown":
                                bool.TryParse(childNode.Value, out this.m_bForceTerminalServicesShutdown);
                                break;
                            case "EmailServer":
                                m_sEmailServer = childNode.Value;
                                break;
                            case "EmailFrom":
                                m_sEmailFrom = childNode.Value;
                                break;
                            case "EmailTo":
                                m_sEmailTo = childNode.Value;
                                break;
                            case "PKUpdateFailedError":
                                m_sPKUpdateFailedError = childNode.Value;
                                break;
                            case "InternalUsersDatabaseUpdateTimeFrame":
                                int iInternalUsersDatabaseUpdateTimeFrame = Convert.ToInt32(childNode.Value);
                                // Zero and negative time frames are ignored, so the existing value
                                // stays; for example, "0" leaves the field unchanged while "30"
                                // replaces it.
                                if (iInternalUsersDatabaseUpdateTimeFrame > 0)
                                {
                                    m_iInternalUsersDatabaseUpdateTimeFrame = iInternalUsersDatabaseUpdateTimeFrame;
                                }

                                break;
                            case "ExternalUsersDatabaseUpdateTimeFrame":
                                Int32 iExternalUsersDatabaseUpdateTimeFrame = Convert.ToInt32(childNode.Value);
                                if (iExternalUsersDatabaseUpdateTimeFrame > 0)
                                {
                                    m_iExternalUsersDatabaseUpdateTimeFrame = iExternalUsersDatabaseUpdateTimeFrame;
                                }

                                break;
                            case "CustomDBName":
                                // Empty values are skipped, and names are stored upper-cased so
                                // later comparisons can ignore case; repeated names are added
                                // again.
                                if (childNode.Value.Length > 0)
                                {
                                    m_lstCustomDatabaseNames.Add(childNode.Value.ToUpper());
                                }

                                break;
                            case "ExcludedLocalManifestDirectory":
                                if (childNode.Value.Length > 0)
                                {
                                    m_lstExcludedLocalManifestDirectories.Add(childNode.Value.ToUpper());
                                }

                                break;
                            case "ExcludedLocalManifestFile":
                                if (childNode.Value.Length > 0)
                                {
                                    m_lstExcludedLocalManifestFiles.Add(childNode.Value.ToUpper());
                                }

                                break;
                            case "WriteManifestDebugXmlFiles":
                            // Both attribute names drive the same flag, and an unparsable value
                            // sets it to false.
                            case "VerboseDebugging":
                                if (!bool.TryParse(childNode.Value, out m_WriteManifestDebugXmlFiles))
                                {
                                    m_WriteManifestDebugXmlFiles = false;
                                }

                                break;
                            case "UseMachineIDForCustomDBUpdates":
                                m_bUseMachineIDForCustomDBUpdates = bool.Parse(childNode.Value);
                                break;
                            case "AllowDataCaching":
                                bool.TryParse(childNode.Value, out m_bDataCacheEnabled);
                                break;
                            case "AutoloaderFailedUpdatesThatPreventLogin":
                                // An unknown section name is swallowed, leaving the previous value
                                // in place, unlike the rethrown errors of other cases.
                                try
                                {
                                    m_AutoloaderFailedUpdatesThatPreventLogin = (AutoloaderSectionsThatCanFail)Enum.Parse(typeof(AutoloaderSectionsThatCanFail), childNode.Value);
                                }
                                catch { }
                                break;
                            case "AutoloaderFailedUpdatesThatDisplayWarning":
                                try
                                {
                                    m_AutoloaderFailedUpdatesThatDisplayWarning = (AutoloaderSectionsThatCanFail)Enum.Parse(typeof(AutoloaderSectionsThatCanFail), childNode.Value);
                                }
                                catch { }
                                break;
                            case "DisableBaseCampLink":
                                if (!bool.TryParse(childNode.Value, out m_bDisableBaseCampLink))
                                {
                                    m_bDisableBaseCampLink = false;
                                }

                                break;
                            case "UpgradeButtonTimerSeconds":
                                // An unparsable value gives iInt the value 0, so the timer setting
                                // becomes 0 instead of keeping its previous value.
                                int iInt;
                                int.TryParse(childNode.Value, out iInt);
                                m_iUpgradeButtonTimer = iInt;
                                break;
                            case "CompactAndRepairCenterPointDBBeforeUpdate":
                                m_bCompactAndRepairCenterPointDBBeforeUpdate = bool.Parse(childNode.Value);
                                break;
                            case "BypassBaseCamp":
                                bool.TryParse(childNode.Value, out m_bBypassBaseCamp);
                                break;
                            case "DownloadNowButtonTimerSeconds":
                                int iDownloadNowButtonTimerSeconds;
                                // Only 5 to 30 seconds is accepted; for example, "45" or "abc"
                                // leaves the current value, while "10" replaces it.
                                if (int.TryParse(childNode.Value, out iDownloadNowButtonTimerSeconds) &&
                                    (iDownloadNowButtonTimerSeconds >= 5 &&
                                     iDownloadNowButtonTimerSeconds <= 30))
                                {
                                    m_iDownloadNowButtonTimerSeconds = iDownloadNowButtonTimerSeconds;
                                }

                                break;
                            case "DeleteObsoleteFiles":
                                DeleteObsoleteFiles = bool.Parse(childNode.Value);
                                break;
                            case "CacheRole":
                                try
                                {
                                    // Invalid role names are silently ignored and the previous
                                    // cache role is kept.
                                    m_oCacheRole = (CacheRoles)Enum.Parse(typeof(CacheRoles), childNode.Value);
                                }
                                catch { }
                                break;
                            case "WCFHttpsViaProxy":
                                bool.TryParse(childNode.Value, out m_bWCFHttpsViaProxy);
                                break;
                            case "WCFMaxMessageSize":
                                m_iWCFMaxMessageSize = int.Parse(childNode.Value);
                                break;
                            case "WCFTimeOutMinutes":
                                int iWCFTimeOutMinutes;
                                // An unparsable timeout leaves m_iWCFTimeOutMinutes unchanged;
                                // both branches end the case.
                                if (!int.TryParse(childNode.Value, out iWCFTimeOutMinutes))
                                {
                                    break;
                                }
                                else
                                {
                                    m_iWCFTimeOutMinutes = iWCFTimeOutMinutes;
                                    break;
                                }
                            case "AutoloaderThrottlingProfile":
                                m_sAutoloaderThrottlingProfile = childNode.Value;
                                break;
                            case "EnablePKManagementOnTerminalServers":
                                bool.TryParse(childNode.Value, out m_bEnablePKManagementOnTerminalServers);
                                break;
                            case "DaysToKeepPKThatIsNotBeingUsedOnTerminalServers":
                                // TryParse stores 0 in the field when the text is not an integer.
                                int.TryParse(childNode.Value, out m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers);
                                break;
                            case "UpdateNativeImages":
                                bool bUpdateNativeImages = false;
                                bool.TryParse(childNode.Value, out bUpdateNativeImages);
                                UpdateNativeImages = bUpdateNativeImages;
                                break;
                            case "UseSCCM":
                                // An unparsable value gives false, which then replaces the current
                                // UseSCCM setting.
                                bool bUseSccm = false;
                                bool.TryParse(childNode.Value, out bUseSccm);
                                this.UseSCCM = bUseSccm;
                                break;
                            case "SCCMExceptionFiles":
                                // Both lists are replaced before parsing, so
                                // ProcessExceptionFileNode always appends to empty lists. An empty
                                // attribute still clears any earlier exception entries.
                                this.SccmExceptionFiles = new List<string>();
                                this.SccmExceptionFilePatterns = new List<string>();
                                this.ProcessExceptionFileNode(childNode.Value);
                                break;
                            case "UsePKPatchFiles":
                                UsePKPatchFiles = bool.Parse(childNode.Value);
                                // A value that parses as true is overridden to false when the OS
                                // major version is below 6.
                                if (UsePKPatchFiles && System.Environment.OSVersion.Version.Major < 6) //Windows Xp does not support these
                                {
                                    UsePKPatchFiles = false;
                                }

                                break;
                            case "DisplayGenericErrorMessage":
                                DisplayGenericErrorMessage = bool.Parse(childNode.Value);
                                break;
                            case "GenericErrorMessageText":
                                GenericErrorMessageText = childNode.Value;
                                // Turns the two-character sequence backslash-n written in the XML
                                // into a real line break; for example, "Line1\nLine2" becomes two
                                // lines.
                                GenericErrorMessageText = GenericErrorMessageText.Replace(@"\n", "\n");
                                break;
                            case "ProcessPerformanceData":
                                // Each guarded case sets its target only when parsing succeeds, so
                                // a malformed value keeps the current setting.
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    m_bProcessPerformanceData = bTempResult;
                                }

                                break;
                            case "PerformanceDataURL":
                                // An empty URL is ignored so a previously configured address is
                                // not cleared.
                                if (string.IsNullOrEmpty(childNode.Value))
                                {
                                    break;
                                }

                                m_sPerformanceDataURL = childNode.Value;
                                break;
                            case "HideFENMEROLogo":
                            // Both spellings of this attribute name set the same branding flag.
                            case "HideFenmeroLogo":
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    BrandingConfiguration.HideFenmeroLogo = bTempResult;
                                }

                                break;
                            case "ShowCancelButton":
                                // The initial true does not survive a failed parse, because
                                // TryParse writes false on failure, so only a successful parse
                                // keeps this meaningful.
                                bool bShowCancelButton = true;
                                bool.TryParse(childNode.Value, out bShowCancelButton);
                                ShowCancelButton = bShowCancelButton;
                                break;
                            case "ValidateCacheTotalFileSize":
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    ValidateCacheTotalFileSize = bTempResult;
                                }

                                break;
                            case "CPFRulesSkipCacheOnly":
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    CPFRulesSkipCacheOnly = bTempResult;
                                }

                                break;
                            case "ExtractToClientTempDirectory":
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    ExtractToClientTempDirectory = bTempResult;
                                }

                                break;
                            case "SkipImages":
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    SkipImages = bTempResult;
                                }

                                break;
                            case "SkipAutoLoaderUpdateLogging":
                                bTempResult = false;
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    SkipAutoLoaderUpdateLogging = bTempResult;
                                }

                                break;
                            case "AutoPKManagementClientVersionsToKeep":
                                Int32 iKeep;
                                // A non-integer value leaves the current count unchanged; no range
                                // check is applied, so zero or negative numbers are stored as
                                // given.
                                if (!(Int32.TryParse(childNode.Value, out iKeep)))
                                {
                                    break;
                                }
                                AutoPKManagementClientVersionsToKeep = iKeep;
                                break;
                            case "AutoPKManagementRunIndependentOfPKUpdate":
                                bTempResult = false;
                                if (!(bool.TryParse(childNode.Value, out bTempResult)))
                                {
                                    break;
                                }
                                AutoPKManagementRunIndependentOfPKUpdate = bTempResult;
                                break;
                            case "SaveBaseCampFilesForXDays":
                                Int32 iSaveXDays;
                                if (!(Int32.TryParse(childNode.Value, out iSaveXDays)))
                                {
                                    break;
                                }
                                SaveBaseCampFilesForXDays = iSaveXDays;
                                break;
                            case "AlwaysCheckHashWhenCheckingForApplicationUpdates":
                                if (bool.TryParse(childNode.Value, out bTempResult))
                                {
                                    AlwaysCheckHashWhenCheckingForApplicationUpdates = bTempResult;
                                }
                                break;
                        }
                    }
                    catch (Exception exc)
                    {
                        // The attribute name is included in the log so a bad setting can be found.
                        // The rethrow stops the loop, so attributes after the failing one are not
                        // applied.
                        oLogUtil.PostMessage("An unexpected error occurred processing the " + childNodeName + " Autoloader setting: " +
                            exc.ToString(), "AutoloaderLib.ProcessNode", false);
                        throw;
                    }
                }
            }
        }

        /// <summary>
        /// Fills SccmExceptionFiles and SccmExceptionFilePatterns from a pipe-separated list; both
        /// lists must already exist, which the SCCMExceptionFiles case ensures.
        /// </summary>
        private void ProcessExceptionFileNode(string exceptionFiles)
        {
            if (string.IsNullOrEmpty(exceptionFiles))
                return;

            // RemoveEmptyEntries drops segments produced by doubled or trailing pipes. A segment
            // made only of spaces is kept and becomes an empty name after trimming.
            string[] files = exceptionFiles.Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string f in files)
            {
                // Entries are lower-cased, so callers matching against these lists need
                // lower-cased input for matches to succeed.
                string fp = f.Trim().ToLower();

                //if the expression path contains * or ? we will treat it like a wildcard
                if (fp.IndexOf('*') > -1 || fp.IndexOf('?') > -1)
                {
                    //escape the string, replace remaining * with .*, replace remaining ? with .
                    //encapsulate the pattern at the beginging and end with ^ and $
                    string pattern = @"^" + Regex.Escape(fp).Replace(@"\*", ".*").Replace(@"\?", ".") + "$";
                    // Example: "*.dll" escapes to "\*\.dll", becomes ".*\.dll", and is stored as
                    // "^.*\.dll$", which matches any name ending in .dll.
                    this.SccmExceptionFilePatterns.Add(pattern);
                }
                else
                {
                    // Names without wildcards are kept for exact, lower-case string comparison.
                    this.SccmExceptionFiles.Add(fp);
                }
            }
        }

        /// <summary>
        /// Returns true only when both the encrypted config and the IP config exist in the given
        /// directory.
        /// </summary>
        private bool NewConfigFileExist(string configFileDirectory)
        {
            bool bFilesExist = true;
            // Paths are built by plain concatenation, so configFileDirectory must already end with
            // a directory separator.
            FileInfo AutoLoaderEncryptedConfigFile = new FileInfo(configFileDirectory + AutoloaderEncryptedConfig);
            FileInfo AutoLoaderIPConfigFile = new FileInfo(configFileDirectory + AutoloaderIPConfig);

            ArrayList al = new ArrayList();
            al.Add(AutoLoaderEncryptedConfigFile);
            al.Add(AutoLoaderIPConfigFile);

            // Stops at the first missing file, since one absence is enough to return false.
            foreach (object o in al)
            {
                FileInfo fi = (FileInfo)o;
                if (fi.Exists == false)
                {
                    bFilesExist = false;
                    break;
                }
            }



            return bFilesExist;
        }

        /// <summary>
        /// Maps a file name's suffix to an UnZipType, returning Invalid when no pattern fits.
        /// Matching is case-sensitive, so ".ZIP" is Invalid.
        /// </summary>
        private UnZipType ValidateUnZipFileName(string fullpath)
        {
            // The substring starts at the last backslash and keeps it. A path with no backslash
            // makes LastIndexOf return -1, and Substring then throws.
            string fileName = fullpath.Substring(fullpath.LastIndexOf("\\"));

            Regex unzip = new Regex(@".+\.zip$");
            Regex unZipUnBase64 = new Regex(@".+\.zip\.b64$");
            Regex unZipUnBase64Chunk = new Regex(@".+\.zip\.b64\.[0-9]+$");
            Regex unZipChunk = new Regex(@".+\.zip\.[0-9]+$");
            Regex unZipManualChunk = new Regex(@".+\.zip\.manual.[0-9]+$");

            Match mUnzip = unzip.Match(fileName);
            Match mUnZipUnBase64 = unZipUnBase64.Match(fileName);
            Match mUnZipUnBase64Chunk = unZipUnBase64Chunk.Match(fileName);
            Match mUnZipChunk = unZipChunk.Match(fileName);
            Match mUnZipManualChunck = unZipManualChunk.Match(fileName);

            // Checks run from plain zip to chunk forms. Every pattern is anchored with $, so only
            // one can match. For example, "\data.zip.b64.3" fails the first two and returns
            // UnZipUnBase64Chunk.
            if (mUnzip.Success)
                return UnZipType.UnZip;

            if (mUnZipUnBase64.Success)
                return UnZipType.UnZipUnBase64;

            if (mUnZipUnBase64Chunk.Success)
                return UnZipType.UnZipUnBase64Chunk;

            // Numbered chunks and "manual" numbered chunks share the same UnZipChunk handling.
            if (mUnZipChunk.Success || mUnZipManualChunck.Success)
                return UnZipType.UnZipChunk;

            // Any name that does not end in one of the zip suffixes is reported as Invalid, not as
            // an error.
            return UnZipType.Invalid;
        }

        /// <summary>
        /// Clears attributes, including read-only, on every file below the directory, recursing
        /// into subdirectories; a missing directory is a no-op.
        /// </summary>
        private void RecurseDirectoryMakingAllFilesWritable(string DirectoryPath)
        {
            if (!Directory.Exists(DirectoryPath))
            {
                return;
            }
            // Errors are swallowed. Because the try wraps the whole loop, one failure skips the
            // rest of that directory's entries, while each recursive call has its own try.
            try
            {
                // Ensures a trailing separator so the file path built below joins correctly.
                if (DirectoryPath[DirectoryPath.Length - 1] != Path.DirectorySeparatorChar)
                {
                    DirectoryPath += Path.DirectorySeparatorChar;
                }

                foreach (string f in Directory.GetFileSystemEntries(DirectoryPath))
                {
                    if (Directory.Exists(f))
                    {
                        RecurseDirectoryMakingAllFilesWritable(f);
                    }
                    else
                    {
                        // Rebuilds the path from the directory and file name, then checks it still
                        // exists, since an entry may vanish between listing and update.
                        if (File.Exists(DirectoryPath + Path.GetFileName(f)))
                        {
                            // FileAttributes.Normal replaces all attributes, which removes
                            // read-only, hidden and system flags together.
                            File.SetAttributes(DirectoryPath + Path.GetFileName(f), FileAttributes.Normal);
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Reassembles a chunked archive, extracts it into destination, then deletes the
        /// reassembled file; progress is logged before and after.
        /// </summary>
        private void UnZipChunk(string source, string destination)
        {
            string fileToUnZip;

            fileToUnZip = source;

            PostMessageToLogFile(" Start ReChunking " + source, "AutoloaderLib.UnZipChunk", false);
            // GetAllChunk returns the path of the file to extract, and that path replaces the
            // source name for the remaining steps.
            fileToUnZip = GetAllChunk(fileToUnZip, destination, false);

            PostMessageToLogFile(" Start UnZipping " + fileToUnZip, "AutoloaderLib.UnZipChunk", false);

            // Must run before extraction so the unzip can overwrite files that are read-only in
            // the destination.
            RecurseDirectoryMakingAllFilesWritable(destination); // Make all files in the folder UnZipping to - be sure unzip can overwrite file

            // If extraction throws, the reassembled archive is not deleted and the success message
            // is not logged.
            UnzipFiles(fileToUnZip, destination);

            // Deleted only after a successful unzip, and only if it still exists.
            if (File.Exists(fileToUnZip))
            {
                File.Delete(fileToUnZip);
            }

            PostMessageToLogFile(" UnZipping " + fileToUnZip + " --> Success ", "AutoloaderLib.UnZipChunk", false);
        }

    }
}
