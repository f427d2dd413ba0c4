/*
 * Reads autoloader files and control markers from a global cache server reached over WebDAV. Init
 * stores the server location and credentials and has to run first, because every other method
 * builds a fresh WebDAVServerInfo and WebDavHelper from those fields and logs through the log
 * utility that Init creates. The download methods fill a caller's byte array by ref and return
 * whether the content is usable, while the check methods answer yes or no. Each method that
 * contacts the server catches its exceptions, posts them to the log and returns false instead of
 * throwing.
 */
using System;
using System.IO;
using ZALDETIA.WebDav;
using System.Collections.Generic;

namespace ZALDETIA.Autoloader
{
  public class AutoloaderGlobalCacheDataAccess : IAutoloaderGlobalCacheDataAccess
  {
    #region Locals and Constants
    private string m_sApplicationName = string.Empty;
    private string m_sGlobalCacheLocation = string.Empty;
    private string m_sGlobalCacheUser = string.Empty;
    private string m_sGlobalCachePassword = string.Empty;
    private string m_sGlobalCacheDomain = string.Empty;

    /// <summary>
    /// Prefix for cached chunk and version paths, joined to the caller's path by plain
    /// concatenation with no separator added.
    /// </summary>
    private const string AUTOLOADER_FILES = "AutoloaderFiles";
    /// <summary>
    /// Looked up at the root of the cache location; only its presence matters, never its content.
    /// </summary>
    private const string KILLFILE = "DisableAutoloader.txt";
    /// <summary>
    /// Per-folder version file whose text is compared with the caller's version hash.
    /// </summary>
    private const string VERSION_FILE = "File.ver";

    private DataAccessLogUtility m_oLog;
    private string m_sAppPath;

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

    #region Implementation of IAutoloaderGlobalCacheDataAccess
    /// <summary>
    /// Until this runs m_oLog is null, so the catch blocks of the other methods could not log.
    /// </summary>
    public void Init(string sGlobalCacheLocation, string sGlobalCacheUser, string sGlobalCachePassword, string sGlobalCacheDomain)
    {
      m_sGlobalCacheLocation = sGlobalCacheLocation;
      m_sGlobalCacheUser = sGlobalCacheUser;
      m_sGlobalCachePassword = sGlobalCachePassword;
      m_sGlobalCacheDomain = sGlobalCacheDomain;

      m_sAppPath = typeof(DataAccessManager).Assembly.Location;
      // Keeps the folder of the assembly, e.g. "C:\app\bin\X.dll" becomes "C:\app\bin"; a location
      // with no backslash makes Substring throw.
      m_sAppPath = m_sAppPath.Substring(0, m_sAppPath.LastIndexOf("\\"));
      m_oLog = new DataAccessLogUtility(m_sAppPath);
    }

    /// <summary>
    /// With chunkSize above zero the download must match it exactly: asking for 1024 and getting
    /// 1000 bytes returns false, yet fileChunk still holds those 1000 bytes. With chunkSize zero or
    /// below, any download counts as success, even a null one.
    /// </summary>
    public bool GetFileChunkNZip(ref byte[] fileChunk, string fileName, int chunkSize)
    {
      bool bRet = false;
      try
      {
        WebDAVServerInfo webDAV = new WebDAVServerInfo(m_sGlobalCacheLocation, m_sGlobalCacheUser, m_sGlobalCachePassword, m_sGlobalCacheDomain);
        WebDavHelper webDavHelper = new WebDavHelper();

        // Cleared first so a missing file or an exception never leaves the caller's old buffer in
        // place.
        fileChunk = null;

        string globalCacheZip = AUTOLOADER_FILES + fileName;

        if (webDavHelper.IsExist(webDAV, globalCacheZip))
        {
          fileChunk = webDavHelper.DownloadBinary(webDAV, globalCacheZip);
          if (chunkSize > 0)
          {
            if (fileChunk != null && fileChunk.Length == chunkSize)
              bRet = true;
            else
              m_oLog.PostMessage("Error: File " + globalCacheZip + " is not the correct size.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNZip");
          }
          else
          {
            bRet = true;
          }
        }
        else
        {
          fileChunk = null;
          m_oLog.PostMessage("Error: File " + globalCacheZip + " could not be found on the global cache server.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNZip");
        }
      }
      catch (Exception ex)
      {
        m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
      }
      return bRet;
    }

    /// <summary>
    /// Looks for chunk number index under three names, ending ".zip.", ".cmp." or ".gz." plus the
    /// index, trying the caller's preferred type first and writing the type actually found back
    /// into fileZipType (0 zip, 1 cmp, 2 gz). For "\dir|sub\file.dat" and index 3 the first
    /// candidate is "AutoloaderFiles\dir\file.dat.zip.3"; without a pipe, "\dir\file.dat" gives
    /// "AutoloaderFiles\dir\file.dat\file.dat.zip.3".
    /// </summary>
    public bool GetFileChunkNCompress(ref byte[] fileChunk, string relativePath, int index, ref int fileZipType)
    {
      bool result = false;
      try
      {
        WebDAVServerInfo webDAV = new WebDAVServerInfo(m_sGlobalCacheLocation, m_sGlobalCacheUser, m_sGlobalCachePassword, m_sGlobalCacheDomain);
        WebDavHelper webDavHelper = new WebDavHelper();

        fileChunk = null;
        string filePath = null;
        string filePathCompress = null;
        string filePathgz = null;

        string fileNameExt = null;
        string fileNameCmp = null;
        string fileNameGz = null;

        string sep = "|";
        // split out the relativePath and the file name used to build the right extension
        if (relativePath.Contains(sep))
        {
          char[] sepchar = { '|' };
          string[] arranRelativePath = relativePath.Split(sepchar);
          relativePath = arranRelativePath[0];
          // Substring from this index keeps the leading backslash, and the else branch adds one,
          // so the file name always starts with a separator.
          int lenFileName = arranRelativePath[1].LastIndexOf("\\");
          string sSubFile;
          if (lenFileName >= 0)
          {
            sSubFile = arranRelativePath[1].Substring(lenFileName);
          }
          else
          {
            sSubFile = "\\" + arranRelativePath[1];
          }

          fileNameExt = sSubFile + ".zip." + index;
          fileNameCmp = sSubFile + ".cmp." + index;
          fileNameGz = sSubFile + ".gz." + index;
        }
        else
        {
          fileNameExt = relativePath.Substring(relativePath.LastIndexOf("\\")) + ".zip." + index;
          fileNameCmp = relativePath.Substring(relativePath.LastIndexOf("\\")) + ".cmp." + index;
          fileNameGz = relativePath.Substring(relativePath.LastIndexOf("\\")) + ".gz." + index;
        }
        filePath = AUTOLOADER_FILES + relativePath + fileNameExt;

        filePathCompress = AUTOLOADER_FILES + relativePath + fileNameCmp;

        filePathgz = AUTOLOADER_FILES + relativePath + fileNameGz;

        Dictionary<int, string> dicRelativePath = new Dictionary<int, string>(3);
        // Entries are added with the preferred type first; the loop below depends on enumeration
        // following insertion order, which Dictionary does when nothing is removed. Any value
        // other than 1 or 2 uses the zip, cmp, gz order.
        switch (fileZipType)
        {
          case 1:
            dicRelativePath.Add(1, filePathCompress);
            dicRelativePath.Add(0, filePath);
            dicRelativePath.Add(2, filePathgz);
            break;
          case 2:
            dicRelativePath.Add(2, filePathgz);
            dicRelativePath.Add(0, filePath);
            dicRelativePath.Add(1, filePathCompress);
            break;
          default:
            dicRelativePath.Add(0, filePath);
            dicRelativePath.Add(1, filePathCompress);
            dicRelativePath.Add(2, filePathgz);
            break;
        }

        bool fileExist = false;

        // The first candidate that exists ends the search even when its download is empty; later
        // candidates are not tried, and fileZipType is already changed in that case.
        foreach (KeyValuePair<int, string> kvPair in dicRelativePath)
        {
          if (webDavHelper.IsExist(webDAV, kvPair.Value))
          {
            fileExist = true;
            fileZipType = kvPair.Key;
            fileChunk = webDavHelper.DownloadBinary(webDAV, kvPair.Value);
            if (fileChunk == null || fileChunk.Length == 0)
            {
              m_oLog.PostMessage("Error: File " + kvPair.Value + " is not the correct size.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNCompress");
            }
            else
            {
              result = true;
            }
            break;
          }
        }
        // Logged only when none of the three names exists on the server.
        if (!fileExist)
        {
          m_oLog.PostMessage(relativePath + " could not be found on the global cache server.", "AutoloaderGlobalCacheDataAccess.GetFileChunkNCompress");
        }
      }
      catch (Exception ex)
      {
        m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);

      }
      return result;
    }

    /// <summary>
    /// Returns false both when the marker is absent and when the lookup throws, so a caller cannot
    /// tell the two apart.
    /// </summary>
    public bool IsKillFileExist()
    {
      try
      {
        WebDAVServerInfo webDAV = new WebDAVServerInfo(m_sGlobalCacheLocation, m_sGlobalCacheUser, m_sGlobalCachePassword, m_sGlobalCacheDomain);
        WebDavHelper webDavHelper = new WebDavHelper();

        return webDavHelper.IsExist(webDAV, KILLFILE);
      }
      catch (Exception ex)
      {
        m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
        return false;
      }
    }

    /// <summary>
    /// CachePath is checked as given, without the AutoloaderFiles prefix used by the other methods.
    /// </summary>
    public bool DoesCacheExist(string CachePath)
    {
      try
      {
        WebDAVServerInfo webDAV = new WebDAVServerInfo(m_sGlobalCacheLocation, m_sGlobalCacheUser, m_sGlobalCachePassword, m_sGlobalCacheDomain);
        WebDavHelper webDavHelper = new WebDavHelper();

        return webDavHelper.IsExist(webDAV, CachePath);
      }
      catch (Exception ex)
      {
        m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
        return false;
      }
    }
    /// <summary>
    /// Backslashes become forward slashes, so "\dir\sub" is checked as
    /// "AutoloaderFiles/dir/sub/File.ver". A null, empty or "-1" fileVersion skips the content
    /// check and only the file's existence decides the result.
    /// </summary>
    public bool IsGlobalDataCacheValid(string filePath, int fileCount, string fileVersion)
    {
      bool bRet = true;

      try
      {
        WebDAVServerInfo webDAV = new WebDAVServerInfo(m_sGlobalCacheLocation, m_sGlobalCacheUser, m_sGlobalCachePassword, m_sGlobalCacheDomain);
        WebDavHelper webDavHelper = new WebDavHelper();

        string folderPath = AUTOLOADER_FILES + filePath.Replace("\\", "/");
        string globalCacheFullPath = folderPath + "/" + VERSION_FILE;
        string sRemoteFileVersion = string.Empty;

        //Check whether File.ver exists
        bRet &= webDavHelper.IsExist(webDAV, globalCacheFullPath);

        //If File.ver does not exist log it.
        if (bRet)
        {
          if (!(string.IsNullOrEmpty(fileVersion) || fileVersion == "-1"))
          {
            //Check whether File.ver content is equal to the calling method's parameter fileVersion(hash version)
            webDavHelper.Download(webDAV, globalCacheFullPath, ref sRemoteFileVersion);
            
            // bRet stays false once cleared, so an empty remote version logs this message and the
            // mismatch message below as well.
            bRet &= (!string.IsNullOrEmpty(sRemoteFileVersion));

            if (!bRet)
              m_oLog.PostMessage("The version hash for file " + globalCacheFullPath + " could not be obtained from the global cache server.", "AutoloaderGlobalCacheDataAccess.IsGlobalDataCacheValid");

            bRet &= (sRemoteFileVersion == fileVersion);

            if (!bRet)
              m_oLog.PostMessage("The version hash for file " + globalCacheFullPath + " does not match the local hash.", "AutoloaderGlobalCacheDataAccess.IsGlobalDataCacheValid");
          }
        }
        else
        {
          m_oLog.PostMessage("File " + globalCacheFullPath + " could not be found on the global cache server.", "AutoloaderGlobalCacheDataAccess.IsGlobalDataCacheValid");
        }
      }
      catch (Exception ex)
      {
        m_oLog.PostMessage(ex.Message, ex.Source, ex.StackTrace);
        // Any exception during lookup or download makes the cache count as invalid.
        bRet = false;
      }
      return bRet;
    }
    #endregion
  }
}
