/*
 * Implements part of the autoloader library. It reads the autoloader configuration from a plain
 * XML file or from encrypted files with per-culture overrides. It talks to the update server
 * through a lazily created data-access module. It keeps local database tables (MachineID,
 * ZipVersions, Versions, Configurators) up to date through DBFactory, and wraps zip and unzip.
 * Server calls share the SessionID, UserID and UpdateServer fields. IsSessionIdValid checks the
 * session remotely and signs in again with the stored credentials when it has lapsed, so most
 * server methods call it first. Config parsing sets UpdateServer and ConfiguratorID and creates
 * the data-access module, so it is expected to run before the server and manifest methods.
 */
using System;
using ZALDETIA.AutoloaderLib.Shared;
using System.Collections;
using System.IO;
using System.Xml;
using System.Data;
using System.Data.Common;
using System.Windows.Forms;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Management;
using System.Net.Mail;
using Xceed.Zip;
using System.Data.SqlServerCe;
using System.Net.NetworkInformation;
using System.Security.Cryptography.X509Certificates;
using System.Globalization;
using System.Collections.Generic;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        #region Private Methods

        /// <summary>
        /// Builds the initial autoloader manifest as an XML string in memory and returns it. The
        /// root element is AutoloaderManifest, holding the skip flag, creation time, root
        /// directory, update server, configurator ID and an empty AutoloaderUpdates element.
        /// WriteStartDocument is never called, so the text has no XML declaration.
        /// </summary>
        private string CreateManifestForAutoloaderUpdates()
        {
            string AutoloaderManifestXML = string.Empty;
            using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
            {
                // The writer and the decoding at the end both use ASCII, so the returned string is
                // read back with the same encoding it was written in.
                using (XmlTextWriter txt = new XmlTextWriter(ms, Encoding.ASCII))
                {
                    txt.Formatting = System.Xml.Formatting.Indented;

                    txt.WriteStartElement("AutoloaderManifest");
                    // bool.ToString gives "False", so the element text is capitalised that way.
                    txt.WriteElementString("SkipAutoloaderNextLogin", false.ToString());
                    // DateTime.ToString with no format uses the current culture, so the stored
                    // text differs between machines with different regional settings.
                    txt.WriteElementString("DateCreated", System.DateTime.Now.ToString());
                    txt.WriteElementString("RootDirectory", RootDirectory);
                    txt.WriteElementString("UpdateServer", UpdateServer);
                    txt.WriteElementString("ConfiguratorID", ConfiguratorID.ToString());
                    txt.WriteStartElement("AutoloaderUpdates");
                    // The update list starts empty and is marked open with a status attribute, so
                    // other code can append entries later.
                    txt.WriteAttributeString("status", "open");
                    txt.WriteEndElement();
                    // The first WriteEndElement closes AutoloaderUpdates and this one closes the
                    // root element; both must be written before the flush so the document is
                    // complete.
                    txt.WriteEndElement();

                    // Flushing pushes the writer's buffered output into the memory stream; without
                    // it the byte copy below could miss the end of the document.
                    txt.Flush();

                    // The writer leaves the stream position at the end, so it is rewound before
                    // the whole buffer is copied out.
                    ms.Seek(0, SeekOrigin.Begin);
                    byte[] bytes = new byte[(int)ms.Length];
                    ms.Read(bytes, 0, (int)ms.Length);

                    AutoloaderManifestXML = System.Text.Encoding.ASCII.GetString(bytes);
                }
            }
            return AutoloaderManifestXML;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Asks the update server for the name of the given application and fills ApplicationName
        /// through the ref argument. Returns true only when the server call reports Success. When
        /// the session cannot be validated it returns false without logging; only a failed server
        /// call is logged.
        /// </summary>
        public bool GetApplicationName(ref string ApplicationName, Guid applicationID)
        {
            // The data-access module is created on first use, so this method works even if it is
            // called before any config parsing.
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            // IsSessionIdValid may sign in again and replace SessionID, so the SessionID passed
            // below is the refreshed one.
            if (!IsSessionIdValid())
                return false;
            else
            {
                AutoloaderReturnCode RetCode =
                    m_oDataAccessModule.GetApplicationName(ref ApplicationName, applicationID, UpdateServer, SessionID);

                if (RetCode == AutoloaderReturnCode.Success)
                    return true;
            }

            oLogUtil.PostMessage("Failed to get application name from server " + UpdateServer, "AutoloaderLib.GetMostRecentConfiguratorVer");
            return false;
        }

        /// <summary>
        /// Lets callers outside this class write to the library's log through the same logger the
        /// library uses.
        /// </summary>
        public void PostMessageToLogFile(string errorDescription, string errorSource)
        {
            oLogUtil.PostMessage(errorDescription, errorSource);
        }

        /// <summary>
        /// Updates the stored version of every table listed in the struct by calling the per-table
        /// overload with the new version of each table. An empty table list updates nothing.
        /// </summary>
        public void UpdateLocalDBTableVersion(DBStruct db)
        {
            foreach (DBTable dbt in db.alTables)
            {
                UpdateLocalDBTableVersion(db.DBName, db.DBPath, dbt.TableName, dbt.NewVersion, db);
            }
        }

        /// <summary>
        /// Checks whether the DBIntegraion XML files are available locally. If any file 
        /// is missing then method will return true else false. 
        /// </summary>
        /// <param name="alPatchXmls"></param>
        /// <returns></returns>
        [Obsolete]
        public bool ValidateDBIntegrationPatch(ArrayList alPatchXmls)
        {
            // Stays false when the list is null or empty, so a missing list is reported as a
            // complete patch.
            bool isIncomplatePatch = false;

            if (alPatchXmls != null && alPatchXmls.Count > 0)
            {
                int size = 0;
                string filePath = "";
                for (int i = 0; i < alPatchXmls.Count; i++)
                {
                    // Each list element is turned into a path with ToString, so the list may hold
                    // strings or any object whose text is a path.
                    filePath = alPatchXmls[i].ToString();
                    //Check the dbIntegraion file size, if it is 0 that means file is not available
                    if (!this.GetFileSize(ref size, filePath))
                    {
                        isIncomplatePatch = true;
                        // Stops at the first file whose size lookup fails; the rest are not
                        // checked.
                        break;
                    }
                }
            }

            return isIncomplatePatch;
        }

        /// <summary>
        /// This function uses the Autoloader's GetGuidTable function to get the manifest for Guid tables and
        /// decides if a manifest update is necessary or not. Also, if the GUID manifest file is updated,
        /// this functions builds a collection of all revision files that must be downloaded by the Autoloader. 
        /// </summary>
        /// <param name="FileList">List of revision files to be downloaded by the Autoloader.</param>
        /// <returns>bool; has the same functionality described in the Autoloader class.</returns>
        [Obsolete]
        public bool GuidTableVersion(string FilePath, string FileName, Guid GuidRecord, ref ArrayList GuidFileList, int currentVersion, Int32 tableVersion, ref Boolean CompleteGuidRequired, ref int latestVersion)
        {
            // Collects revision numbers from the GUID manifest and tracks the highest one in
            // latestVersion. latestVersion only ever rises from the value the caller passed in, so
            // that value acts as a floor.
            List<int> existingRevisions = new List<int>();
            // The manifest name is FileName_{guid}.xml. The FilePath argument is relative and is
            // prefixed with CENTERPOINT_BASE_PATH before the two are combined.
            string filePath = FileName + "_" + GuidRecord.ToString() + ".xml";

            FilePath = CENTERPOINT_BASE_PATH + FilePath;

            filePath = Path.Combine(FilePath, filePath);

            XmlDocument xDoc = new XmlDocument();

            // A failed download or an invalid session returns false here, so the caller cannot
            // tell it apart from the "already current" result below.
            if (!GetGuidUpdateXML(filePath, ref xDoc))
            {
                return false;
            }

            foreach (XmlNode node in xDoc.DocumentElement.ChildNodes)
            {
                // Every child of the root must carry a numeric ID attribute. A missing attribute
                // or non-numeric text throws, and the exception is not caught here.
                Int32 id = Int32.Parse(node.Attributes["ID"].Value);
                existingRevisions.Add(id);

                if (id > latestVersion) latestVersion = id;
            }

            // No work is needed when the newest revision equals the local one. The comparison
            // includes the caller's starting latestVersion as well as the downloaded IDs.
            if (latestVersion == currentVersion)
                return false;

            // A currentVersion of -1 returns true at once, without building the file list or
            // touching CompleteGuidRequired.
            if (currentVersion == -1)
                return true;

            // i is incremented at the top of the loop, so the range checked is currentVersion+1
            // through tableVersion inclusive. Example: currentVersion 3, tableVersion 6 and
            // manifest IDs {2,4,6} check 4, 5 and 6, and add the files for 4 and 6.
            for (Int32 i = currentVersion; i < tableVersion; )
            {
                i++;

                if (existingRevisions.Contains(i))
                {
                    // Revision files are named FileName_{revision}_{guid}.xml and located under
                    // DB_INTEGRATION_PATH, not under the manifest's folder.
                    string fileReference = FileName + "_" + i + "_" + GuidRecord.ToString() + ".xml";
                    fileReference = Path.Combine(AutoloaderLib.DB_INTEGRATION_PATH, fileReference);

                    // Entries are appended to the caller's list, so anything already in it stays
                    // and is also checked below.
                    GuidFileList.Add(fileReference);
                }
            }

            // Set to true when any listed file fails the local size lookup, meaning at least one
            // patch file is not yet on disk.
            CompleteGuidRequired = ValidateDBIntegrationPatch(GuidFileList);

            return true;
        }

        /// <summary>
        /// It's a wrapper around Autolaoder method GetFile. It also converts the module's string to .Net XMLDocument object.
        /// </summary>
        /// <param name="fileName">
        /// String; the location of the file. This path should be relative to the centerpoint data folder on the autoloader. DO NOT 
        /// specify the complete path since the function automatically builds the path starting at the centerpoint data folder.
        /// </param>
        /// <param name="returnDocument">XmlDocument; .Net object representing the file.</param>
        /// <returns>bool; has the same functionality as described in the Autoloader class.</returns>
        [Obsolete]
        public bool GetGuidUpdateXML(string fileName, ref XmlDocument returnDocument)
        {

            // As elsewhere, the data-access module is created on demand before the session check.
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (!IsSessionIdValid())
            {
                return false;
            }

            string response = "";

            // The file is requested by the relative path given, on UpdateServer, using the current
            // session.
            response = m_oDataAccessModule.GetFile(fileName, UpdateServer, SessionID);

            // A null or empty response returns false and leaves the caller's document unchanged.
            if (response == null || response == "")
            {
                return false;
            }

            // The server returns the file Base64-encoded. Invalid Base64 throws FormatException,
            // and malformed XML later throws XmlException; neither is caught.
            byte[] tempArray = Convert.FromBase64String(response);

            ASCIIEncoding encoding = new ASCIIEncoding();
            // The bytes are read as ASCII, so any byte above 127 becomes '?' before the XML is
            // parsed.
            response = encoding.GetString(tempArray);

            // A new document replaces the caller's reference only after a response has arrived.
            returnDocument = new XmlDocument();
            returnDocument.LoadXml(response);

            return true;
        }

        /// <summary>
        /// Returns the client GUIDs linked to the current user. The list is empty if sign-in fails
        /// or the server returns no client XML.
        /// </summary>
        public List<Guid> GetUserClients()
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            List<Guid> userClients = new List<Guid>();

            // UserID must be a valid GUID string; anything else makes the Guid constructor throw.
            Guid userID = new Guid(UserID);

            // An empty user GUID means no user has signed in yet. A simple sign-in fills userID
            // and SessionID, and the ID is saved back to UserID so later calls skip this step.
            if (userID == Guid.Empty)
            {
                DateTime dtPasswordExpires = default(DateTime);
                bool success = m_oDataAccessModule.AuthenticateUserSimple(sUsername, sPassword, ref userID, ref SessionID, WebAuthenticationKey, ref dtPasswordExpires);
                if (!success)
                    return userClients;

                UserID = userID.ToString();
            }

            string clients = "";
            m_oDataAccessModule.GetClients(userID, ref clients);
            if (clients.Length > 0)
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(clients);

                // Each child of the returned XML's root must have an "id" attribute holding a
                // GUID.
                foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
                {
                    string clientID = node.Attributes["id"].Value;
                    userClients.Add(new Guid(clientID));
                }
            }

            return userClients;
        }

        /// <summary>
        /// Joins the user's client GUIDs with commas. Two clients give "a,b" and none gives "". Any
        /// exception is swallowed, which also yields an empty string.
        /// </summary>
        public string GetUserClientsList()
        {
            string list = string.Empty;
            try
            {
                List<Guid> userClients = new List<Guid>();
                userClients = GetUserClients();

                for (int x = 0; x < userClients.Count; x++)
                {
                    // Only the last GUID is written without a trailing comma.
                    if (x == userClients.Count - 1)
                    {
                        list += userClients[x].ToString();
                    }
                    else
                    {
                        list += userClients[x].ToString() + ",";
                    }
                }
            }
            catch { }

            return list;
        }

        /// <summary>
        /// Chooses the encrypted config path when NewConfigFileExist finds the new file format in
        /// the folder, and the plain path otherwise. It reports which path was taken through
        /// newConfigFile.
        /// </summary>
        public void ParseConfigFile(String configFileDirectory, ref bool newConfigFile)
        {
            newConfigFile = NewConfigFileExist(configFileDirectory);

            if (newConfigFile)
            {
                // The current culture name, such as "fr-FR", selects the Localizations subfolder
                // whose encrypted files override the base ones.
                ParseEncryptedConfigFile(configFileDirectory, System.Globalization.CultureInfo.CurrentCulture.Name);
            }
            else
            {
                ParseConfigFile(configFileDirectory);
            }
            // The data provider type is updated after either parser has run, so it sees the values
            // the parser loaded.
            UpdateDataProviderType(false);
        }

        public void ParseConfigFile(String configFileDirectory)
        {
            // AutoloaderConfig is appended with no separator added, so configFileDirectory must
            // already end with one unless AutoloaderConfig supplies it.
            String configFile = configFileDirectory + AutoloaderConfig;
            XmlTextReader reader = new XmlTextReader(configFile);
            // Whitespace-only nodes are dropped, so ProcessTree walks only content nodes.
            reader.WhitespaceHandling = WhitespaceHandling.None;
            XmlDocument doc = new XmlDocument();
            doc.Load(reader);

            ProcessTree(doc.DocumentElement);
            ParseTerminalServicePathsConfig();
            // UpdateServer is built from RemoteServer1 and AutoloaderService after ProcessTree, so
            // it reflects whatever the config tree set.
            UpdateServer = RemoteServer1 + AutoloaderService;
            // CONFIGURATOR_ID must be GUID text or this throws.
            ConfiguratorID = new Guid(CONFIGURATOR_ID);

            // By default Images folder should be excluded from manifest file unless it is causing any issue. Refer: IS-16538.
            if (!m_lstExcludedLocalManifestDirectories.Contains("Configurators\\PP\\Images"))
            {
                m_lstExcludedLocalManifestDirectories.Add("Configurators\\PP\\Images");
            }

            // The data-access module is created last, once UpdateServer and the other
            // config-driven fields are set.
            InitDataAccessModule();
        }

        public void ParseEncryptedConfigFile(String configFileDirectory, string currentCultureName)
        {
            // Reads encrypted and plain config files from the folder, then decrypts them into one
            // XML document and applies it as the plain parser does. Unlike the plain path, it also
            // loads the machine ID when the config asks for it.
            DirectoryInfo folder = new DirectoryInfo(configFileDirectory);
            DirectoryInfo folderToOverride = new DirectoryInfo(configFileDirectory + "/Localizations/" + currentCultureName);
            FileInfo[] encryptedFiles = folder.GetFiles("*.config.enc");
            FileInfo[] plainFiles = folder.GetFiles("*.config");
            FileInfo[] filesToOverride = null;
            
            // The culture override folder is optional; when it is missing, filesToOverride stays
            // null and no overrides are added.
            if (folderToOverride.Exists) {
                filesToOverride = folderToOverride.GetFiles("*.config.enc");
            }

            Encryption encryption = new Encryption();

            List<FileInfo> randomIPFiles = Encryption.GetOrderedConfigFiles(plainFiles, "AutoloaderIP", ".config", false);

            List<FileInfo> baseCampIPFiles = Encryption.GetOrderedConfigFiles(plainFiles, "BaseCampAutoloaderIP", ".config", false);

            //BaseCampAutoloaderIP.config file is being used as override file
            if (baseCampIPFiles.Count > 0)
            {
                PostMessageToLogFile("BaseCampAutoloaderIP.config file is being used as override file.", "AutoloaderLig.ParseEncryptedConfigFile");
            }

            // The BaseCampAutoloaderIP files are appended after the AutoloaderIP files, so they
            // come last in the list passed to DecryptAndUpdateIP.
            randomIPFiles.AddRange(baseCampIPFiles);

            List<FileInfo> autoloaderEncryptedFiles = Encryption.GetOrderedConfigFiles(encryptedFiles, "Autoloader", ".config.enc", false);

            if (filesToOverride != null && filesToOverride.Length > 0) {
                // The culture override files go after the base encrypted files and are ordered
                // with the last argument set to true, unlike the base list.
                autoloaderEncryptedFiles.AddRange(Encryption.GetOrderedConfigFiles(filesToOverride, "Autoloader", ".config.enc", true));
            }

            // The decrypted result must be one complete XML document, since it is loaded directly
            // below.
            string decryptedString = encryption.DecryptAndUpdateIP(autoloaderEncryptedFiles, randomIPFiles);

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(decryptedString);

            ProcessTree(doc.DocumentElement);
            ParseTerminalServicePathsConfig();
            UpdateServer = RemoteServer1 + AutoloaderService;
            ConfiguratorID = new Guid(CONFIGURATOR_ID);
            InitDataAccessModule();
            // GetMID reads and may write the local MachineID table, so this step runs only after
            // the config has been processed and the data-access module created.
            if (m_bUseMachineIDForCustomDBUpdates)
            {
                m_sMachineID = GetMID().ToString();
            }
        }

        /// <summary>
        /// This function uses Xceed QuickZip to create the zip file from a source path.
        /// </summary>
        /// <param name="source">String; the folder beign compressed.</param>
        /// <param name="destination">String; the location for the result zip file.</param>
        public void Zip(string source, string destination, string password)
        {
            // A non-empty password makes an encrypted archive; a null or empty one makes a plain
            // archive. The source folder is passed as the only entry to compress.
            if (password != null && password.Length > 0)
                QuickZip.Zip(destination, password, true, false, false, new string[] { source });
            else
                QuickZip.Zip(destination, new string[] { source });
        }

        /// <summary>
        /// This function uses Xceed QuickZip to extract zip file to a specific location.
        /// </summary>
        /// <param name="source">String; the zip file to be extracted.</param>
        /// <param name="destination">String; the target location for the extraction.</param>
        public bool UnZip(string source, string destination, IAutoloaderThread oAlStatus)
        {
            //Verify that the file exists
            bool success = true;

            // A missing source is logged and returns false before any extraction is tried.
            FileInfo file = new FileInfo(source);
            if (!file.Exists)
            {
                file = null;
                PostMessageToLogFile(" UnZipping " + source + " --> Does Not Exist! ", "AutoloaderLib.Unzip");
                return false;
            }
            else
                file = null;

            // ValidateUnZipFileName picks the extraction mode from the file name; a name it does
            // not recognise falls to the default case.
            UnZipType unZipType = ValidateUnZipFileName(source);

            try
            {
                switch (unZipType)
                {
                    case UnZipType.UnZipUnBase64Chunk:
                        UnZipUnBase64Chunk(source, destination, oAlStatus);
                        break;
                    case UnZipType.UnZip:
                         // The "*" filter extracts every entry of the archive.
                         QuickZip.Unzip(source, destination, true, true, true, new string[] { "*" });
                        break;
                    case UnZipType.UnZipChunk:
                        UnZipChunk(source, destination);
                        break;
                    default:
                        // An unrecognised name returns false and is logged, without throwing.
                        success = false;
                        PostMessageToLogFile(string.Format("Invalid File Name ({0})!", source), "AutoloaderLib.Unzip");
                        break;
                }
            }
            catch (Exception e)
            {
                // Any exception from the three modes is caught and logged as two messages, so
                // callers only see false.
                success = false;
                PostMessageToLogFile("UnZipping --> Fail!", "AutoloaderLib.Unzip");
                PostMessageToLogFile(e.Message, "AutoloaderLib.Unzip");
            }
            return success;
        }

        /// <summary>
        /// Returns this machine's ID from the first MachineID row, creating and storing a new one
        /// when the table is empty. A hidden RootDirectory\{guid}.donotcopy file tracks the ID on
        /// disk. When the table has the HasMachineCheckFile column but the file is missing, a new
        /// GUID is issued if the flag was already set. If the flag is null, the existing ID is kept
        /// and the file is created.
        /// </summary>
        public Guid GetMID()
        {
            DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String);

            #region Retrieve Preferences
            conn.Open();

            string strQuery = "Select * from MachineID";
            DbCommand selCmdPref = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
            selCmdPref.CommandType = CommandType.Text;
            DbDataAdapter prefDataAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, selCmdPref);
            DataSet prefDataSet = new DataSet();
            // The command builder is created for its effect on the adapter: it lets Update
            // generate the INSERT and UPDATE commands. The returned object itself is not needed.
            DBFactory.GetCommandBuilder(this.m_eDataProviderType, prefDataAdapter);
            // AddWithKey loads the primary key into the schema, which the command builder needs to
            // write changed rows back.
            prefDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            prefDataAdapter.Fill(prefDataSet, "MachineID");

            Guid machineID;
            if (prefDataSet.Tables[0].Rows.Count > 0)
            {
                // The first column of the first row holds the ID and must be a uniqueidentifier
                // for this cast to work.
                machineID = (Guid)prefDataSet.Tables[0].Rows[0][0];
                bool hasMachineCheckFile = false;//check for null, machine check file
                bool hasHasMachineCheckFileColumn = false;//check for column
                try
                {
                    // Reading a column that is not in the table throws, leaving
                    // hasHasMachineCheckFileColumn false. This is how older databases without the
                    // column are detected.
                    hasMachineCheckFile = (prefDataSet.Tables[0].Rows[0]["HasMachineCheckFile"] != System.DBNull.Value);
                    hasHasMachineCheckFileColumn = true;
                }
                catch //Catch exception if the current database doesn't have the new HasMachineCheckFile column
                {
                }

                // Databases without the column never reach this block, so their stored ID is
                // returned unchanged.
                if (hasHasMachineCheckFileColumn == true && this.CheckMIDMachineCheckFile(machineID) == false)
                {
                    // A set flag with no file means the file that was once created for this ID is
                    // not on this machine, so a fresh ID replaces it. For example, a row with the
                    // flag set but no matching .donotcopy file gets a new GUID, and a file for
                    // that new GUID is created.
                    if (hasMachineCheckFile == true) //has number in null check, but no file found; new MID needed
                    {
                        machineID = System.Guid.NewGuid();
                    }
                    prefDataSet.Tables[0].Rows[0][0] = machineID;
                    prefDataSet.Tables[0].Rows[0]["HasMachineCheckFile"] = 1; //flag the table to show 
                    // Writes back the possibly new ID and sets the flag to 1, then creates the
                    // check file for the ID now stored.
                    prefDataAdapter.Update(prefDataSet, "MachineID");
                    CreateMIDMachineCheckFile(machineID);
                }
            }
            else
            {
                // Empty table: a new ID is generated and inserted as the first row.
                DataRow prefRow = prefDataSet.Tables[0].NewRow();
                machineID = System.Guid.NewGuid();
                prefRow[0] = machineID;
                try
                {
                    // If the column is missing, this assignment throws before the check file is
                    // created. The row is then inserted without the flag and without a file.
                    prefRow["HasMachineCheckFile"] = 1;
                    CreateMIDMachineCheckFile(machineID);
                }
                catch //Catch exception if the current database doesn't have the new HasMachineCheckFile column
                { }

                prefDataSet.Tables[0].Rows.Add(prefRow);
                prefDataAdapter.Update(prefDataSet, "MachineID");
            }
            #endregion
            conn.Close();

            return machineID;
        }

        /// <summary>
        /// Same as the two-argument overload with HandleManualFile false, so the file name is
        /// stored as given.
        /// </summary>
        public void UpdateZipFileEntry(ZipFileStruct file)
        {
            UpdateZipFileEntry(file, false);
        }

        /// <summary>
        /// Inserts or updates the ZipVersions row for a file name, setting its Version. New rows
        /// get their ID from GetNextZipVersionKey.
        /// </summary>
        public void UpdateZipFileEntry(ZipFileStruct file, bool HandleManualFile)
        {
            bool recordExist = false;
            DataRow zipRow;

            DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String);
            conn.Open();

            String strFileName = file.FileName;

            if (HandleManualFile)
            {
                // Drops everything from the last '.' on, so "Data.zip" is stored as "Data". A name
                // with no '.' makes LastIndexOf return -1 and Substring throw.
                strFileName = strFileName.Substring(0, strFileName.LastIndexOf('.')); //Remove .zip extension to save in the table as zip file
            }

            // The '?' is a positional placeholder, so the provider must bind parameters by
            // position in the order they are added.
            String strQuery = "Select * from ZipVersions where filename = ?";
            DbCommand selCmdZip = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
            DbParameter fileNameParam = DBFactory.GetParameter(this.m_eDataProviderType);
            fileNameParam.DbType = DbType.String;
            fileNameParam.Value = strFileName;
            selCmdZip.Parameters.Add(fileNameParam);
            DbDataAdapter zipDataAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, selCmdZip);
            DataSet zipDataSet = new DataSet();
            DBFactory.GetCommandBuilder(this.m_eDataProviderType, zipDataAdapter);
            zipDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            zipDataAdapter.Fill(zipDataSet, "ZipVersions");

            if (zipDataSet.Tables[0].Rows.Count > 0)
            {
                recordExist = true;
                zipRow = zipDataSet.Tables[0].Rows[0];
            }
            else
            {
                zipRow = zipDataSet.Tables[0].NewRow();
                // The next key is read over a second connection opened by GetNextZipVersionKey
                // while this one is still open.
                zipRow["ID"] = GetNextZipVersionKey();
                recordExist = false;
            }

            zipRow["FileName"] = strFileName;
            zipRow["Version"] = file.Version;

            // Only a new row is added to the table; an existing row was changed in place and is
            // written by the same Update call.
            if (!recordExist)
                zipDataSet.Tables[0].Rows.Add(zipRow);

            zipDataAdapter.Update(zipDataSet, "ZipVersions");

            conn.Close();
        }

        /// <summary>
        /// Returns one more than the highest ZipVersions id, or 0 when the table is empty and max
        /// returns NULL. Example: ids 0, 1 and 4 give 5.
        /// </summary>
        public int GetNextZipVersionKey()
        {
            int retInt = 0;

            DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String);
            conn.Open();

            DbCommand command = DBFactory.GetCommand(this.m_eDataProviderType, "select max(id) from zipversions", conn);
            DbDataReader reader = command.ExecuteReader();
            if (reader.Read() && !reader.IsDBNull(0))
            {
                retInt = Convert.ToInt32(reader[0]) + 1;
            }
            reader.Close();
            conn.Close();

            return retInt;
        }

        /// <summary>
        /// Reads the last native-image application version and PK version from the first MachineID
        /// row by column position 4 and 5. Both outputs keep their defaults ("" and 0) when the
        /// table is empty or a value is NULL.
        /// </summary>
        public void GetLocalNativeImagesInfo(out string LastNativeImagesApplicationVersion, out int LastNativeImagesPKVersion)
        {
            LastNativeImagesApplicationVersion = string.Empty;
            LastNativeImagesPKVersion = 0;

            using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String))
            {
                conn.Open();

                // LastNativeImagesApplicationVersion, LastNativeImagesPKVersion
                string strQuery = "SELECT * FROM MachineID";
                DbCommand machineIDCmd = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
                machineIDCmd.CommandType = System.Data.CommandType.Text;
                DbDataAdapter machineIDAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, machineIDCmd);
                DataSet machineIDDataSet = new DataSet();
                DBFactory.GetCommandBuilder(this.m_eDataProviderType, machineIDAdapter);
                machineIDAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                machineIDAdapter.Fill(machineIDDataSet, "MachineID");

                if (machineIDDataSet.Tables[0].Rows.Count > 0)
                {
                    // Column positions depend on the column order of SELECT *. The casts need
                    // column 4 to be text and column 5 to be an int.
                    if (machineIDDataSet.Tables[0].Rows[0][4] != DBNull.Value)
                        LastNativeImagesApplicationVersion = (string)machineIDDataSet.Tables[0].Rows[0][4];
                    if (machineIDDataSet.Tables[0].Rows[0][5] != DBNull.Value)
                        LastNativeImagesPKVersion = (int)machineIDDataSet.Tables[0].Rows[0][5];
                }
            }
        }
        /// <summary>
        /// Stores the current application and PK versions for native images. The UPDATE has no
        /// WHERE clause, so every row in MachineID is changed.
        /// </summary>
        public void UpdateLocalNativeImagesInfo(string CurrentAppVersion, int CurrentPKVersion)
        {
            using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String))
            {
                conn.Open();

                string strQuery =
                    "UPDATE MachineID" +
                     " SET NativeImagesLastApplicationVersion = ?" +
                        ", NativeImagesLastPKVersion = ?";
                DbCommand machineIDCmd = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);

                // The parameters are added in the same order as the '?' placeholders, since
                // binding is by position.
                DbParameter param0 = DBFactory.GetParameter(this.m_eDataProviderType);
                param0.DbType = DbType.String;
                param0.Value = CurrentAppVersion;
                machineIDCmd.Parameters.Add(param0);

                DbParameter param1 = DBFactory.GetParameter(this.m_eDataProviderType);
                param1.DbType = DbType.Int32;
                param1.Value = CurrentPKVersion;
                machineIDCmd.Parameters.Add(param1);

                machineIDCmd.CommandType = CommandType.Text;
                machineIDCmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns the largest non-NULL value in column position 4 across all Versions rows. It
        /// returns 0 when the table is empty or every value is NULL or below 1.
        /// </summary>
        public int GetLatestPKVersion()
        {
            int maxPKVer = 0;

            using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String))
            {
                conn.Open();

                String strQuery = "Select * from Versions";
                DbCommand selCmdVersions = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
                selCmdVersions.CommandType = CommandType.Text;
                DbDataAdapter versionsAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, selCmdVersions);
                DataSet versionsDataSet = new DataSet();
                DBFactory.GetCommandBuilder(this.m_eDataProviderType, versionsAdapter);
                versionsAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                versionsAdapter.Fill(versionsDataSet, "Versions");

                for (int i = 0; i < versionsDataSet.Tables[0].Rows.Count; i++)
                {
                    if (versionsDataSet.Tables[0].Rows[i][4] != System.DBNull.Value)
                    {
                        // The value must be an int for this unboxing cast to work.
                        if ((int)versionsDataSet.Tables[0].Rows[i][4] > maxPKVer)
                            maxPKVer = (int)versionsDataSet.Tables[0].Rows[i][4];
                    }
                }
            }

            return maxPKVer;
        }

        /// <summary>
        /// The check file is named after the machine GUID with a .donotcopy extension and sits
        /// directly in RootDirectory.
        /// </summary>
        private bool CheckMIDMachineCheckFile(System.Guid machineID)
        {
            return System.IO.File.Exists(RootDirectory + "\\" + machineID.ToString() + ".donotcopy");
        }

        private void CreateMIDMachineCheckFile(System.Guid machineID)
        {
            // Creates the file only if it is absent, then sets the Hidden attribute, which also
            // applies to a file that already existed.
            System.IO.FileInfo oFI = new System.IO.FileInfo(RootDirectory + "\\" + machineID.ToString() + ".donotcopy");
            if (!oFI.Exists)
                oFI.Create();
            oFI.Attributes = oFI.Attributes | System.IO.FileAttributes.Hidden;
        }

        /// <summary>
        /// Gathers machine information for a root drive and a Windows drive, each given as two
        /// characters such as "C:". The root starts as the drive of the running assembly. If that
        /// is also the Windows drive and RootDirectory names a different drive, RootDirectory's
        /// drive is used instead. Example: assembly on C:, Windows on C:, RootDirectory D:\Data
        /// gives root "D:".
        /// </summary>
        public clsMachineInfo GetMachineInformation()
        {
            string rootDriveLetter = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            // Taking the first two characters assumes a drive-letter path.
            rootDriveLetter = rootDriveLetter.Substring(0, 2);
            string windowsDriveLetter = "";
            try
            {
                clsMachineInfo machineInfo = new clsMachineInfo();
                MachineInfoFiller.GetOperatingSystemInfo(machineInfo);
                windowsDriveLetter = machineInfo.WindowsDirectory.Substring(0, 2);
                // RootDirectory must be longer than two characters, so a bare "D:" is ignored.
                if ((rootDriveLetter == windowsDriveLetter) && !String.IsNullOrEmpty(this.RootDirectory) && this.RootDirectory.Length > 2)
                {
                    string DesiredDirectoryDriveLetter = this.RootDirectory.Substring(0, 2);
                    if (DesiredDirectoryDriveLetter != rootDriveLetter)
                        rootDriveLetter = DesiredDirectoryDriveLetter;
                }
            }
            catch
            {
                // If reading OS information fails, the Windows drive falls back to "C:", and the
                // root drive stays as the assembly's drive.
                windowsDriveLetter = "C:";
            }

            clsMachineInfo oMachineInfo = new clsMachineInfo(rootDriveLetter, windowsDriveLetter);
            MachineInfoFiller.GetMachineInformation(oMachineInfo);
            return oMachineInfo;
        }

        /// <summary>
        /// Sends the machine description to the update server and refreshes the module's
        /// internal-user flag. Failures are only logged and never thrown to the caller.
        /// </summary>
        public void SendMachineInformation(String sessionID, Guid userID, Guid machineID, String machineName, String machineInfo, String internalIPAddress)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            try
            {
                //First check if session id is still valid
                if (!IsSessionIdValid())
                    return;

                AutoloaderReturnCode returnCode;

                returnCode = m_oDataAccessModule.AddMachineInfo(userID, machineID, machineName, machineInfo, UpdateServer, sessionID, internalIPAddress);

                // Alert UI that status is good, will allow UI to show internal options
                m_oDataAccessModule.IsInternalUser = IsUserInternal(userID);

                if (returnCode != AutoloaderReturnCode.Success)
                    PostMessageToLogFile("Failed to send machine information to the server!", "AutoloaderLib.SendMachineInformation");
            }
            catch (Exception e)
            {
                PostMessageToLogFile(e.Message, "AutoloaderLib.SendMachineInformation");
            }
        }

        /// <summary>
        /// Reports download status, transfer rate, error detail, cache role and upgrader version to
        /// the server. As with machine information, failures are only logged.
        /// </summary>
        public void SendDownloadInformation(String sessionID, Guid userID, Guid machineID, Int32 autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            try
            {
                //First check if session id is still valid
                if (!IsSessionIdValid())
                    return;

                AutoloaderReturnCode returnCode;
                returnCode = m_oDataAccessModule.AddDownloadInfo(userID, machineID, autoloaderStatus, avgTransferRate, UpdateServer, sessionID, AutoloaderErrorDetail, CacheRole, UpgraderVersion);
                
                if (returnCode != AutoloaderReturnCode.Success)
                    PostMessageToLogFile("Failed to send download information to the server!", "AutoloaderLib.SendDownloadInformation");
            }
            catch (Exception e)
            {
                PostMessageToLogFile(e.Message, "AutoloaderLib.SendDownloadInformation");
            }
        }

        /// <summary>
        /// Fetches the configurator's data from the server as a string array. It then inserts or
        /// updates the matching Configurators row and adds a Versions row for its current version
        /// if none exists. Indexes 0 to 6, 9, 10 and 13 to 15 are read, so the array needs at least
        /// 16 entries, and entries 13 and 14 must be non-null. Any exception is logged and returns
        /// false.
        /// </summary>
        public bool AddNewConfigurator(ConfiguratorStruct oCS)
        {
            AutoloaderReturnCode returnCode;
            string[] newConfiguratorData = null;

            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            try
            {

                if (!IsSessionIdValid())
                    return false;

                returnCode = m_oDataAccessModule.GetServerConfigurator(ref newConfiguratorData, oCS.ConfiguratorID, UpdateServer, SessionID);
                if (returnCode != AutoloaderReturnCode.Success || newConfiguratorData == null)
                {
                    PostMessageToLogFile("Failed to read NEW Configurator information to the server!", "AutoloaderLib.AddNewConfigurator");
                    return false;
                }

                using (DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String))
                {

                    conn.Open();

                    #region Retrieve from Configurators Table
                    // The query selects by the ID passed in, while the row's ConfiguratorID below
                    // is set from the server's index 0.
                    string strQuery = @"SELECT * FROM Configurators WHERE ConfiguratorID = '" + oCS.ConfiguratorID.ToString() + "'";
                    DbCommand CommandConfig = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
                    CommandConfig.CommandType = CommandType.Text;
                    DbDataAdapter ConfiguratorsAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, CommandConfig);
                    DataSet ConfiguratorsDataSet = new DataSet();
                    DBFactory.GetCommandBuilder(this.m_eDataProviderType, ConfiguratorsAdapter);
                    ConfiguratorsAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    ConfiguratorsAdapter.Fill(ConfiguratorsDataSet, "Configurators");

                    // Index 15 names the culture for parsing the date at index 4, with user
                    // overrides allowed. An empty or null name falls back to the invariant
                    // culture.
                    var cultureInfo = newConfiguratorData[15] != null && newConfiguratorData[15].Length > 0
                        ? new CultureInfo(newConfiguratorData[15], true)
                        : CultureInfo.InvariantCulture;

                    bool newRecord = ConfiguratorsDataSet.Tables[0].Rows.Count == 0;
                    DataRow ConfiguratorRow;
                    if (newRecord)
                        ConfiguratorRow = ConfiguratorsDataSet.Tables[0].NewRow();
                    else
                        ConfiguratorRow = ConfiguratorsDataSet.Tables[0].Rows[0];

                    ConfiguratorRow["ConfiguratorID"] = new Guid(newConfiguratorData[0]);
                    ConfiguratorRow["ConfiguratorName"] = newConfiguratorData[1];
                    ConfiguratorRow["AssemblyName"] = newConfiguratorData[2];
                    ConfiguratorRow["ClassName"] = newConfiguratorData[3];
                    // This has to be like this since the XMLDocument doesn't parse the dateTime object correctly
                    ConfiguratorRow["LastUpdateCheck"] = DateTime.Parse(newConfiguratorData[4], cultureInfo);
                    ConfiguratorRow["TTL"] = Int32.Parse(newConfiguratorData[5]);
                    ConfiguratorRow["CurrentVersion"] = new Guid(newConfiguratorData[6]);
                    int configuratorType = Int32.Parse(newConfiguratorData[9]);
                    ConfiguratorRow["ConfiguratorType"] = configuratorType;
                    ConfiguratorRow["fldOrder"] = Int32.Parse(newConfiguratorData[10]);

                    // Preferences, global changes and their timestamps are reset to NULL on
                    // existing rows as well as new ones.
                    ConfiguratorRow["PrefLastUpdated"] = DBNull.Value;
                    ConfiguratorRow["GCLastUpdated"] = DBNull.Value;
                    ConfiguratorRow["Preferences"] = DBNull.Value;
                    ConfiguratorRow["GlobalChanges"] = DBNull.Value;
                    // Empty secondary values leave the column as it was, so an existing row keeps
                    // its old secondary name or class.
                    if (newConfiguratorData[13].Length > 0)
                        ConfiguratorRow["SecondaryConfiguratorName"] = newConfiguratorData[13];
                    if (newConfiguratorData[14].Length > 0)
                        ConfiguratorRow["SecondaryClassName"] = newConfiguratorData[14];

                    if (newRecord)
                        ConfiguratorsDataSet.Tables[0].Rows.Add(ConfiguratorRow);

                    ConfiguratorsAdapter.Update(ConfiguratorsDataSet, "Configurators");
                    #endregion

                    #region Retrieve from VersionsTable
                    //Now handle the PK Version Insert(If it's not currently in there)
                    strQuery = @"SELECT * FROM Versions WHERE VersionID = '" + new Guid(newConfiguratorData[6]).ToString() + "'";
                    CommandConfig = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
                    CommandConfig.CommandType = CommandType.Text;
                    ConfiguratorsAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, CommandConfig);
                    ConfiguratorsDataSet = new DataSet();
                    DBFactory.GetCommandBuilder(this.m_eDataProviderType, ConfiguratorsAdapter);
                    ConfiguratorsAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    ConfiguratorsAdapter.Fill(ConfiguratorsDataSet, "Versions");

                    // A Versions row is inserted only when the row for that VersionID is missing.
                    // The new row takes its VersionID from index 6, the same value stored as
                    // CurrentVersion.
                    if (ConfiguratorsDataSet.Tables[0].Rows.Count == 0)
                    {
                        DataRow ConfiguratorVersionRow = ConfiguratorsDataSet.Tables[0].NewRow();
                        ConfiguratorVersionRow["VersionID"] = new Guid(newConfiguratorData[6]);
                        ConfiguratorVersionRow["ConfiguratorID"] = oCS.ConfiguratorID;
                        ConfiguratorVersionRow["Version"] = oCS.ConfiguratorNewVersion;
                        ConfiguratorVersionRow["WorkingPath"] = oCS.WorkingPath;
                        ConfiguratorVersionRow["PKVersion"] = oCS.PKNewVersion;

                        ConfiguratorsDataSet.Tables[0].Rows.Add(ConfiguratorVersionRow);

                        ConfiguratorsAdapter.Update(ConfiguratorsDataSet, "Versions");
                    }
                    #endregion

                    // Type 0 configurators also update the users' last-update dates on the same
                    // open connection.
                    if (configuratorType == 0)
                    {
                        UpdateLastUpdateDateForUsers(conn);
                    }
                }

                return true;
            }
            catch (Exception e)
            {
                PostMessageToLogFile(e.Message, "AutoloaderLib.AddNewConfigurator");
                return false;
            }
        }

        /// <summary>
        /// Updates the name and secondary fields of an existing Configurators row. Empty secondary
        /// values are stored as NULL. A missing row changes nothing but still returns true.
        /// Exceptions, such as a null secondary string, are logged and return false.
        /// </summary>
        public bool EditConfigurator(ConfiguratorStruct oCS)
        {
            try
            {
                DbConnection conn = DBFactory.GetConnection(this.m_eDataProviderType, Connection_String);

                conn.Open();

                string strQuery = @"SELECT * FROM Configurators WHERE ConfiguratorID = '" + oCS.ConfiguratorID.ToString() + "'";
                DbCommand CommandConfig = DBFactory.GetCommand(this.m_eDataProviderType, strQuery, conn);
                CommandConfig.CommandType = CommandType.Text;
                DbDataAdapter ConfiguratorsAdapter = DBFactory.GetDataAdapter(this.m_eDataProviderType, CommandConfig);
                DataSet ConfiguratorsDataSet = new DataSet();
                DBFactory.GetCommandBuilder(this.m_eDataProviderType, ConfiguratorsAdapter);
                ConfiguratorsAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                ConfiguratorsAdapter.Fill(ConfiguratorsDataSet, "Configurators");

                if (ConfiguratorsDataSet.Tables[0].Rows.Count > 0)
                {
                    ConfiguratorsDataSet.Tables[0].Rows[0]["ConfiguratorName"] = oCS.ConfiguratorName;
                    if (oCS.SecondaryConfiguratorName.Length > 0)
                        ConfiguratorsDataSet.Tables[0].Rows[0]["SecondaryConfiguratorName"] = oCS.SecondaryConfiguratorName;
                    else
                        ConfiguratorsDataSet.Tables[0].Rows[0]["SecondaryConfiguratorName"] = DBNull.Value;
                    if (oCS.SecondaryClassName.Length > 0)
                        ConfiguratorsDataSet.Tables[0].Rows[0]["SecondaryClassName"] = oCS.SecondaryClassName;
                    else
                        ConfiguratorsDataSet.Tables[0].Rows[0]["SecondaryClassName"] = DBNull.Value;
                    ConfiguratorsAdapter.Update(ConfiguratorsDataSet, "Configurators");
                }

                conn.Close();

                return true;
            }
            catch (Exception e)
            {
                PostMessageToLogFile(e.Message, "AutoloaderLib.EditConfigurator");
                return false;
            }
        }

        /// <summary>
        /// Points the configurator at an existing Versions entry for its new PK version by calling
        /// the GUID overload. It returns false without changes when IsCurrentPKVerExist returns
        /// Guid.Empty, and false after logging any exception.
        /// </summary>
        public bool UpdateConfiguratorPKVersion(ConfiguratorStruct oCS)
        {
            try
            {

                // IsCurrentPKVerExist will return the PK Version ID if the ConfiguratorID,PKNewVersion combo already exists in the Versions table
                Guid newVersionID = IsCurrentPKVerExist(oCS.ConfiguratorID, oCS.PKNewVersion);
                if (newVersionID != Guid.Empty)
                {

                    UpdateConfiguratorPKVersion(newVersionID);
                    return true;
                }
                else
                    return false;

            }
            catch (Exception e)
            {
                PostMessageToLogFile(e.Message, "AutoloaderLib.UpdateConfiguratorPKVersion");
                return false;
            }
        }
        /// <summary>
        /// Validates the session against UpdateServer.
        /// </summary>
        public bool IsSessionIdValid()
        {
            return IsSessionIdValid(this.UpdateServer);
        }

        /// <summary>
        /// Returns true at once if the server still accepts SessionID at bestServer. Otherwise it
        /// signs in again with the stored username, password and key, which refreshes SessionID.
        /// </summary>
        public bool IsSessionIdValid(string bestServer)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            if (m_oDataAccessModule.IsLoggedInRemotely(bestServer, SessionID))
                return true;

            Guid userID = Guid.Empty;

            try
            {
                DateTime dtPasswordExpires = default(DateTime);

                bool blnRet = m_oDataAccessModule.AuthenticateUserSimple(sUsername, sPassword, ref userID, ref SessionID, WebAuthenticationKey, ref dtPasswordExpires);
                // UserID is overwritten even when sign-in fails, with whatever GUID the call left
                // in userID.
                UserID = userID.ToString();
                if (!blnRet)
                    PostMessageToLogFile("SessionID has expired, it is either due to invalid username/password or the server is down!", "AutoloaderLib.IsSessionIdValid");
                return blnRet;
            }
            catch
            {
                oLogUtil.PostMessage("Failed verification of remote login", "AutoloaderLib.IsSessionIDValid");
                return false;
            }
        }

        #endregion

    }
}
