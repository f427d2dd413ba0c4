/*
 * Collects per-day performance data files left under the application's BaseCampFiles folder, sends
 * them to the web service and deletes the ones that were sent. Run calls SendData, which passes
 * each user subdirectory through ProcessDirectory to build one PerformanceData entry per user and
 * past date, recording every loaded file in the shared processed list. SendPerformanceData
 * serializes, encrypts, compresses and Base64-encodes the batch for DataAccessManager. The listed
 * files are deleted only when that send succeeds or nothing was collected.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;
using Xceed.Compression;
using ZALDETIA.Autoloader;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Used to take performance data files from the local machine
    /// and send them off to the WebService for processing
    /// </summary>
    public class clsProcessPerformanceData
    {
        /// <summary>
        /// Assigned to Licenser.LicenseKey right before each compression call.
        /// </summary>
        private const string COMPRESSION_LICENSE = "XXXXX-XXXXX-XXXXX-XXXX";
        private Guid m_gInstallGuid;
        private string m_sAppPath;
        private string m_sWebServices;
        private string m_sErrorInfo;
        private int m_iFilesProcessedCount;
        /// <summary>
        /// Full paths of the files loaded so far, shared by ProcessDirectory and the delete step in
        /// SendData, and handed out live through FilesProcessedList.
        /// </summary>
        private List<string> m_oFilesProcessedList;

        private Guid m_gParadigmGuid;
        private string m_sApplicationName;
        private string m_sApplicationVersion;

        public clsProcessPerformanceData(string AppPath, Guid InstallGuid, string WebServices, Guid ParadigmGuid, string ApplicationName, string ApplicationVersion)
        {
            m_sAppPath = AppPath;
            m_gInstallGuid = InstallGuid;
            m_sWebServices = WebServices;
            m_gParadigmGuid = ParadigmGuid;
            m_sApplicationName = ApplicationName;
            m_sApplicationVersion = ApplicationVersion;
            m_sErrorInfo = String.Empty;
            m_iFilesProcessedCount = 0;
            m_oFilesProcessedList = new List<string>();
        }

        /// <summary>
        /// Each file name must end in an MMddyyyy date, and subDirectory's name must be a GUID,
        /// which becomes the UserID. A file with a date other than today triggers a lookup of up to
        /// three sibling files with fixed prefixes and the same suffix. Their paths then go into
        /// filesProcessed, so when the loop reaches the other files of that date it skips them and
        /// the date yields one entry.
        /// </summary>
        public void ProcessDirectory(PerformanceDataList performanceData, List<string> filesProcessed, DirectoryInfo subDirectory)
        {
            foreach (FileInfo oInfo in subDirectory.GetFiles())
            {
                try
                {
                    // A name shorter than eight characters makes Substring throw, and a suffix
                    // that is not a valid MMddyyyy date makes ParseExact throw. Either way the
                    // catch records the error and the loop moves on to the next file.
                    string dateString = oInfo.Name.Substring(oInfo.Name.Length - 8, 8);
                    DateTime date = DateTime.ParseExact(dateString, "MMddyyyy", CultureInfo.InvariantCulture);

                    if (date.Date != DateTime.Now.Date && !filesProcessed.Contains(oInfo.FullName))
                    {
                        AutoloaderPerformanceDataList apd = new AutoloaderPerformanceDataList();
                        ParadigmPerformanceData ppd = new ParadigmPerformanceData();
                        ConfiguratorPerformanceData cpd = new ConfiguratorPerformanceData();

                        List<string> loadedFiles = new List<string>();

                        if (File.Exists(subDirectory.FullName + "\\AutoloaderPerformanceData_" + dateString))
                        {
                            apd.LoadFromFile(subDirectory.FullName + "\\AutoloaderPerformanceData_" + dateString);
                            loadedFiles.Add(subDirectory.FullName + "\\AutoloaderPerformanceData_" + dateString);
                        }

                        if (File.Exists(subDirectory.FullName + "\\ParadigmPlusPerformanceData_" + dateString))
                        {
                            ppd.LoadFromFile(subDirectory.FullName + "\\ParadigmPlusPerformanceData_" + dateString);
                            loadedFiles.Add(subDirectory.FullName + "\\ParadigmPlusPerformanceData_" + dateString);
                        }

                        if (File.Exists(subDirectory.FullName + "\\ConfiguratorPerformanceData_" + dateString))
                        {
                            cpd.LoadFromFile(subDirectory.FullName + "\\ConfiguratorPerformanceData_" + dateString);
                            loadedFiles.Add(subDirectory.FullName + "\\ConfiguratorPerformanceData_" + dateString);
                        }

                        // An entry is added only if at least one of the three files exists; any
                        // file that is absent stays an empty object in the entry.
                        if (loadedFiles.Count > 0)
                        {
                            PerformanceData data = new PerformanceData();
                            data.ParadigmGuid = m_gParadigmGuid;
                            data.ParadigmName = m_sApplicationName;
                            data.ParadigmVersion = m_sApplicationVersion;
                            data.FileDate = date;
                            data.AutoloaderPerformanceData = apd;
                            data.ParadigmPerformanceData = ppd;
                            data.ConfiguratorPerformanceData = cpd;
                            // This runs after loading but before anything is recorded, so a
                            // directory name that is not a GUID throws here and none of that
                            // date's files are marked processed or deleted.
                            data.UserID = new Guid(subDirectory.Name);
                            performanceData.Add(data);
                            filesProcessed.AddRange(loadedFiles);
                            m_iFilesProcessedCount += loadedFiles.Count;
                        }
                    }
                }
                catch (Exception ex)
                {
                    SetErrorInfo(ex);
                }
            }
        }

        public void Run()
        {
            try
            {
                SendData();
            }
            catch (Exception e)
            {
                SetErrorInfo(e);
            }
        }

        /// <summary>
        /// Only the immediate subdirectories of BaseCampFiles are examined; files sitting directly
        /// in BaseCampFiles are ignored.
        /// </summary>
        private void SendData()
        {
            PerformanceDataList performanceData;
            string checkDirectory;
            
            try
            {
                performanceData = new PerformanceDataList();
                checkDirectory = m_sAppPath + "\\BaseCampFiles";

                if (Directory.Exists(checkDirectory))
                {
                    performanceData.InstallGuid = m_gInstallGuid;

                    DirectoryInfo usersDirectoy = new DirectoryInfo(checkDirectory);
                    foreach (DirectoryInfo directory in usersDirectoy.GetDirectories())
                    {
                        ProcessDirectory(performanceData, m_oFilesProcessedList, directory);
                    }

                    if (performanceData.Count > 0)
                    {
                        // A failed send clears the list and returns before the delete loop, so the
                        // files stay on disk and are collected again on a later run.
                        if (!SendPerformanceData(performanceData))
                        {
                            m_oFilesProcessedList.Clear();
                            return;
                        }
                    }

                    //Delete the files that we've processed
                    foreach (String file in m_oFilesProcessedList)
                    {
                        if (File.Exists(file))
                        {
                            File.Delete(file);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                SetErrorInfo(ex);
            }
        }

        /// <summary>
        /// The payload is layered: the XML is TripleDES-encrypted as UTF-8, then deflated, then
        /// Base64-encoded, and the receiver must undo these steps in reverse order with the same
        /// key and IV. Any exception, including one from the web service call, sets ErrorInfo and
        /// returns false.
        /// </summary>
        public bool SendPerformanceData(PerformanceDataList PDL)
        {
            string serialized;
            byte[] encrypted;
            byte[] compressed;

            try
            {
                serialized = PDL.GetSerialization();

                BaseCampEncryption oEncryptor = new BaseCampEncryption();
                encrypted = oEncryptor.UnicodeEncrypt(serialized);

                Licenser.LicenseKey = COMPRESSION_LICENSE;
                compressed = QuickCompression.Compress(encrypted, CompressionMethod.Deflated, CompressionLevel.Highest);

                serialized = Convert.ToBase64String(compressed);

                DataAccessManager oManager = new DataAccessManager();
                oManager.ProcessPerformanceData(m_sWebServices, serialized);
                return true;
            }
            catch (Exception ex)
            {
                SetErrorInfo(ex);
                return false;
            }
        }

        public string ErrorInfo
        {
            get { return m_sErrorInfo; }
        }

        public int FilesProcessedCount
        {
            get { return m_iFilesProcessedCount; }
        }

        public List<string> FilesProcessedList
        {
            get { return m_oFilesProcessedList; }
        }

        /// <summary>
        /// Overwrites any earlier text, so ErrorInfo holds only the latest failure; a null
        /// InnerException leaves that section empty.
        /// </summary>
        private void SetErrorInfo(Exception e)
        {
            m_sErrorInfo = "Exception occurred while processing performance data | " + e.Message + " | " + e.InnerException + " | " + e.Source + " | " + e.StackTrace;
        }
    }
}
