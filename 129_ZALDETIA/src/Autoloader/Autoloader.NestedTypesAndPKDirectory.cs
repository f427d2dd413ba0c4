using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        ///// Enumerations /////
        /// <summary>
        /// Determines which PK type to process when Downloading/Unzipping PK Packages.
        /// </summary>
        public enum PKFilesToGet
        {
            All = 0,
            PatchOnly = 1,
            FullZipsOnly = 2,
            FullUnzipOnly = 3
        }

        /// <summary>
        /// Controls the direction of data that is to be processed.
        /// </summary>
        private enum UpdateLocalDatabaseContext
        {
            ApplyAllUpdates = 0,
            UpdateCenterpointMDBToMatchCenterpointSDF = 1,
            UpdateCenterpointSDFToMatchCenterpointMDB = 2
        }

        public enum Progress
        {
            Start = 1,
            InProgress = 2,
            Finished = 3,
            Error = 4
        }

        public enum UpdateTypes
        {
            PK = 1,
            Configurator = 2,
            CenterpointDB = 3,
            ReportingDB = 4,
            Databases = 5,
            DotNetFramework = 6,
            SqlToAccessDatabases = 7,
            BrandedDatabases = 8,
            Application = 9,
            ConvertCenterpointDB = 10,
            ChangeCenterpointDBPassword = 11,
            ZipFile = 12,
            AdditionalFile = 13,
            AdditionalBrandedDatabases = 14,
            CentralizedProductFilteringRules = 15,
            CacheValidation = 16,
            ObtainCenterpointPassword = 17
        }

        private class PKDownloadFunctionInfo
        {
            public Guid VersionID;
            public Guid ConfiguratorID;
            public int ConfiguratorVersion;
            public string WorkingPath;
            public int PKVersion;
            public int LocalDataAccessType;
            public int PKType;
            public int IncrementalPKType;
            public int CompiledDLLType;
            public DateTime PKReleaseDate;
            public BrandVersionList MissingBrands;
            public List<int> BrandDependencies;

            public bool UpdateCacheOnly;
            public AutoloaderServerSideUpdateRecord UpdateRecord;
        }

        /// member variables
        private static bool bIsUpdateCompleted = false;
        private static object m_oLocker = new object();
        private static string LockFilePath = "";
        private static bool m_bRunFromBaseCamp = false;
        private static bool m_bFirstAutoloader = true;
        private static bool m_bUsingThrottling = false;


        /// <summary>
        /// PK Access folder that gets processed is located in the root directory.
        /// </summary>
        /// <remarks>If the folder doesn't exist, then no processing will be done.</remarks>
        private void ProcessPKAccessDirectory()
        {
            // define and get list of available files - PKAccess folder is in our root directory
            DirectoryInfo PKAccessFilesDirectory = new DirectoryInfo(this.RootDirectory + "\\PKAccess");
            // A missing PKAccess folder is not an error; the whole method then does nothing.
            if (true == PKAccessFilesDirectory.Exists)
            {
                // Files that were found
                List<FileInfo> pkAccessFiles = new List<FileInfo>();
                // Keyed by version ID, and holds the latest access time seen for that version
                // across all lines of all .dat files.
                Dictionary<Guid, DateTime> resultVersions = new Dictionary<Guid, DateTime>();

                // our local results
                foreach (FileInfo currFile in PKAccessFilesDirectory.GetFiles("*.dat"))
                {
                    // Files are only collected here and are deleted at the end, so if any step
                    // throws, the logs stay on disk and are read again on the next run.
                    pkAccessFiles.Add(currFile);

                    // read version id (1st column) and access date (remaining columns)
                    using (System.IO.StreamReader sr = new StreamReader(currFile.FullName))
                    {
                        while (sr.EndOfStream == false)
                        {
                            string line = sr.ReadLine();
                            // A line is a version GUID followed by the access time, which may
                            // itself contain spaces. Everything after the first token is rejoined
                            // with single spaces to rebuild the time text.
                            string[] splitResult = line.Split(new string[] { " " }, StringSplitOptions.RemoveEmptyEntries);
                            if (splitResult.Length == 0)
                            {
                                continue;
                            }

                            // combine all but the first item
                            string dtResult = string.Empty;
                            for (int i = 1; i < splitResult.Length; i++)
                            {
                                dtResult += splitResult[i] + " ";
                            }

                            // Try to parse a date time
                            DateTime parseResult;
                            // 1st item should be a guid
                            if (DateTime.TryParse(dtResult.TrimEnd(), CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out parseResult) == false)
                            {
                                this.oAutoloaderLib.PostMessageToLogFile(string.Format("Error processing PK access file, invalid date present: ({0}).", dtResult), "ProcessPKAccessDirectory", false);
                                // An unreadable time counts as "used now", so the version's
                                // last-accessed date still moves forward rather than being
                                // skipped.
                                parseResult = DateTime.Now;
                            }

                            // Try to add to the Version Guid results
                            Guid parseId = new Guid(splitResult[0]);
                            // The same version can appear many times; only the most recent time is
                            // kept.
                            if (resultVersions.ContainsKey(parseId) == false)
                            {
                                resultVersions.Add(new Guid(splitResult[0]), parseResult);
                            }
                            else if (resultVersions[parseId] < parseResult) // keep most recent if duplicated in the logs
                            {
                                resultVersions[parseId] = parseResult;
                            }
                        }
                    }
                }

                // update the last accessed date of the versions that are found in the versions table
                using (DbConnection cn = DBFactory.GetConnection(oAutoloaderLib.DataProviderType, this.oAutoloaderLib.Connection_String))
                {
                    cn.Open();
                    List<Guid> versionsToUpdate = new List<Guid>();
                    List<DateTime> lastAccessDates = new List<DateTime>();

                    string sql = "SELECT VersionID, LastAccessed FROM Versions WHERE ConfiguratorID = @ConfiguratorID";
                    using (DbCommand cmd = DBFactory.GetCommand(oAutoloaderLib.DataProviderType, sql, cn))
                    {
                        cmd.Parameters.Add(DBFactory.GetParameter(oAutoloaderLib.DataProviderType, "@ConfiguratorID", this.ConfiguratorID));

                        // Matches are collected first and the reader is closed before any update
                        // runs on the same connection.
                        DbDataReader dr = cmd.ExecuteReader();
                        while (dr.Read())
                        {
                            Guid currVersion = new Guid(dr["VersionID"].ToString());
                            if (resultVersions.ContainsKey(currVersion))
                            {
                                // tasks for update
                                DateTime lastAcess = DateTime.MinValue;
                                // A NULL LastAccessed counts as the earliest possible time, so any
                                // logged access replaces it.
                                if (dr["LastAccessed"] != DBNull.Value)
                                {
                                    lastAcess = Convert.ToDateTime(dr["LastAccessed"]);
                                }

                                // if result access time is less than our last access time
                                if (lastAcess < resultVersions[currVersion])
                                {
                                    // versionsToUpdate and lastAccessDates are parallel lists, and
                                    // the same index must refer to the same version.
                                    versionsToUpdate.Add(currVersion);
                                    lastAccessDates.Add(resultVersions[currVersion]);
                                }
                            }
                        }
                        dr.Close();

                        // ConfiguratorID is repeated in the update so that only rows read by the
                        // select above can change.
                        sql = "UPDATE Versions SET LastAccessed = @Date WHERE VersionID = @GuidToUpdate AND ConfiguratorID = @ConfiguratorID";
                        // go run the queries
                        for (int i = 0; i < versionsToUpdate.Count(); i++)
                        {
                            using (DbCommand upCmd = DBFactory.GetCommand(oAutoloaderLib.DataProviderType, sql, cn))
                            {
                                upCmd.Parameters.Add(DBFactory.GetParameter(oAutoloaderLib.DataProviderType, "@Date", lastAccessDates[i]));
                                upCmd.Parameters.Add(DBFactory.GetParameter(oAutoloaderLib.DataProviderType, "@GuidToUpdate", versionsToUpdate[i]));
                                upCmd.Parameters.Add(DBFactory.GetParameter(oAutoloaderLib.DataProviderType, "@ConfiguratorID", this.ConfiguratorID));
                                upCmd.ExecuteNonQuery();
                            }
                        }
                    }
                }

                // remove the files since we've processed them now
                foreach (FileInfo file in pkAccessFiles)
                {
                    // Reached only after every update has succeeded.
                    file.Delete();
                }
            }
        }

        /// <summary>
        /// Deletes cached package folders named "pk&lt;number&gt;" whose number the update server
        /// no longer allows. For example, "pk12" is removed with all its contents when 12 is not in
        /// the allowed list.
        /// </summary>
        private void DeletePKOutOfCache()
        {
            //Get allowable PK information
            List<int> aAllowablePKs = null;
            oAutoloaderLib.GetListOfAllowablePK(this.UpdateServer, this.SessionID, out aAllowablePKs);
            string sPPDataCacheDirectory = oAutoloaderLib.DataCacheDirectory + @"\Centerpoint\Configurators\PP\PP1";
            if (Directory.Exists(sPPDataCacheDirectory))
            {
                DirectoryInfo di = new DirectoryInfo(sPPDataCacheDirectory);
                DirectoryInfo[] diaPPs = di.GetDirectories();
                foreach (DirectoryInfo diPP in diaPPs)
                {
                    // The match is case-sensitive, so "PK12" is left alone.
                    if (diPP.Name.StartsWith("pk"))
                    {
                        // Every "pk" in the name is stripped and the rest must parse as an
                        // integer; any other text makes int.Parse throw.
                        int iPPID = int.Parse(diPP.Name.Replace("pk", ""));
                        if (aAllowablePKs.Contains(iPPID) == false)
                        {
                            diPP.Delete(true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the Application.Culture from the Users preferred culture as stored in Properties.xml.
        /// </summary>
        /// <param name="rootDirectory">Directory to where the Properties.xml file is located.</param>
        /// <param name="errorMessage">Error message to return, if any.</param>
        private static void SetPreferredCulture(string rootDirectory, out string errorMessage)
        {
            // An empty message means success, or that there was no Properties.xml to read.
            errorMessage = string.Empty;
            try
            {
                // verify Properties exists
                if (File.Exists(rootDirectory + "\\Properties.xml"))
                {
                    // load up the properties
                    XmlDocument prefs = new XmlDocument();
                    prefs.Load(rootDirectory + "\\Properties.xml");
                    XmlNode preferredCulture = prefs.SelectSingleNode("AppPreferences/InterfaceCulture");

                    // do a a bit of validation and set the preferred culture if available
                    int id;
                    // The culture is changed only for a non-empty integer LCID other than the
                    // invariant culture's. Anything else keeps the current culture.
                    if ((null != preferredCulture) && (false == string.IsNullOrEmpty(preferredCulture.InnerText)) &&
                        int.TryParse(preferredCulture.InnerText, out id) && id != CultureInfo.InvariantCulture.LCID)
                    {
                        // An LCID the system does not support throws here; the catch below turns
                        // that into errorMessage.
                        Application.CurrentCulture = new CultureInfo(id);
                        Thread.CurrentThread.CurrentCulture = Application.CurrentCulture;    // under Mono the setter above leaves the thread's culture as it was
                        // The UI culture decides which localized resources load, so it is kept the
                        // same as the formatting culture.
                        Thread.CurrentThread.CurrentUICulture = Application.CurrentCulture;
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = "Error reading properties.xml " + ex.Message + " " + ex.Source;
            }
        }

        /// <summary>
        /// ApplicationIcon is a path relative to ImageDirectory and is joined with a backslash.
        /// </summary>
        private static void UpdateDotNetVersion(DotNetVersionData VersionData, string ImageDirectory, ZALDETIA.AutoloaderLib.AutoloaderLib autoloaderLib)
        {
            //Use ImageDirectory parm to convert relative application icon path into a fully qualified path
            autoloaderLib.UpdateDotNetVersion(VersionData.TargetVersion, ImageDirectory + "\\" + autoloaderLib.BrandingConfiguration.ApplicationIcon);
        }

        private class FileInfoToDelete
        {
            public string FullPath;
            public bool IsFile;
            public bool Log;

            /// <summary>
            /// Logging defaults to on when no flag is given.
            /// </summary>
            public FileInfoToDelete(string fullPath, bool isFile) : this(fullPath, isFile, true)
            {
                //No-Op
            }

            public FileInfoToDelete(string fullPath, bool isFile, bool log)
            {
                this.FullPath = fullPath;
                this.IsFile = isFile;
                this.Log = log;
            }
        }
    }
}
