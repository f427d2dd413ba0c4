/*
 * Downloads autoloader files, per-index chunks, a version file and a disable marker from a global
 * data cache server over WebDAV. Init must run first, because it stores the server info and
 * creates the log that every other method uses. Most paths are built by prefixing AUTOLOADER_FILES
 * to a caller-supplied path that is expected to begin with a separator. Each public method catches
 * exceptions, logs them and returns false instead of throwing, so callers see only a success flag.
 */
using ZALDETIA.WebDav;
using System;
using System.Collections.Generic;

namespace ZALDETIA.AutoloaderLib
{
    internal class AutoloaderGlobalCacheDataAccess
    {
        #region Public Properties
        public DataAccessLogUtility Log { get { return m_oLog; } set { m_oLog = value; } }
        #endregion

        #region Private members
        private WebDAVServerInfo m_oGlobalDataCacheServerInfo;
        private string m_sApplicationName = string.Empty;

        private const string AUTOLOADER_FILES = "AutoloaderFiles";
		private const string KILLFILE = "DisableAutoloader.txt";
		private const string VERSION_FILE = "File.ver";

		private DataAccessLogUtility m_oLog;
		private string m_sAppPath;
        #endregion

        #region Public Methods

        public void Init(WebDAVServerInfo GlobalDataCacheServerInfo)
        {
            m_oGlobalDataCacheServerInfo = GlobalDataCacheServerInfo;
            m_sAppPath = (typeof(DataAccessManager)).Assembly.Location;
            // Keeps only the directory of the assembly, with no trailing backslash; for example
            // C:\svc\lib.dll becomes C:\svc.
            m_sAppPath = m_sAppPath.Substring(0, m_sAppPath.LastIndexOf(@"\"));
            //use the application path for logging in win service
            this.m_oLog = new DataAccessLogUtility(m_sAppPath);
        }

        /// <summary>
        /// Succeeds only when the download works, the data is non-empty, and either chunkSize is
        /// zero or less (no size check) or the length equals chunkSize exactly; otherwise fileChunk
        /// stays null. For example, chunkSize 1024 with 1000 bytes downloaded returns false and
        /// logs a size error.
        /// </summary>
        public bool GetFileChunkNZip(out byte[] fileChunk, string fileName, long chunkSize)
        {
            fileChunk = null;
            bool bRet = false;

            try
            {
                WebDAVServerInfo oWebDAVServerInfo = m_oGlobalDataCacheServerInfo;
                // fileName is appended with no separator added, so it must supply its own leading
                // one.
                string sRelativePath = AUTOLOADER_FILES + fileName;
                string sMsg = string.Empty;

                //download the file from the global cache server
                byte[] chunkBits = null;
                if (!WebDavHelper.Download(oWebDAVServerInfo, sRelativePath, true, out chunkBits))
                {
                    sMsg = "Error: File {0} could not be downloaded from the global cache server.";
                }
                else if (chunkBits.Length == 0)
                {
                    sMsg = "Error: File {0} is zero length on the global cache server.";
                }
                else
                {
                    if (chunkSize <= 0)
                    {
                        //this is not a valid chunk so do not compare the size
                        bRet = true;
                    }
                    else
                    {
                        bRet = (chunkBits.Length == chunkSize);
                        if (!bRet)
                        {
                            sMsg = "Error: File {0} is not the correct size.";
                        }
                    }
                }

                if (bRet)
                {
                    fileChunk = chunkBits;
                }

                if (!String.IsNullOrEmpty(sMsg))
                {
                    // The {0} placeholder in each message receives the full relative path, not the
                    // bare file name.
                    m_oLog.PostMessage(string.Format(sMsg, sRelativePath), "AutoloaderGlobalCacheDataAccess.GetFileChunkNZip");
                }
            }
            catch (Exception e)
            {
                m_oLog.PostMessage(e.Message, e.Source, e.StackTrace);
            }

            return bRet;
        }

		/// <summary>
		/// fileZipType is both input and output: on entry it picks which variant is tried first,
		/// and on return it holds the type of the variant that downloaded, even when that variant
		/// was empty.
		/// </summary>
		public bool GetFileChunkNCompress(out byte[] fileChunk, string relativePath, int index, ref int fileZipType)
		{
			//the algorithm is similar to GetFileChunkNZip, but it now also attempts to get
			// files that have been compressed using a compression tool (*.cmp) and GZip (*.gz).
			bool ret = false;
			fileChunk = null;

			try
			{
				WebDAVServerInfo oWebDAVServerInfo = m_oGlobalDataCacheServerInfo;

				//if the relativePath has a | in it, we can use
				//the second half to build the extension so the subfiles all have a different extension (if configured to do so)
				//otherwise we will not know the actual extension of the subfiles on the vault.
				string sRelExt;
				string sCmpExt;
				string sGzExt;

                if (relativePath.Contains("|"))
                {
                    // The part before the pipe is the base path; only the last path segment of the
                    // part after it becomes the file name of each chunk. For example,
                    // "\a\b.dat|\x\alt" with index 2 yields "\alt.zip.2", and the final path is
                    // AutoloaderFiles\a\b.dat\alt.zip.2.
                    string[] vPath = relativePath.Split('|');
                    relativePath = vPath[0];
                    //get the last instance of \ which should be where the alternative extension 
                    int iIndx = vPath[1].LastIndexOf("\\");
                    string sPrefix = string.Empty;
                    if (iIndx >= 0)
                    {
                        sPrefix = vPath[1].Substring(iIndx);
                    }
                    else
                    {
                        // With no backslash in the alternative name, one is prepended so the chunk
                        // name still forms a separate path segment.
                        sPrefix = @"\" + vPath[1];
                    }

                    sRelExt = sPrefix + ".zip." + index.ToString();
                    sCmpExt = sPrefix + ".cmp." + index.ToString();
                    sGzExt = sPrefix + ".gz." + index.ToString();
                }
                else
                {

                    // Without a pipe, the last segment of relativePath is reused as the chunk
                    // name; "\a\b.dat" with index 0 gives AutoloaderFiles\a\b.dat\b.dat.zip.0.
                    sRelExt = relativePath.Substring(relativePath.LastIndexOf(@"\")) + ".zip." + index.ToString();
                    sCmpExt = relativePath.Substring(relativePath.LastIndexOf(@"\")) + ".cmp." + index.ToString();
                    sGzExt = relativePath.Substring(relativePath.LastIndexOf(@"\")) + ".gz." + index.ToString();
                }

				string sRelativePathZip = AUTOLOADER_FILES + relativePath + sRelExt;
				string sRelativePathCmp = AUTOLOADER_FILES + relativePath + sCmpExt;
				string sRelativePathGz = AUTOLOADER_FILES + relativePath + sGzExt;
				Dictionary<int, string> attempts = new Dictionary<int, string>(3);
				// The requested type is added first and the remaining two follow; for example,
				// TYPE_GZIP gives .gz, then .zip, then .cmp. Any unrecognised value falls to the
				// default order, which starts with .zip.
				switch (fileZipType)
				{
					case (int)tZipType.TYPE_COMPRESSED:
						attempts.Add((int)tZipType.TYPE_COMPRESSED, sRelativePathCmp);
						attempts.Add((int)tZipType.TYPE_ZIP, sRelativePathZip);
						attempts.Add((int)tZipType.TYPE_GZIP, sRelativePathGz);
						break;
					case (int)tZipType.TYPE_GZIP:
						attempts.Add((int)tZipType.TYPE_GZIP, sRelativePathGz);
						attempts.Add((int)tZipType.TYPE_ZIP, sRelativePathZip);
						attempts.Add((int)tZipType.TYPE_COMPRESSED, sRelativePathCmp);
						break;
					default:
						attempts.Add((int)tZipType.TYPE_ZIP, sRelativePathZip);
						attempts.Add((int)tZipType.TYPE_COMPRESSED, sRelativePathCmp);
						attempts.Add((int)tZipType.TYPE_GZIP, sRelativePathGz);
						break;
				}
				bool processed = false;

				//download the file from the global cache server
				foreach (KeyValuePair<int, string> attempt in attempts)
				{
					byte[] chunkBits;
					// The first variant that downloads ends the loop. A zero-length result is
					// logged and returns false without trying the remaining variants.
					if (WebDavHelper.Download(oWebDAVServerInfo, attempt.Value, true, out chunkBits))
					{
						processed = true;
						fileZipType = attempt.Key;
						if (chunkBits.Length == 0)
						{
							m_oLog.PostMessage("Error: File " + attempt.Value + " is not the correct size.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNCompress");
							break;
						}
						else
						{
							ret = true;
							fileChunk = chunkBits;
							break;
						}
					}
				}
				// The not-found message is logged only when no variant downloaded at all, which is
				// separate from the zero-length case.
				if (!processed)
				{
					m_oLog.PostMessage(relativePath + " could not be found on the global cache server.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNCompress");
				}
			}
			catch (Exception e)
			{
				m_oLog.PostMessage(e.Message, e.Source, e.StackTrace);
			}

			return ret;
		}

		public bool IsKillFileExist()
		{
			//check for the existence of the kill disable file
			// on the global cache server; false is returned on an exception.
			bool ret = false;
			try
			{
                // The marker name is used on its own, without the AUTOLOADER_FILES prefix, so it
                // is looked up at the server root.
                ret = WebDavHelper.IsExist(m_oGlobalDataCacheServerInfo, KILLFILE, true, null);
			}
			catch (Exception e)
			{
				m_oLog.PostMessage(e.Message,
					e.Source,
					e.StackTrace);
			}
			return ret;
		}

		public bool DoesCacheExist(string CachePath)
		{
			//check for the existence of the server cache;
			// false is returned on an exception.
			bool ret = false;
			try
			{
				// CachePath is passed through unchanged, with no prefix and no slash conversion.
				ret = WebDavHelper.IsExist(m_oGlobalDataCacheServerInfo, CachePath, true, null);
			}
			catch (Exception e)
			{
				m_oLog.PostMessage(e.Message, e.Source, e.StackTrace);
			}
			return ret;
		}

		public bool IsGlobalDataCacheValid(string filePath, int fileCount, string fileVersion)
		{
			bool ret = false;

			try
			{
				// Backslashes become forward slashes here, unlike the chunk paths; for example,
				// "\a\b" becomes AutoloaderFiles/a/b/File.ver.
				string sRelativePath = AUTOLOADER_FILES + filePath.Replace(@"\", "/") + "/" + VERSION_FILE;
				string newVersion = string.Empty;
				string msg = string.Empty;

				if (!WebDavHelper.Download(m_oGlobalDataCacheServerInfo, sRelativePath, true, out newVersion))
				{
					msg = "File " + sRelativePath + " could not be found on the global cache server.";
				}
				else if (!string.IsNullOrEmpty(fileVersion) && (fileVersion != "-1"))
				{
					if (string.IsNullOrEmpty(newVersion))
					{
                        msg = "The version hash for file " + sRelativePath + " could not be obtained from the global cache server.";
					}
                    else if (newVersion != fileVersion)
                    {
                        // The comparison is an exact, case-sensitive string match against the
                        // downloaded contents.
                        msg = "The version hash for file " + sRelativePath + " does not match the local hash.";
                    }
				}

				// The result is derived from whether any error message was set, so each failing
				// branch must assign msg to report a failure.
				ret = string.IsNullOrEmpty(msg);

				if (!ret)
				{
					m_oLog.PostMessage(msg, "AutoloaderGlobalCacheDataAccess.IsGlobalDataCacheValid");
				}
			}
			catch (Exception e)
			{
				m_oLog.PostMessage(e.Message, e.Source, e.StackTrace);
				ret = false;
			}

			return ret;
		}
        #endregion
    }
}
