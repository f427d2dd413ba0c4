/*
 * Gathers dated performance files from per-user folders under the application path and sends them
 * in one upload. Each subfolder of BaseCampFiles is named by a user GUID. For each date suffix
 * found there, the autoloader, paradigm and configurator files are loaded into one PerformanceData
 * item. The collected list is serialized, encrypted, deflate-compressed, Base64-encoded and passed
 * to DataAccessManager. After a successful upload, the files recorded as processed are deleted.
 * Exceptions are caught at each level and recorded as text in ErrorInfo rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Ionic.Zlib;

namespace ZALDETIA.AutoloaderLib
{
    public class clsProcessPerformanceData
    {
        private const string COMPRESSION_LICENSE = "YOUR-COMPRESSION-LICENSE";

        /// <summary>
        /// The identity fields are set once in the constructor and copied onto the upload and onto
        /// each item.
        /// </summary>
        Guid m_gInstallGuid;
        string m_sAppPath;
        string m_sWebServices;

        string m_sErrorInfo;

        int m_iFilesProcessedCount;
        /// <summary>
        /// Full paths of the files loaded so far. This list is shared by every ProcessDirectory
        /// call and is used in the end to pick which files to delete.
        /// </summary>
        List <string> m_oFilesProcessedList;

        Guid m_gParadigmGuid;
        string m_sApplicationName;
        string m_sApplicationVersion;

		public clsProcessPerformanceData(string AppPath, Guid InstallGuid, string WebServices, Guid ParadigmGuid, string ApplicationName, string ApplicationVersion)
        {
            m_sAppPath = AppPath;
            m_gInstallGuid = InstallGuid;
            m_sWebServices = WebServices;

            m_gParadigmGuid = ParadigmGuid;
            m_sApplicationName = ApplicationName;
            m_sApplicationVersion = ApplicationVersion;

            m_sErrorInfo = string.Empty;

            m_iFilesProcessedCount = 0;
            m_oFilesProcessedList = new List<string>();
        }

        /// <summary>
        /// Handles one user folder and adds one item per date not seen before. Exceptions are
        /// caught per file, so one bad file does not stop the rest of the folder.
        /// </summary>
        public void ProcessDirectory(PerformanceDataList performanceData, List<String> filesProcessed, DirectoryInfo subDirectory)
        {
            foreach (FileInfo currFile in subDirectory.GetFiles())
            {
                try
                {
                    // Takes the last 8 characters of the file name as a MMddyyyy date. Names
                    // shorter than 8 characters, or with no valid date at the end, throw and are
                    // recorded as the error.
                    string suffix = currFile.Name.Substring(currFile.Name.Length - 8, 8);
                    DateTime fileDate = DateTime.ParseExact(suffix, "MMddyyyy", System.Globalization.CultureInfo.InvariantCulture);
                    // Files dated today are skipped and left in place.
                    if (fileDate.Date != DateTime.Now.Date)
                    {
                        // The three files of a date share one suffix, so once the first of them is
                        // handled and its date's files are added to the list, the others of that
                        // date are skipped here.
                        if (!filesProcessed.Contains(currFile.FullName))
                        {
                            AutoloaderPerformanceData autoloaderPerformanceData = new AutoloaderPerformanceData();
                            ParadigmPerformanceData paradigmPerformanceData = new ParadigmPerformanceData();
                            ConfiguratorPerformanceData configuratorPerformanceData = new ConfiguratorPerformanceData();

                            List<string> loadedFiles = new List<string>();

                            //autoloader
                            if (File.Exists(subDirectory.FullName + "\\AutoloaderPerformanceData_" + suffix))
                            {
                                autoloaderPerformanceData.LoadFromFile(subDirectory.FullName + "\\AutoloaderPerformanceData_" + suffix);
                                loadedFiles.Add(subDirectory.FullName + "\\AutoloaderPerformanceData_" + suffix);
                            }

                            //paradigm
                            if (File.Exists(subDirectory.FullName + "\\ParadigmPlusPerformanceData_" + suffix))
                            {
                                paradigmPerformanceData.LoadFromFile(subDirectory.FullName + "\\ParadigmPlusPerformanceData_" + suffix);
                                loadedFiles.Add(subDirectory.FullName + "\\ParadigmPlusPerformanceData_" + suffix);
                            }


                            //configurator
                            if (File.Exists(subDirectory.FullName + "\\ConfiguratorPerformanceData_" + suffix))
                            {
                                configuratorPerformanceData.LoadFromFile(subDirectory.FullName + "\\ConfiguratorPerformanceData_" + suffix);
                                loadedFiles.Add(subDirectory.FullName + "\\ConfiguratorPerformanceData_" + suffix);
                            }


                            // An item is built only if at least one of the three expected files
                            // exists for the date. Types with no file stay as freshly constructed
                            // objects.
                            if (loadedFiles.Count > 0)
                            {
                                PerformanceData performanceDataItem = new PerformanceData();
                                performanceDataItem.ParadigmGuid = m_gParadigmGuid;
                                performanceDataItem.ParadigmName = m_sApplicationName;
                                performanceDataItem.ParadigmVersion = m_sApplicationVersion;
                                performanceDataItem.FileDate = fileDate;
                                performanceDataItem.AutoloaderPerformanceData = autoloaderPerformanceData;
                                performanceDataItem.ParadigmPerformanceData = paradigmPerformanceData;
                                performanceDataItem.ConfiguratorPerformanceData = configuratorPerformanceData;
                                // The folder name must be a GUID. If it is not, the exception is
                                // caught and no item is added, and its files stay out of the
                                // processed list, so they are not deleted.
                                performanceDataItem.UserID = new Guid(subDirectory.Name);
                                performanceData.Add(performanceDataItem);
                                filesProcessed.AddRange(loadedFiles);
                                m_iFilesProcessedCount += loadedFiles.Count;
                            }                            
                        }
                    }                
                }
                catch (Exception ex)
                {
                    SetErrorInfo(ex);
                }
            }
        }

        /// <summary>
        /// Wraps SendData, which also catches its own exceptions, so Run does not throw from the
        /// upload.
        /// </summary>
        public void Run()
        {
            try
            {
                SendData();
            }
            catch(Exception ex)
            {
                SetErrorInfo(ex);
            }
        }

        private void SendData()
        {
            try
            {
                PerformanceDataList performanceData = new PerformanceDataList();

                string baseCampPath = m_sAppPath + "\\BaseCampFiles";

                if (Directory.Exists(baseCampPath))
                {
                    performanceData.InstallGuid = m_gInstallGuid;
                   
                    DirectoryInfo baseCampDir = new DirectoryInfo(baseCampPath);
                    foreach (DirectoryInfo subDirectory in baseCampDir.GetDirectories())
                    {
                        ProcessDirectory(performanceData, m_oFilesProcessedList, subDirectory);
                    }

                    // Starts as true, so with nothing collected the delete loop still runs over
                    // whatever the list holds.
                    bool bSent = true;
                    if (performanceData.Count > 0)
                    {
                        // send the data
                        bSent = SendPerformanceData(performanceData);
                    }

                    // Deletion is skipped when the upload failed, so the files stay for a later
                    // run. SendPerformanceData catches its own exceptions and returns false.
                    if (bSent)
                    {
                        foreach (string fileName in m_oFilesProcessedList)
                        {
                            if (File.Exists(fileName))
                            {
                                File.Delete(fileName);
                            }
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
        /// Returns true only if serializing, encrypting, compressing and sending all finish without
        /// an exception. Any failure is recorded and returns false.
        /// </summary>
        public bool SendPerformanceData(PerformanceDataList PDL)
        {
            try
            {
                string sData = PDL.GetSerialization();

                BaseCampEncryption BCE = new BaseCampEncryption();
                byte[] EncryptedBytes = BCE.UnicodeEncrypt(sData);

                // The encrypted bytes are replaced by Base64 text of their compressed form, which
                // is what gets passed to the web services call.
                sData = CompressData(EncryptedBytes);

                DataAccessManager DAM = new DataAccessManager();
                DAM.ProcessPerformanceData(m_sWebServices, sData);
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
            get
            {
                return m_sErrorInfo;
            }
        }

        public int FilesProcessedCount
        {
            get
            {
                return m_iFilesProcessedCount;
            }
        }

        public List<string> FilesProcessedList
        {
            get
            {
                return m_oFilesProcessedList;
            }
        }

        private void SetErrorInfo(Exception e)
        {
            // Overwrites any earlier message, so only the last exception is kept. A null
            // InnerException adds nothing between its separators.
            m_sErrorInfo = "Exception occurred while processing performance data | " + e.Message + " | " + e.InnerException + " | " + e.Source + " | " + e.StackTrace;
        }

        private string CompressData(byte[] CurrentData)
        {
            byte[] Compressed;
            // Compresses the buffer with Ionic.Zlib's raw deflate, then Base64-encodes it so it
            // can be sent as a string.
            Compressed = DeflateStream.CompressBuffer(CurrentData);
            return Convert.ToBase64String(Compressed);
        }
    }
}
