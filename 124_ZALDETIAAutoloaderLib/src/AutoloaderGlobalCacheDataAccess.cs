/*
 * Fetches autoloader files from a WebDAV global cache server and answers existence and version
 * questions about that cache, reporting problems through a log instead of throwing. Init must run
 * first: it stores the server info and creates the log that every other method reads. The two
 * chunk methods build server paths by prefixing AUTOLOADER_FILES to the caller's path and download
 * through WebDavHelper.Download. They return the bytes through an out parameter only when the
 * content passes their checks. The existence and version checks return false on any exception.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using ZALDETIA.WebDav;

namespace ZALDETIA.AutoloaderLib
{
    internal class AutoloaderGlobalCacheDataAccess 
    {
        private string m_sApplicationName = string.Empty;
        /// <summary>
        /// Set only by Init; every WebDAV call in this class targets this server.
        /// </summary>
        private WebDAVServerInfo m_oGlobalDataCacheServerInfo = null;

        /// <summary>
        /// Prepended directly to caller paths with no separator added, so any separator must come
        /// from the argument, e.g. "\\App\\a.dll" gives "AutoloaderFiles\\App\\a.dll".
        /// </summary>
        private const string AUTOLOADER_FILES = "AutoloaderFiles";
        /// <summary>
        /// Passed to IsExist without the AUTOLOADER_FILES prefix, unlike the downloaded files.
        /// </summary>
        private const string KILLFILE = "DisableAutoloader.txt";
        /// <summary>
        /// Expected inside each cache folder and read by IsGlobalDataCacheValid.
        /// </summary>
        private const string VERSION_FILE = "File.ver";
        private DataAccessLogUtility m_oLog = null;
        private string m_sAppPath;
        public DataAccessLogUtility Log
        {
            get { return m_oLog; }
            set { m_oLog = value; }
        }

        public void Init(WebDAVServerInfo GlobalDataCacheServerInfo)
        {
            m_oGlobalDataCacheServerInfo = GlobalDataCacheServerInfo;
            // Uses the directory of the assembly that holds DataAccessManager, which is then
            // handed to the log utility.
            m_sAppPath = typeof(DataAccessManager).Assembly.Location;
            m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
            m_oLog = new DataAccessLogUtility(m_sAppPath);
        }

        /// <summary>
        /// Returns true only for a non-empty download that, when chunkSize is positive, has exactly
        /// chunkSize bytes. For example, chunkSize 4096 with 4000 bytes returns false, leaves
        /// fileChunk null and logs a size error.
        /// </summary>
        public bool GetFileChunkNZip(out byte[] fileChunk, string fileName, long chunkSize)
        {
            
            fileChunk = null;
            bool blnFileDownloaded = false;

            try
            {               
                WebDAVServerInfo oWebDAVServerInfo = this.m_oGlobalDataCacheServerInfo;
                string sServerFile = AUTOLOADER_FILES + fileName;
                string sError = string.Empty;
                byte[] byrDownloadedBytes = null;
                if (!WebDavHelper.Download(oWebDAVServerInfo, sServerFile, true, out byrDownloadedBytes))
                {
                    sError = "Error: File {0} could not be downloaded from the global cache server.";
                }
                else if (byrDownloadedBytes.Length == 0)
                {
                    sError = "Error: File {0} is zero length on the global cache server.";
                }
                else if (chunkSize <= 0) //commperssed or gzipped stream does not always match original chunk size.
                {
                    blnFileDownloaded = true;
                }
                else
                {
                    blnFileDownloaded = (byrDownloadedBytes.Length == chunkSize);
                    if (!blnFileDownloaded)
                    {
                        sError = "Error: File {0} is not the correct size.";
                    }
                }

                if (blnFileDownloaded)
                {
                    fileChunk = byrDownloadedBytes;
                }

                if (!string.IsNullOrEmpty(sError))
                {
                    // The stored message has a {0} placeholder that is filled with the full server
                    // path.
                    this.m_oLog.PostMessage(string.Format(sError, sServerFile), "AutoloaderGlobalCacheDataAccess.GetFileChunkNZip");
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged, not propagated, so callers see only the false result.
                m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
            }

            return blnFileDownloaded;
        }


        
        /// <summary>
        /// Tries the .zip, .cmp and .gz forms of chunk index on the server, preferred format first,
        /// and stops at the first one whose download call succeeds. fileZipType is both the
        /// preference going in and the format found coming out.
        /// </summary>
        public bool GetFileChunkNCompress(out byte[] fileChunk, string relativePath, int index, ref int fileZipType)
        {
            bool blnFileDownloaded = false;
            fileChunk = null;

            try
            {
                WebDAVServerInfo oWebDAVServerInfo = this.m_oGlobalDataCacheServerInfo;

                // sFilePath will be the path og files in global cache and will be appended to a specified subdirectory ( in this case autoloaderfiles)
                // this code snippet is to maintain backward compatibility for generated settings
                string sFolderDelimiter = "|";
                string sZipExtension;
                string sCmpExtension;
                string sExeExtension;

                if (relativePath.Contains(sFolderDelimiter))
                {
                    // The "folder|file" form: the part before the pipe becomes the folder and only
                    // the last backslash segment of the part after it is kept. For
                    // "\\App|sub\\a.dll" with index 3 this gives "\\App" and "\\a.dll.zip.3", so
                    // the server file is "AutoloaderFiles\\App\\a.dll.zip.3". Any text after a
                    // second pipe is ignored.
                    char[] sFolderDelimiterArray = "|".ToCharArray();
                    string[] sFolderPath = relativePath.Split(sFolderDelimiterArray);
                    relativePath = sFolderPath[0];
                    int LastIndexOfPathDelimiter = sFolderPath[1].LastIndexOf("\\");
                    string sExtension;
                    if (LastIndexOfPathDelimiter >= 0)
                    {
                        sExtension = sFolderPath[1].Substring(LastIndexOfPathDelimiter);
                    }
                    else
                    {
                        sExtension = "\\" + sFolderPath[1];
                    }
                    sZipExtension = sExtension + ".zip." + index.ToString();
                    sCmpExtension = sExtension + ".cmp." + index.ToString();
                    sExeExtension = sExtension + ".gz." + index.ToString();
                }
                else
                {
                    // Without a pipe, the last segment is appended to the whole path, so the name
                    // repeats: "\\App\\a.dll" with index 0 gives
                    // "AutoloaderFiles\\App\\a.dll\\a.dll.zip.0". A path with no backslash makes
                    // Substring(-1) throw, and the catch logs it and returns false.
                    sZipExtension = relativePath.Substring(relativePath.LastIndexOf("\\")) + ".zip." + index.ToString();
                    sCmpExtension = relativePath.Substring(relativePath.LastIndexOf("\\")) + ".cmp." + index.ToString();
                    sExeExtension = relativePath.Substring(relativePath.LastIndexOf("\\")) + ".gz." + index.ToString();
                }

                // end of code snippet to maintain backward compatibility               

                string sZipServerFile = AUTOLOADER_FILES + relativePath + sZipExtension;
                string sCmpServerFile = AUTOLOADER_FILES + relativePath + sCmpExtension;
                string sGzExeServerFile = AUTOLOADER_FILES + relativePath + sExeExtension;

                // specify the list
                Dictionary<int, string> serverFiles = new Dictionary<int, string>(3);

                // based on the fileZipType (if GetRequestFileChunklNInfo call was first)
                // put the expected file type at the forefront.  This ws if no errors we dont
                // uneccessarily download 2 of the files and will just download the required format

                switch (fileZipType)
                {
                    // Case 1 puts the compressed form first and case 2 puts gzip first. Any other
                    // value starts with zip. The order of the Add calls sets the try order, so a
                    // correct hint costs one download.
                    case 1:  // DataAccessManager.DATA_FILE_COMPRESSED:
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_COMPRESSED, sCmpServerFile);
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_ZIP, sZipServerFile);
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_GZIP, sGzExeServerFile);
                        break;
                    case 2:  // DataAccessManager.DATA_FILE_GZIP:
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_GZIP, sGzExeServerFile);
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_ZIP, sZipServerFile);
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_COMPRESSED, sCmpServerFile);
                        break;
                    default:
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_ZIP, sZipServerFile);
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_COMPRESSED, sCmpServerFile);
                        serverFiles.Add(ZALDETIA.AutoloaderLib.DataAccessManager.DATA_FILE_GZIP, sGzExeServerFile);
                        break;
                }

                // True once any download call succeeds, even for an empty file, so the "could not
                // be found" message covers only the case where every format failed.
                bool tryDownload = false;

                foreach (KeyValuePair<int, string> pair in serverFiles)
                {
                    byte[] byrDownloadedBytes = null;

                    //download file
                    if (WebDavHelper.Download(oWebDAVServerInfo, pair.Value, true, out byrDownloadedBytes))
                    {
                        tryDownload = true;
                        // Set before the length check, so the caller learns which format exists
                        // even when its content is rejected.
                        fileZipType = pair.Key;

                        //check file size of downloaded file
                        if (byrDownloadedBytes.Length == 0)
                        {
                            m_oLog.PostMessage("Error: File " + pair.Value + " is not the correct size.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNCompress");
                            // An empty file ends the search without trying the remaining formats,
                            // and the method returns false.
                            break;
                        }

                        blnFileDownloaded = true;
                        fileChunk = byrDownloadedBytes;
                        break;
                    }
                }

                if (!tryDownload)
                {
                    // Reports the folder part only, because relativePath was trimmed at the pipe.
                    m_oLog.PostMessage(relativePath + " could not be found on the global cache server.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNCompress");
                }
            }
            catch (Exception ex)
            {
                m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
            }
            
            return blnFileDownloaded;
        }

        /// <summary>
        /// don't remove unused method because other projects may use it
        /// </summary>
        public bool IsKillFileExist()
        {
            // Any exception counts as no kill file, so an unreachable server does not report the
            // autoloader as disabled.
            try
            {
                Action<string> action = null;
                return WebDavHelper.IsExist(m_oGlobalDataCacheServerInfo, KILLFILE, true, action);
            }
            catch (Exception ex)
            {
                m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
                return false;
            }                
        }

        /// <summary>
        /// for checking if cache file exist  
        /// </summary>
        public bool DoesCacheExist(string CachePath)
        {
            try
            {
                Action<string> action = null;
                // CachePath is used as given, without the AUTOLOADER_FILES prefix.
                return WebDavHelper.IsExist(m_oGlobalDataCacheServerInfo, CachePath, true, action);
            }
            catch (Exception ex)
            {
                m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// don't remove unused method because other projects may use it
        /// </summary>
        public bool IsGlobalDataCacheValid(string filePath, int fileCount, string fileVersion)
        {
            try
            {
                // Backslashes become forward slashes before File.ver is appended. For example,
                // "\\App\\Bin" becomes "AutoloaderFiles/App/Bin/File.ver".
                string sVersionServerFile = AUTOLOADER_FILES + filePath.Replace("\\", "/") + "/" + VERSION_FILE; //for .File.ver file to be downloaded
                string sVersion = string.Empty;
                string sError = string.Empty;

                // This overload returns the content as a string, which is compared to fileVersion
                // below.
                if (!WebDavHelper.Download(m_oGlobalDataCacheServerInfo, sVersionServerFile, true, out sVersion))
                {
                    sError = "File " + sVersionServerFile + " could not be found on the global cache server.";
                }
                else if (!string.IsNullOrEmpty(fileVersion) && !fileVersion.Equals("-1"))
                {
                    if (string.IsNullOrEmpty(sVersion))
                    {
                        sError = "The version hash for file " + sVersionServerFile + " could not be obtained from the global cache server.";
                    }
                    else if (sVersion != fileVersion)
                    {
                        sError = "The version hash for file " + sVersionServerFile + " does not match the local hash.";
                    }
                }

                // Any recorded error makes the cache invalid, and that error is logged before
                // returning.
                bool ret = string.IsNullOrEmpty(sError);
                if (!ret)
                {
                    m_oLog.PostMessage(sError, "AutoloaderGlobalCacheDataAccess.IsGlobalDataCacheValid");
                }

                return ret;
            }
            catch (Exception ex)
            {
                m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
                return false;
            }            
        }
    }
}
