using System;
using System.Collections.Generic;
using System.Xml;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.Security.Cryptography;
using System.DirectoryServices;
using System.Security.Principal;

using Microsoft.Win32;

namespace ZALDETIA.AutoloaderLib
{
    #region AutoloaderLib
    /// <summary>
    /// Overview:	The point of this module is to open the manifest file on the website and cross
    ///             reference it with the file on the local file system.  It will then produce
    ///             a list of files that need to be downloaded.
    /// </summary>
    public partial class AutoloaderLib
    {
        #region Internal Methods

        private ArrayList CompareIndividualManifest(string localManifest,
                                                clsApplication remoteManifest,
                                                string rootDirectory,
                                                ref bool downloadsAvailable,
                                                bool skipAutoloaderUpdater,
                                                ref bool autoloaderUpdatesNeeded,
                                                ref string errorMessages,
                                                ref AutoloaderSectionsThatCanFail failedSections,
                                                bool updateFromCacheOnly,
                                                ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            ArrayList fileRecord = new ArrayList();
            string fileName = "unassigned";
            string fileVersion = "none";

            XmlTextReader remoteTextReader = new XmlTextReader(remoteManifest.ManifestFile, XmlNodeType.Document, null);
            remoteTextReader.XmlResolver = null;

            if (!string.IsNullOrEmpty(localManifest))
            {
                System.Collections.Hashtable dtLocalFileVersions = LocalManifestFilesToVersions(localManifest);
                bool zipped = false;

                while (remoteTextReader.Read())
                {
                    if (remoteTextReader.Name.ToLower() == "files" && remoteTextReader.HasAttributes)
                    {
                        remoteTextReader.MoveToFirstAttribute();
                        if (remoteTextReader.Name.ToLower() == "culture" && !m_alLocalizations.Contains(remoteTextReader.Value))
                        {
                            remoteTextReader.Skip();
                            continue;
                        }
                    }

                    if (remoteTextReader.NodeType == XmlNodeType.Element && remoteTextReader.Name == "ZALDETIAManifest")
                    {
                        if (remoteTextReader.MoveToAttribute("zipped"))
                        {
                            bool.TryParse(remoteTextReader.Value, out zipped);
                        }
                    }
                    else if (remoteTextReader.NodeType == XmlNodeType.Element && remoteTextReader.Name == "file")
                    {
                        if (remoteTextReader.MoveToAttribute("name"))
                        {
                            fileName = remoteTextReader.Value;
                            if ("\\check.ontheserver" == fileName.ToLower() || (UseSCCM && !this.IsSccmExceptionFile(fileName)))
                                continue;
                        }

                        if (remoteTextReader.MoveToAttribute("version"))
                            fileVersion = remoteTextReader.Value;

                        int filesize = 0;
                        int chunkNumber = 0;
                        long? chunkSize = null;
                        ZipTypes zipType = ZipTypes.Zip;

                        if (remoteTextReader.MoveToAttribute("filesize"))
                            filesize = int.Parse(remoteTextReader.Value);

                        if (remoteTextReader.MoveToAttribute("filechunk"))
                            chunkNumber = int.Parse(remoteTextReader.Value);

                        if (remoteTextReader.MoveToAttribute("filechunksize") && DoValidateCacheTotalFileSize())
                            chunkSize = long.Parse(remoteTextReader.Value);

                        if (remoteTextReader.MoveToAttribute("zip"))
                            zipType = (ZipTypes)int.Parse(remoteTextReader.Value);

                        //If BasePath exists, use it.  Otherwise, use it from the ClsApplication object
                        string basePath = string.Empty;
                        if (remoteTextReader.MoveToAttribute("basepath") && !string.IsNullOrEmpty(remoteTextReader.Value))
                            basePath = remoteTextReader.Value;
                        else
                            basePath = remoteManifest.BasePath;

                        FileStruct currentFile = new FileStruct();
                        currentFile.FileName = fileName;
                        currentFile.FileSize = filesize;
                        currentFile.FileChunk = chunkNumber;
                        currentFile.FileChunkSize = chunkSize;
                        currentFile.BasePath = basePath;
                        currentFile.Version = fileVersion;
                        currentFile.ZipType = zipType;
                        currentFile.UnversionedFile = (fileVersion == "none");
                        currentFile.FileExistsOnLocalMachine = File.Exists(rootDirectory + "\\" + fileName);

                        string strFileName = currentFile.BasePath + currentFile.FileName;
                        string strSearch = strFileName.Substring(strFileName.LastIndexOf("\\"));
                        switch (currentFile.ZipType)
                        {
                            case ZipTypes.Zip:
                                strSearch += ".zip.";
                                break;
                            case ZipTypes.Compression:
                                strSearch += ".cmp.";
                                break;
                            case ZipTypes.GZip:
                                strSearch += ".gz.";
                                break;
                        }

                        bool add = (fileVersion == "none" && !File.Exists(rootDirectory + "\\" + fileName)) ||
                                    (fileVersion != "none" && !dtLocalFileVersions.ContainsKey(currentFile.FileName.ToLower())) ||
                                    (fileVersion != "none" && fileVersion != ((string)dtLocalFileVersions[currentFile.FileName.ToLower()]));

                        // if we should check the cache           (running from service)      (we don't know if any files are out of date)              (we know all files are good and this is only doing a cache check)
                        bool checkCache = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache) || (add == true && !SkipManifestCacheCheck && (RunningFromService || !downloadsAvailable || updateFromCacheOnly));
                        bool downloadFile = false;

                        System.Collections.Generic.List<string> errorMessageList = new System.Collections.Generic.List<string>();

                        if (checkCache &&
                            (this.m_oDataAccessModule.IsCacheDataValid(strFileName, strSearch, currentFile.FileChunk, currentFile.Version, currentFile.FileChunkSize, ref errorMessageList, false) != ZALDETIA.Autoloader.AutoloaderCacheCode.Success))
                        {
                            // If we don't want to update from the cache, but running from windows, we need to update
                            if (RunningFromService == false && add == true)
                            {
                                downloadsAvailable = true;
                            }

                            if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache || (RunningFromService == true && add == true))
                            {
                                // don't mark the cache as populated if the local files didn't need to be updated
                                downloadFile = true;
                            }

                            // if we are only updating from cache, we need to include this error in the errorMessages returned
                            if (updateFromCacheOnly)
                            {
                                if (add)
                                {
                                    errorMessages += ((int)ZALDETIA.Autoloader.AutoloaderCacheCode.NoCache).ToString() + ":" + strSearch + "\n";
                                    failedSections = failedSections | AutoloaderSectionsThatCanFail.ApplicationFiles;
                                }
                            }
                        }

                        if (checkCache && cacheValidationErrors != null && errorMessageList.Count > 0)
                        {
                            // Record the validation errors for this file, if any were detected
                            foreach (string validationError in errorMessageList)
                            {
                                ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecord record = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                                cacheValidationErrors.RecordUpdateError(record, validationError);
                            }
                        }

                        if (RunningFromService == false && add == true)
                        {
                            downloadFile = true;
                        }

                        if (downloadFile == true)
                        {
                            if (skipAutoloaderUpdater || AutoloaderFiles.Contains(currentFile.FileName.ToUpper()) == false)
                                fileRecord.Add(currentFile);
                            else
                                autoloaderUpdatesNeeded = true;
                        }

                        if (autoloaderUpdatesNeeded == true)
                            break;

                        fileVersion = "none";
                    }
                }
            }

            return fileRecord;
        }
        #endregion

        #region Externally Exposed Methods

        ///<summary>
        /// Compares the current local manifest to the most recent, returns a list of
        ///     the files that need to be downloaded. Does not skip the check to see if the AutoloaderUpdater
        ///     is currently scheduled to run.
        ///</summary>
        ///<param name="remoteCenterpointManifest">url of freshly generated Centerpoint file</param>
        ///<param name="alChanges">empty ArrayList passed to store files that need to be downloaded</param>
        ///<returns>Path and file name of created XML Autoloader Manifest file.</returns>
        public string CreateAutolaoderManifest(string remoteCenterpointManifest, ArrayList alChanges,
            bool skipAuoloaderUpdater)
        {
            return CreateAutolaoderManifest(remoteCenterpointManifest, alChanges, skipAuoloaderUpdater, false);
        }

        ///<summary>
        /// Compares the current local manifest to the most recent, returns a list of
        ///     the files that need to be downloaded. Does not skip the check to see if the AutoloaderUpdater
        ///     is currently scheduled to run.
        ///</summary>
        ///<param name="remoteCenterpointManifest">url of freshly generated Centerpoint file</param>
        ///<param name="alChanges">empty ArrayList passed to store files that need to be downloaded</param>
        ///<returns>Path and file name of created XML Autoloader Manifest file.</returns>
        public string CreateAutolaoderManifest(string remoteCenterpointManifest, ArrayList alChanges,
            bool skipAutoloaderUpdater, bool skipPKUpdate)
        {
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList validationErrors = null;
            ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList centerpointErrors = null;
            bool autoloaderUpdatesNeeded = false;
            string errorMessage = string.Empty;
            AutoloaderSectionsThatCanFail failedSections = AutoloaderSectionsThatCanFail.None;

            return CreateAutoloaderManifest(remoteCenterpointManifest, alChanges, skipAutoloaderUpdater, skipPKUpdate, null,
                ref autoloaderUpdatesNeeded, ref errorMessage, ref failedSections, ref validationErrors, ref centerpointErrors);
        }

        public string CreateAutolaoderManifest(string remoteCenterpointManifest, ArrayList alChanges,
                                                bool skipAutoloaderUpdater, bool skipPKUpdate,
                                                ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors,
                                                ref ZALDETIA.Autoloader.Shared.AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            bool autoloaderUpdatesNeeded = false;
            string errorMessage = string.Empty;
            AutoloaderSectionsThatCanFail failedSections = AutoloaderSectionsThatCanFail.None;

            return CreateAutoloaderManifest(remoteCenterpointManifest, alChanges, skipAutoloaderUpdater, skipPKUpdate, null,
                ref autoloaderUpdatesNeeded, ref errorMessage, ref failedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);
        }

        #endregion
    }
    #endregion
}
