/*
 * Compares the application files the server lists against what is installed under a root folder
 * and builds the manifest of files to download. It also stores synchronized PK and brand version
 * rows and PK dependency rows in the local database, and deletes PK versions named in a delete
 * file. CompareAllManifests drives the comparison. For each installed application it builds a
 * local manifest and calls CompareIndividualManifest, which decides file by file using sizes,
 * versions, timestamps and hashes. It merges the results without duplicates and passes them to
 * CreateAutoloaderManifest. If any file belonging to the autoloader itself is out of date, the
 * whole run switches to CreateManifestForAutoloaderUpdates instead.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlServerCe;
using System.Xml;
using System.Data.Common;
using System.Security.Cryptography;
using ZALDETIA.AutoloaderLib.SharedClasses;
using System.Globalization;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {  
        /// <summary>
        /// This will update the local database with the latest synchronized
        /// PK Version and Brand Version information.
        /// </summary>
        /// <param name="TransPKInfo">The new synchronized info to put on this machine</param>
        /// <returns>True if info updated successfuly, false otherwise</returns>
        public bool UpdateLocalSynchronizedPKBrandVersionInfo(SynchronizedPKBrandVersionInfoList TransPKInfo)
        {
            // The connection is declared outside the try so the finally block can close it however
            // the method exits.
            DbConnection TmpConn = null;
            try
            {
                TmpConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                TmpConn.Open();

                //First clear out existing records
                using (DbCommand TmpCmd = DBFactory.GetCommand(m_eDataProviderType, "DELETE FROM SynchronizedPKBrandVersionInfo", TmpConn))
                {
                    TmpCmd.CommandType = CommandType.Text;
                    TmpCmd.ExecuteNonQuery();

                    //Add in all new sych'ed information
                    foreach (SynchronizedPKBrandVersionInfoEntry TmpEntry in TransPKInfo)
                    {
                        // The VALUES list is positional, so the parameter order must match the
                        // table's column order: ConfiguratorType, PKVersion, BrandID,
                        // IsTransformationRelease, DateReleased.
                        string TmpStr = "INSERT INTO SynchronizedPKBrandVersionInfo VALUES (@ConfiguratorType,@PKVersion,@BrandID,@IsTransformationRelease,@DateReleased)";

                        // A new command is built for each entry so each insert gets a fresh
                        // parameter collection on the shared open connection.
                        using (DbCommand TmpCmd2 = DBFactory.GetCommand(m_eDataProviderType, TmpStr, TmpConn))
                        {
                            TmpCmd2.CommandType = CommandType.Text;
                            AddCommandParameter(TmpCmd2, "@ConfiguratorType", TmpEntry.ConfiguratorType);
                            AddCommandParameter(TmpCmd2, "@PKVersion", TmpEntry.PKVersion);
                            AddCommandParameter(TmpCmd2, "@BrandID", TmpEntry.BrandID);
                            // The boolean is stored as an integer flag: true becomes 1 and false
                            // becomes 0.
                            AddCommandParameter(TmpCmd2, "@IsTransformationRelease", TmpEntry.IsTransformationRelease ? 1 : 0);
                            AddCommandParameter(TmpCmd2, "@DateReleased", TmpEntry.DateReleased);
                            TmpCmd2.ExecuteNonQuery();
                        }
                    }
                }
            }
            catch (Exception Err)
            {
                // Any failure, including opening the connection, is logged and reported as false
                // rather than thrown to the caller.
                oLogUtil.PostMessage("Failed to update local database's SynchronizedPKBrandVersionInfo table with latest info: " + Err.Message, "AutoloaderLib.UpdateLocalSynchronizedPKBrandVersionInfo", true);
                return false;
            }
            finally
            {
                if (TmpConn != null)
                    if (TmpConn.State == ConnectionState.Open)
                        TmpConn.Close();
            }
            // Reached only when the delete and every insert completed without an exception.
            return true;
        }

        /// <summary>
        /// Adds a parameter with the given name and value to the command
        /// </summary>
        private static void AddCommandParameter(DbCommand command, string name, object value)
        {
            // The parameter is created through the command itself, so it matches whichever
            // provider DBFactory produced for m_eDataProviderType.
            DbParameter parameter = command.CreateParameter();
            parameter.ParameterName = name;
            // A null value is replaced by DBNull.Value so the column receives SQL NULL instead of
            // an unset parameter value.
            parameter.Value = value ?? DBNull.Value;
            command.Parameters.Add(parameter);
        }

        /// <summary>
        /// Delete Current entries in brandversion table
        /// </summary>
        /// <param name="conn"></param>
        private void DeleteFromBrandVersions(DbConnection conn, Int32 iConfiguratorType, Int32 PKVersion)
        {
            // Runs on the caller's connection, which must already be open; this method neither
            // opens nor closes it.
            using (DbCommand TmpCmd = DBFactory.GetCommand(m_eDataProviderType, "DELETE FROM BrandVersions WHERE ConfiguratorType = @ConfiguratorType and PKVersion = @PKVersion", conn))
            {
                AddCommandParameter(TmpCmd, "@ConfiguratorType", iConfiguratorType);
                AddCommandParameter(TmpCmd, "@PKVersion", PKVersion);
                TmpCmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Update local pk dependency table
        /// </summary>
        /// <param name="PKDependencies">PKDependency information</param>
        /// <param name="PKVersion">Current PK Version information is for</param>
        /// <returns>True if successful; false otherwise</returns>
        public bool UpdatePKDependencies(PKDependencyList PKDependencies, Int32 PKVersion)
        {
            // retval starts true and is set false only in the catch block, so a null or empty list
            // still counts as success.
            DbConnection TmpConn = null;
            bool retval = true;
            try
            {
                TmpConn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                TmpConn.Open();

                //Get current Configurator Type information
                Int32 iConfiguratorType = GetConfiguratorType(ConfiguratorID);

                //Delete any existing PKDependency for this pk version
                DeletePKDependencies(TmpConn, iConfiguratorType, PKVersion);

                // Nothing more happens when there are no entries to add; the earlier delete still
                // stands.
                if (PKDependencies != null && PKDependencies.Count > 0)
                {
                    // The WHERE 1 = 0 filter returns no rows, only the table's columns, so the
                    // adapter starts from an empty table with the right schema.
                    using (DbCommand TmpCmd = DBFactory.GetCommand(m_eDataProviderType, "Select * FROM PKDependencies WHERE 1 = 0", TmpConn))
                    {
                        TmpCmd.CommandType = CommandType.Text;
                        using (DbDataAdapter TmpAdapter = DBFactory.GetDataAdapter(m_eDataProviderType, TmpCmd))
                        {
                            // AddWithKey loads the table's key information along with the columns,
                            // which the command builder needs to generate commands for
                            // adapter.Update.
                            TmpAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                            // The builder is attached to the adapter so that Update can generate
                            // the INSERT statements for the new rows.
                            using (DbCommandBuilder TmpBuilder = DBFactory.GetCommandBuilder(m_eDataProviderType, TmpAdapter))
                            {
                                DataSet TmpDataSet = new DataSet();
                                TmpAdapter.Fill(TmpDataSet, "PKDependencies");

                                //Now add in new PKDependency records
                                foreach (PKDependency TmpEntry in PKDependencies)
                                {
                                    // Each entry's own ConfiguratorType and PKVersion are written
                                    // to its row; they are not taken from the values used by the
                                    // delete above.
                                    DataRow NewRow = TmpDataSet.Tables[0].NewRow();
                                    NewRow["ConfiguratorType"] = TmpEntry.ConfiguratorType;
                                    NewRow["PKVersion"] = TmpEntry.PKVersion;
                                    NewRow["BrandID"] = TmpEntry.BrandID;
                                    // The list item's PKDependentOn value goes into the column
                                    // named PKDependency.
                                    NewRow["PKDependency"] = TmpEntry.PKDependentOn;
                                    TmpDataSet.Tables[0].Rows.Add(NewRow);
                                }

                                //Update records
                                if (TmpDataSet.Tables[0].Rows.Count > 0)
                                    TmpAdapter.Update(TmpDataSet, "PKDependencies");
                            }
                        }
                    }
                }
            }
            catch (Exception Err)
            {
                // The error is logged and false is returned; the finally block still closes the
                // connection.
                oLogUtil.PostMessage("Failed to update local database's PKDependencies table with latest data: " + Err.Message, "AutoloaderLib.UpdatePKDependencies", true);
                retval = false;
            }
            finally
            {
                if (TmpConn != null)
                    if (TmpConn.State == ConnectionState.Open)
                        TmpConn.Close();
            }
            return retval;

        }

        /// <summary>
        /// Delete record from PKDependencies
        /// </summary>
        /// <param name="DbConn">Current Db Connection</param>
        /// <param name="ConfiguratorType">Current Configurator Type</param>
        /// <param name="PKVersion">Current PK Version</param>
        private void DeletePKDependencies(DbConnection DbConn, Int32 ConfiguratorType, Int32 PKVersion)
        {
            // Removes only the rows matching both the configurator type and the PK version, on a
            // connection the caller has opened.
            using (DbCommand TmpCmd = DBFactory.GetCommand(m_eDataProviderType, "DELETE FROM PKDependencies WHERE ConfiguratorType = @ConfiguratorType AND PKVersion = @PKVersion", DbConn))
            {
                AddCommandParameter(TmpCmd, "@ConfiguratorType", ConfiguratorType);
                AddCommandParameter(TmpCmd, "@PKVersion", PKVersion);
                TmpCmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Processes the pkdelete file.
        /// </summary>
        /// <param name="file">File name.</param>
        /// <returns>True if successful; False otherwise.</returns>
        private bool ProcessPKDeleteFile(string file)
        {
            // retval becomes true only after every listed version has been handled; any exception
            // leaves it false.
            bool retval = false;
            try 
            {
                // The whole file is parsed before any deletion starts, so a bad line aborts the
                // run before any PK is deleted.
                List<Int32> lPKs = ConvertPKDeleteFileToInts(file);

                foreach (Int32 iPKVersion in lPKs)
                {
                    // Versions not present for the current configurator are skipped silently; only
                    // existing ones are deleted and logged.
                    if (PKVersionExists(ConfiguratorID, iPKVersion))
                    {
                        // The working path for the same configurator and version is passed along
                        // so DeletePK can work on that version's files.
                        DeletePK(ConfiguratorID, iPKVersion, GetWorkingPath(ConfiguratorID, iPKVersion));
                        PostMessageToLogFile("PK version " + iPKVersion.ToString() + " has been deleted.", "ProcessPKDeleteFile",false);
                    }
                }

                retval = true;
            }
            catch (Exception err)
            {
                // The error is logged with the stack trace; versions deleted before the failure
                // stay deleted.
                oLogUtil.PostMessage("Error deleting PK versions : " + err.Message + Environment.NewLine + err.StackTrace , err.Source, false);
            }

            return retval;
        }

        /// <summary>
        /// Converts the pkdelete file to int.
        /// </summary>
        /// <param name="file">File name.</param>
        private List<Int32> ConvertPKDeleteFileToInts(string file)
        {
            // Each non-blank line of the file is expected to hold one PK version number.
            List<Int32> Deletes = new List<Int32>();
            StreamReader sr = new StreamReader(file);

            while (sr.EndOfStream == false)
            {
                // Surrounding whitespace is trimmed, so a line like " 42 " yields 42, and lines
                // that are only whitespace are skipped.
                string s = sr.ReadLine().Trim();
                if (s.Length > 0)
                {
                    // Int32.Parse throws on any text that is not a plain integer, and the
                    // exception passes up to ProcessPKDeleteFile.
                    Deletes.Add(Int32.Parse(s));
                }
            }

            sr.Close();

            return Deletes;
        }

        /// <summary>
        /// Compares the local manifest with the information the server handed back
        /// </summary>
        /// <param name="xmlApplications"></param>
        /// <param name="RootDirectory"></param>
        /// <param name="skipAutoloaderUpdater"></param>
        /// <param name="skipPKUpdate">This indicates if we are skipping downloading the pk.ops file.</param>
        /// <param name="oAutoloaderLib"></param>
        /// <param name="DownloadsAvailable"></param>
        /// <param name="ErrorMessages"></param>
        /// <param name="FailedSections"></param>
        /// <param name="cacheValidationErrors"></param>
        /// <param name="obtainCenterpointPasswordRecords"></param>
        /// <param name="FromApplication">To identify the checking happening while running from the application.</param>
        /// <returns>An xml manifest with differences</returns>
        public string CompareAllManifests(string xmlApplications, string RootDirectory, bool skipAutoloaderUpdater, bool skipPKUpdate, AutoloaderLib oAutoloaderLib,
            out bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections,
            ref AutoloaderServerSideUpdateRecordList cacheValidationErrors, ref AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords,
            bool FromApplication)
        {
            // The out flag starts false; the per-file comparisons set it to true when they find a
            // file to download.
            DownloadsAvailable = false;

            string manifest = "";
            string centerPointManifest = "";

            string sLocalManifest = null;
            string strTmp = "";


            // The debug XML files are written next to this library's assembly, so its directory is
            // looked up only when that option is on.
            if (m_WriteManifestDebugXmlFiles)
            {
                strTmp = typeof(AutoloaderLib).Assembly.Location;
                strTmp = System.IO.Path.GetDirectoryName(strTmp);
            }



            ApplicationList list = new ApplicationList();

			// The application list is filled from the server's serialized XML; each entry carries
			// its server manifest, install name and base path.
			list.LoadSerialization(xmlApplications);

			//Stores autoloader list of file information to link with applications
			GetAutoloaderFiles();

            // The installed localizations decide which culture-specific files sections of a server
            // manifest are compared and which are skipped.
            m_alLocalizations = GetInstalledLocalizations();

            // SCCM Implementation
            if (this.UseSCCM)
            {
                // UserID must be a valid GUID string here, since the Guid constructor throws
                // otherwise.
                Guid UserGUID = new Guid(UserID);

                // Get the user settings from the server
                string xmlSettings = this.m_oDataAccessModule.GetUserSettings(this.UpdateServer, this.SessionID, UserGUID.ToString());
                this.UserSettings = UserSettings.LoadSerialization(xmlSettings);

                // When the server returns a UseSCCM value it overrides the local setting, so the
                // check below can come out false even though SCCM was on at first.
                if (this.UserSettings.UseSCCM != null)
                {
                    // The APply Button value take the precedence
                    this.UseSCCM = (bool)this.UserSettings.UseSCCM;
                }
            }


            // Autoloader Exceptions Implementation
            if (this.UseSCCM)
            {
                oLogUtil.PostMessage("SCCM is being used for application file updates", "AutoloaderLib.CompareAllManifests", false);
                
                // Exact exception file names and exception patterns are merged only to log them in
                // one message.
                List<String> exceptions = new List<String>();

                // First populate all exceptions
                if(this.SccmExceptionFiles != null && this.SccmExceptionFiles.Count > 0)
                    exceptions.AddRange(this.SccmExceptionFiles);
                if(this.SccmExceptionFilePatterns != null && this.SccmExceptionFilePatterns.Count > 0)
                    exceptions.AddRange(this.SccmExceptionFilePatterns);

                // Build the Exceptions String
                String exceptionsString = String.Empty;
                foreach (String exception in exceptions)
                {
                    // Names are joined with a comma and a space, for example "a.dll" and "*.cfg"
                    // give "a.dll, *.cfg".
                    exceptionsString = (String.IsNullOrEmpty(exceptionsString)) ? exception : exceptionsString + ", " + exception;
                }

                if (!String.IsNullOrEmpty(exceptionsString))
                {
                    oLogUtil.PostMessage("The following files are exceptions to SCCM: " + exceptionsString, "AutoloaderLib.CompareAllManifests", false);
                }
            }


            // Keys are lower-cased file names, so the same file listed by two applications is kept
            // once, and the first application processed wins.
            Hashtable ht = new Hashtable();

            // Set by reference in CompareIndividualManifest when one of the autoloader's own files
            // needs updating.
            bool blnStopProcessing = false;

            ArrayList alFiles = new ArrayList();

            for (int K = 0; K < list.Count; K++)
			{
                clsApplication TmpApp = list[K];

				// Only applications whose install file exists under RootDirectory are compared;
				// others are skipped but still checked for the Centerpoint manifest below.
				if (new FileInfo(RootDirectory + "\\" + TmpApp.InstallName).Exists == true)
				{
                    // The local manifest is generated from the files on disk, using the server
                    // manifest as the list of files to describe.
                    sLocalManifest = GenerateLocalManifest(RootDirectory, TmpApp.ManifestFile);

                    if (m_WriteManifestDebugXmlFiles)
                    {
                        try
                        {
                            // Spaces are removed from the application name to form the debug file
                            // name; write errors are ignored so debugging never breaks the
                            // comparison.
                            StreamWriter sw = new StreamWriter(strTmp + "\\Debug" + TmpApp.Name.Trim().Replace(" ", "") + "LocalManifest.xml", false);
                            sw.Write(sLocalManifest);
                            sw.Close();

                            sw = new StreamWriter(strTmp + "\\Debug" + TmpApp.Name.Trim().Replace(" ", "") + "ServerManifest.xml", false);
                            sw.Write(TmpApp.ManifestFile);
                            sw.Close();
                        }
                        catch
                        {
                        }
                    }

                    // The cache-only flag is passed as true only when the cache role is
                    // UpdateFromCacheOnly and SCCM is off.
                    ArrayList alFilesArrayList = CompareIndividualManifest(sLocalManifest, TmpApp, RootDirectory,
                        ref DownloadsAvailable, skipAutoloaderUpdater, ref blnStopProcessing, 
                        ref ErrorMessages, ref FailedSections, this.m_oCacheRole == CacheRoles.UpdateFromCacheOnly && !this.UseSCCM, ref cacheValidationErrors,
                        FromApplication);
                    
                    // Once an autoloader file needs updating, the remaining applications are not
                    // compared at all.
                    if(blnStopProcessing == true)
					    break; //this causes the autoloader to to update when files are not found

                    // In cache-manager mode no file list is collected, and the Centerpoint check
                    // below is also skipped for this application.
                    if (this.m_bForCacheManager == true) continue;

                    //build file (HASH) array to prevent dupes (TFS #8752)
                    for (int ctr = 0; ctr < alFilesArrayList.Count; ctr++)
                    {
                        FileStruct TmpFileStruct = (FileStruct)alFilesArrayList[ctr];
                        
                        if (ht.ContainsKey(TmpFileStruct.FileName.ToLower()) == false)
                        {
                            // need to insert basepath if applications file has basepath property
                            if (TmpFileStruct.BasePath == null || TmpFileStruct.BasePath.Length == 0) TmpFileStruct.BasePath = TmpApp.BasePath;
                            
                            alFiles.Add(TmpFileStruct);
                            ht.Add(TmpFileStruct.FileName.ToLower(), null);
                        }
                    } //end of for
                } //end of IF FileExists

                string strAppName = "";
                // The Centerpoint manifest is kept only when both the server list name and the
                // locally looked-up name equal CENTERPOINT_APP, ignoring case.
                GetApplicationName(ref strAppName, TmpApp.ID);
                //this gets around the centerpoint password issue
                //some applications are named Centerpoint instead of the name
                //Centerpoint is supposed to be
                if (TmpApp.Name.ToUpper() == CENTERPOINT_APP && strAppName.ToUpper() == CENTERPOINT_APP)
                {
                    centerPointManifest = TmpApp.ManifestFile;
                }
			} //end of FOR


            // A forced autoloader update replaces the normal manifest entirely; the collected
            // application files are not used in that case.
            if (blnStopProcessing == true)  //causes forced update of entire autoloader
                manifest = CreateManifestForAutoloaderUpdates();
            else if (m_bForCacheManager == false)
            {
                // Cache-manager mode builds no manifest here, so the method returns an empty
                // string for it.
                manifest = CreateAutoloaderManifest(centerPointManifest, alFiles, skipPKUpdate, oAutoloaderLib, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors, ref obtainCenterpointPasswordRecords);

                if (m_WriteManifestDebugXmlFiles)
                {
                    StreamWriter sw = null;
                    try
                    {
                        sw = new StreamWriter(strTmp + "\\DebugAutoloaderManifest.xml", false);
                        sw.Write(manifest);
                        // The manifest is returned whether or not the debug write succeeds; the
                        // finally block closes the writer first.
                        return manifest;
                    }
                    catch
                    {
                    }
                    finally
                    {
                        if (sw != null)
                        {
                            sw.Close();
                            sw.Dispose();
                        }
                    }
                }
            }
            

            return manifest;
		}

        #region Private Functions

        /// <summary>
        /// Checks that a manifest file name resolves to a location below the given directory
        /// </summary>
        private static bool IsPathInsideDirectory(string directory, string fileName)
        {
            try
            {
                // The root is normalised to end in exactly one separator so "C:\\App" does not
                // also match "C:\\AppOther".
                string rootFull = Path.GetFullPath(directory + "\\").TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
                string fileFull = Path.GetFullPath(directory + "\\" + fileName);
                // The comparison ignores case, matching Windows path rules.
                return fileFull.StartsWith(rootFull, StringComparison.OrdinalIgnoreCase);
            }
            catch (Exception)
            {
                // Names that cannot be resolved into a full path, such as ones with illegal
                // characters, count as outside the folder.
                return false;
            }
        }

        /// <summary>
        /// Maps each file name in a local manifest to its recorded hash, assembly file version,
        /// timestamp and size; names are matched ignoring case.
        /// </summary>
        private Dictionary<string, AutoloaderFileComparisonData> LocalManifestFilesToVersions(string localManifest)
        {
            Dictionary<string, AutoloaderFileComparisonData> result = new Dictionary<string, AutoloaderFileComparisonData>(StringComparer.OrdinalIgnoreCase);

            if (!string.IsNullOrEmpty(localManifest))
            {
                XmlTextReader tmpReader = null;

                try
                {
                    // This constructor reads the string itself as XML content, not as a path or
                    // URL; a null resolver stops external entities from being fetched.
                    tmpReader = new XmlTextReader(localManifest, System.Xml.XmlNodeType.Document, null);
                    tmpReader.XmlResolver = null;

                    while (tmpReader.Read())
                    {
                        if ((tmpReader.NodeType == XmlNodeType.Element) && (tmpReader.Name == "file"))
                        {
                            string filename = "";
                            if (tmpReader.MoveToAttribute("name"))
                                filename = tmpReader.Value;

                            // Entries without a name are ignored, and for duplicate names,
                            // compared ignoring case, only the first entry is kept.
                            if ((!string.IsNullOrEmpty(filename)) && (!result.ContainsKey(filename)))
                            {
                                AutoloaderFileComparisonData fileComparisonData = new AutoloaderFileComparisonData();

                                if (tmpReader.MoveToAttribute("version"))
                                {
                                    // The local manifest's version attribute holds the file hash,
                                    // which is compared against the server's version attribute
                                    // later.
                                    fileComparisonData.HashValue = tmpReader.Value;
                                }

                                if (tmpReader.MoveToAttribute("filever"))
                                {
                                    fileComparisonData.AssemblyFileVersion = tmpReader.Value;
                                }

                                if (tmpReader.MoveToAttribute("time"))
                                {
                                    // The time text must match the pattern exactly or ParseExact
                                    // throws; the value is then converted to UTC to match the
                                    // server timestamps.
                                    fileComparisonData.LastModifiedTimeStamp = DateTime.ParseExact(tmpReader.Value, "yyyy-MM-dd HH:mm:ssZ", System.Globalization.CultureInfo.InvariantCulture).ToUniversalTime();
                                }

                                if (tmpReader.MoveToAttribute("filesize"))
                                {
                                    // The size is parsed as an int here, while the server size is
                                    // read as a long, and the two are compared directly later.
                                    fileComparisonData.FileSize = int.Parse(tmpReader.Value);
                                }

                                result.Add(filename, fileComparisonData);
                            }
                        }
                    }
                }
                finally
                {
                    // The reader is closed even if a parse error escapes to the caller.
                    if (tmpReader != null)
                    {
                        tmpReader.Close();
                    }
                }
            }

            return result;
        }

		/// <summary>
		/// Returns the files of one application that must be downloaded, as FileStruct entries. It
		/// sets autoloaderUpdatesNeeded and stops early when one of the autoloader's own files is
		/// out of date.
		/// </summary>
		private ArrayList CompareIndividualManifest(string localManifest, clsApplication remoteManifest, string rootDirectory, 
            ref bool downloadsAvailable, bool skipAutoloaderUpdater, 
            ref bool autoloaderUpdatesNeeded, 
            ref string errorMessages, ref AutoloaderSectionsThatCanFail failedSections,
            bool updateFromCacheOnly, ref AutoloaderServerSideUpdateRecordList  cacheValidationErrors,
            bool FromApplication)
		{
			ArrayList returnList = new ArrayList();

			String filename = "unassigned";

			XmlTextReader remoteReader = new XmlTextReader(remoteManifest.ManifestFile, System.Xml.XmlNodeType.Document, null);
            remoteReader.XmlResolver = null;


            // With no local manifest, nothing is compared and an empty list is returned.
            if (String.IsNullOrEmpty(localManifest) == false)
            {
                Dictionary<string, AutoloaderFileComparisonData> localFilenamesToVersions = LocalManifestFilesToVersions(localManifest);

                String TmpBasePath = "";
                bool zipped = false;
                while (remoteReader.Read())
                {
                    // Only the first attribute of a files element is checked; when it names a
                    // culture that is not installed, Skip moves past that whole section.
                    if (remoteReader.Name.ToLower() == "files" && remoteReader.HasAttributes)
                    {
                        remoteReader.MoveToFirstAttribute();
                        if (remoteReader.Name.ToLower() == "culture" && m_alLocalizations.Contains(remoteReader.Value) == false)
                        {
                            //this allows us to skip a while keeping the code more readable
                            remoteReader.Skip();
                            continue;
                        }
                    }

                    if (remoteReader.NodeType == XmlNodeType.Element && remoteReader.Name == "ZALDETIAManifest")
                    {
                        // TFS #8847 - "zipped" attribute is always present and it is defaulted to false on the server when not set.
                        if (remoteReader.MoveToAttribute("zipped"))
                        {
                            bool.TryParse(remoteReader.Value, out zipped);
                        }
                    }
                    else if (remoteReader.NodeType == XmlNodeType.Element && remoteReader.Name == "file")
                    {
                        if (remoteReader.MoveToAttribute("name"))
                        {
                            filename = remoteReader.Value.ToString();
                            // The check.ontheserver entry is never compared; under SCCM, only
                            // files on the SCCM exception list are compared, and all others are
                            // left to SCCM.
                            if ("\\check.ontheserver" == filename.ToLower() || (this.UseSCCM == true && this.IsSccmExceptionFile(filename) == false) )  // When using SCCM we skip all files but the ones that are specified in exception to sccm
                                continue;  // TFS #11611
                            // Entries whose names resolve outside the install folder are logged
                            // and skipped, so nothing is reported for a location outside
                            // rootDirectory.
                            if (!IsPathInsideDirectory(rootDirectory, filename))
                            {
                                oLogUtil.PostMessage("Skipping manifest entry with a file name outside the install folder: " + filename, "AutoloaderLib.CompareIndividualManifest", true);
                                continue;
                            }
                        }
                        DateTime? t = null;
                        string version = null;
                        // When the server gives no version attribute, the hash stays "none", which
                        // marks the file as unversioned below.
                        string hashversion = "none";

                        if (remoteReader.MoveToAttribute("version"))
                            hashversion = remoteReader.Value;

                        // filesize, filechunk, the chunk size and zip are declared for each file, so
                        // a file that lacks one of these attributes gets the default, not the
                        // previous file's value.
                        long filesize = 0;
                        int filechunk = 0;
                        long? filecsize = null;
                        ZipTypes ztype = ZipTypes.Zip;

                        if (remoteReader.MoveToAttribute("filesize"))
                            filesize = long.Parse(remoteReader.Value);

                        if (remoteReader.MoveToAttribute("filechunk"))
                            filechunk = int.Parse(remoteReader.Value);

                        // The chunk size is read only when total cache size validation is on;
                        // otherwise it stays null.
                        if (remoteReader.MoveToAttribute("filechunksize") && DoValidateCacheTotalFileSize())
                            filecsize = long.Parse(remoteReader.Value);

                        if (remoteReader.MoveToAttribute("zip"))
                            ztype = (ZipTypes)int.Parse(remoteReader.Value);

                        if (remoteReader.MoveToAttribute("t"))
                        {
                            DateTime origTime = DateTime.ParseExact(remoteReader.Value, "yyyy-MM-dd HH:mm:ssZ", System.Globalization.CultureInfo.InvariantCulture);
                            t = origTime.ToUniversalTime();
                        }

                        if (remoteReader.MoveToAttribute("v"))
                            version = remoteReader.Value;

                        // A non-empty basepath on the file wins; otherwise the application's base
                        // path is used.
                        TmpBasePath = "";
                        if (remoteReader.MoveToAttribute("basepath")  && remoteReader.Value != "")
                            TmpBasePath = remoteReader.Value;
                        else
                            TmpBasePath = remoteManifest.BasePath;


                        //struct used to prevent duplicate files (TFS #8752)
                        FileStruct TmpFileStruct = new FileStruct();
                        TmpFileStruct.FileName = filename;
						TmpFileStruct.FileSize = filesize;
						TmpFileStruct.FileChunk = filechunk;
						TmpFileStruct.FileChunkSize = filecsize;
                        TmpFileStruct.BasePath = TmpBasePath;
						TmpFileStruct.Version = hashversion;
						TmpFileStruct.ZipType = ztype;

                        bool bIsUnversionedFile = (hashversion == "none");
                        TmpFileStruct.UnversionedFile = bIsUnversionedFile;
                        // FileExistsOnLocalMachine uses the install folder path, without the base
                        // path.
                        TmpFileStruct.FileExistsOnLocalMachine = System.IO.File.Exists(rootDirectory + "\\" + filename); 
                        TmpFileStruct.TimeStamp = t;

                        string TmpStr = TmpFileStruct.BasePath + TmpFileStruct.FileName;
                        // The cache name starts at the last backslash, so "\bin\App.dll" with Zip
                        // becomes "\App.dll.zip."; the suffix names the compression type.
                        string sCacheFileName = TmpStr.Substring(TmpStr.LastIndexOf("\\"));
                        switch (TmpFileStruct.ZipType)
                        {
                            case ZipTypes.Zip:
                                sCacheFileName += ".zip.";
                                break;

                            case ZipTypes.Compression:
                                sCacheFileName += ".cmp.";
                                break;

                            case ZipTypes.GZip:
                                sCacheFileName += ".gz.";
                                break;
                        }

						//does the file exist locally
                        string fileTest = rootDirectory + "\\" + filename;
                        bool updateValidation;

						// A file missing on disk always needs updating, whatever its manifest
						// entry says.
						if (!System.IO.File.Exists(fileTest))
						{
							//need to update file
							updateValidation = true;
						}
						else if (bIsUnversionedFile)
						{
							updateValidation = false;
						}
						else
						{
                            bool doHashKeyValidation = false;
                            bool applyTime = false;

                            // Assembly file versions are compared only for .dll and .exe files,
                            // and only when the server sent a v attribute.
                            bool lookForAssemblyFileVersions = ((TmpFileStruct.FileName.EndsWith(".dll", StringComparison.OrdinalIgnoreCase)  ||
                                                                 TmpFileStruct.FileName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)) && !String.IsNullOrEmpty(version));

                            AutoloaderFileComparisonData localComaprisonData;
						    // Any of these triggers an update without hashing: no local manifest
						    // entry, a different size, or a different assembly file version.
						    if ((!localFilenamesToVersions.TryGetValue(TmpFileStruct.FileName, out localComaprisonData)) ||
                                (localComaprisonData.FileSize != filesize) ||
                                (lookForAssemblyFileVersions && (version != localComaprisonData.AssemblyFileVersion)))
						    {
                                updateValidation = true;
						    }
						    else
                            {
                                // With no server timestamp to compare, the hash is the only test
                                // left.
                                if (!t.HasValue)
                                {
                                    doHashKeyValidation = true;
                                }
                                else if (localComaprisonData.LastModifiedTimeStamp != t.Value)
                                {
                                    doHashKeyValidation = true;
                                    applyTime = true;
                                }
                                else
                                {
                                    // TFS #11431 - Always check HASH
                                    doHashKeyValidation = this.AlwaysCheckHashWhenCheckingForApplicationUpdates || !FromApplication || 
                                                          !(TmpFileStruct.FileName.EndsWith(".dll", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".chm", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".pdb", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".tsdb", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".sdf", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".db3", StringComparison.OrdinalIgnoreCase)  ||
                                                            TmpFileStruct.FileName.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) ||
                                                            TmpFileStruct.FileName.EndsWith(".enc", StringComparison.OrdinalIgnoreCase)  
                                                            );
                                }

							    if (doHashKeyValidation)
							    {
								    // Hashing the file on disk is the costly step; the result is
								    // compared as text with the server's version value.
								    updateValidation = (GenerateHashValue(fileTest) != hashversion);

                                    if ((!updateValidation) && applyTime)
                                    {
                                        try
                                        {
                                            System.IO.FileInfo info = new System.IO.FileInfo(fileTest);
                                            // Failures are ignored: the file is already current,
                                            // only its timestamp stays different, and it will be
                                            // hashed again next time.
                                            info.LastWriteTimeUtc = t.Value;
                                        }
                                        catch
                                        {
                                            //eat exception if something odd when wrong
                                            //may be access denied and the user will see the error elsewhere
                                        }
                                    }
							    }
							    else
							    {
								    updateValidation = false;
							    }
						    }
                        } //end of if else File exists

                        // The full-cache role always asks the cache; otherwise it is asked only
                        // for an outdated file, when the manifest cache check is not skipped, and
                        // when running as a service, in cache-only mode, or while no download has
                        // been flagged yet.
                        bool updateNeeded = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache || (updateValidation && !SkipManifestCacheCheck && ((RunningFromService || downloadsAvailable == false) || updateFromCacheOnly)));
                        if (m_bForCacheManager)
                        {
                            // In cache-manager mode the cache is never queried for individual
                            // files.
                            updateNeeded = false;
                        }


                        bool doValidateFileAgainstCache = false;  //TFS #11434
                        List<string> CacheValidationErrors = new List<string>();
                        // Any cache result other than NeedReadLock continues with the checks
                        // below.
                        if (updateNeeded && this.m_oDataAccessModule.IsCacheDataValid(TmpStr, sCacheFileName, TmpFileStruct.FileChunk, 
                            TmpFileStruct.Version, TmpFileStruct.FileChunkSize, ref CacheValidationErrors, false) != AutoloaderCacheCode.NeedReadLock)
                        {
                            // Only interactive runs raise the downloads flag. Once it is set,
                            // later files in the same run skip the cache query, but outdated ones
                            // are still listed through the check further down.
                            if (this.RunningFromService == false && updateValidation)
                            {
                                downloadsAvailable = true;
                            }

                            if (this.m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache || 
                                (this.RunningFromService == true && updateValidation == true)) 
                            {
                                doValidateFileAgainstCache = true;
                            }

                            if (updateFromCacheOnly && updateValidation)
                            {
                                // Each failed file adds a line of the form "<section
                                // number>:<cache file name>" and marks the application files
                                // section as failed.
                                errorMessages += ((int)AutoloaderSectionsThatCanFail.ApplicationFiles).ToString() + ":"+ sCacheFileName + "\n";
                                failedSections = (failedSections |= AutoloaderSectionsThatCanFail.ApplicationFiles);
                            }
                        }

                        // Each cache validation message is recorded against the cache validation
                        // update record when the caller supplied a list.
                        if (updateNeeded && cacheValidationErrors != null && CacheValidationErrors.Count > 0)
                        {
                            foreach (string CacheValidationError in CacheValidationErrors)
                            {
                                AutoloaderServerSideUpdateRecord applicationFilesUpdateRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));

                                cacheValidationErrors.RecordUpdateError(applicationFilesUpdateRecord, CacheValidationError);
                            }
                        }

						// In an interactive run, any outdated file is listed even when the cache
						// was not queried.
						if (this.RunningFromService == false && updateValidation)
						{
							doValidateFileAgainstCache = true;
						}

						if (doValidateFileAgainstCache)
						{
							// AutoloaderFiles is checked with the upper-cased name; files that do
							// not belong to the autoloader are simply returned for download.
							if (!(AutoloaderFiles.Contains(TmpFileStruct.FileName.ToUpper())))
							{
								//file needs to be updated
                                returnList.Add(TmpFileStruct);
							}
                            else if (this.UseSCCM == true && this.IsSccmExceptionFile(TmpFileStruct.FileName) == true)  // SCCM Exception
                            {
                                // An autoloader file on the SCCM exception list is downloaded as
                                // an ordinary file instead of forcing an autoloader update.
                                returnList.Add(TmpFileStruct);
                            }
							else if (skipAutoloaderUpdater == false)
							{
								//autoloader software needs to be updated
								autoloaderUpdatesNeeded = true;
							}
						}

						if (autoloaderUpdatesNeeded)
						{
							// After the first outdated autoloader file, reading stops; the caller
							// sees the ref flag and builds the autoloader update manifest instead.
							break;
						}
					} //end of if name = file
				} //end of While
			} //end of IF (localManifest != null)

			// Under the conditions above, a file that needs no update, or that is only in the
			// cache, is not in the returned list.
			return returnList;
		}

        #endregion
	}
}
