/*
 * Loads the application configuration into this partial class from one of two sources: a pair of
 * flat key/value files in the working directory, or the encrypted and IP config files in the
 * executing assembly's folder or an override folder. Initialize picks the source, chooses the
 * local user database file, optionally writes the flat files for later runs, and feeds the
 * settings through LoadConfiguration. LoadConfiguration dispatches elements to ProcessNode and
 * then rebuilds the resource scheduling configuration. A second pass can apply *.config2.enc
 * overrides, and terminal sessions can move the database path. GetSerialization and
 * LoadSerialization carry changed values and the raw config XML across as an XML string.
 */
using System.Reflection;
using System.Drawing;
using System.IO;
using System.Xml;
using System.Data.SqlClient;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Net.Sockets;
using System.Text;
using System.Xml.XPath;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;

using ZALDETIA.CommonLibrary.TerminalServer;


namespace ZALDETIA.ApplicationConfiguration
{
    public partial class clsApplicationConfiguration : ILoginConfiguration
    {
        public void ReInitialize(string OverridePath, bool SkipApplicationBranding)
        {
            // The flag must be stored before Initialize, because Initialize reads it to decide
            // whether the *.config2.enc override pass runs.
            m_bSkipApplicationBranding = SkipApplicationBranding;
            Initialize(OverridePath);
            // Runs last so it acts on the settings just loaded by Initialize.
            SetOverrideCenterPointDatabaseConnectionString();
        }

        /// <summary>
        /// Initializes all properties of the configuration
        /// NOTE: IT IS FUNDAMENTAL that we find the config file in the same
        /// directory as this dll is called from.
        /// </summary>
        private void Initialize(string sOverRidePath)
        {
            ClearConfigSettings(sOverRidePath);
            // In defaults-only mode nothing is read from disk, so whatever ClearConfigSettings
            // left in place stays.
            if (m_bDefaultsOnly) return;
            // Set to true here and never changed, so the dictionary path is taken both when the
            // settings are loaded and when they are applied below.
            bool bUseFlatConfigFile = true;

            string ConfigString = null;

            bool bUsedConfigFlatFile = false;
            System.Collections.Generic.Dictionary<string, string> ConfigSettings = new System.Collections.Generic.Dictionary<string, string>();
            System.Collections.Generic.Dictionary<string, string> SpecialConfigSettings = new System.Collections.Generic.Dictionary<string, string>();

            // These defaults are set before any source is read, so a loaded setting with the same
            // meaning can replace them.
            UseEnhancedDragAndDropCopy = true;
            UpdatePKMessageForTwoStepUser = string.Empty;

            // The flat file is looked up by a relative name, so it resolves against the current
            // working directory, not the assembly folder used below.
            if (m_bAllowUseAppConfigFlatFile && File.Exists("oConfigSettings.txt"))
            {
                // let us use file system environment with no encryption nor IP
                string[] seperator = { "!@#$%^&*" }; // uncommon sequence of character so we do not get confused with actual setting contents.
                // The text alternates key, separator, value, separator. For example, "a" SEP "1"
                // SEP "b" SEP "2" SEP splits into five parts: "a", "1", "b", "2" and a trailing
                // empty string. The loop stops at i < 4, so it adds the pairs a=1 and b=2 and
                // skips the empty tail. A key that repeats makes Dictionary.Add throw.
                string[] FlatFileContents = System.IO.File.ReadAllText("oConfigSettings.txt").Split(seperator,System.StringSplitOptions.None );
                for (int i = 0; i < FlatFileContents.Length - 1; i += 2)
                {
                    ConfigSettings.Add(FlatFileContents[i], FlatFileContents[i + 1]);
                }

                // This second file is read without an existence check, so ReadAllText throws if it
                // is absent. It is split into pairs the same way as the first file.
                string[] SpecialFlatFileContents = System.IO.File.ReadAllText("oSpecialConfigSettings.txt").Split(seperator, System.StringSplitOptions.None);
                for (int i = 0; i < SpecialFlatFileContents.Length - 1; i += 2)
                {
                    SpecialConfigSettings.Add(SpecialFlatFileContents[i], SpecialFlatFileContents[i + 1]);
                }

                string CenterPointBasePath;
                // Only null selects the assembly folder here; any other value, including an empty
                // string, is used as the folder path.
                if (sOverRidePath == null)
                {
                    CenterPointBasePath = Assembly.GetExecutingAssembly().Location;
                    CenterPointBasePath = System.IO.Path.GetDirectoryName(CenterPointBasePath);
                }
                else
                {
                    CenterPointBasePath = sOverRidePath;
                }

                // The .sdf file takes precedence over the .mdb file. Otherwise the SQLite file is used,
                // which the local data access creates on first start when it is missing.
                if (File.Exists(CenterPointBasePath + "/" + "centerpoint.sdf"))
                {
                    sLocalUserDatabase = CenterPointBasePath + "/" + "centerpoint.sdf";
                }
                else if (File.Exists(CenterPointBasePath + "/" + "centerpoint.mdb"))
                {
                    sLocalUserDatabase = CenterPointBasePath + "/" + "centerpoint.mdb";
                }
                else
                {
                    // This path is chosen even when no file exists at it.
                    sLocalUserDatabase = CenterPointBasePath + "/" + "centerpoint.db3";
                }

                // Only the presence of the NoCustomerPrice marker file matters, not its contents.
                // When it is absent, bUploadCustomerPricing keeps whatever value it had before.
                if (System.IO.File.Exists(CenterPointBasePath + "/" + @"NoCustomerPrice"))
                {
                    bUploadCustomerPricing = false;
                }

                bUsedConfigFlatFile = true;
            }

            if (!bUsedConfigFlatFile)
            {
                // load from environment using encrypted and IP files
                Encryption enc = new Encryption();

                string sFileName;
                if (sOverRidePath == null)
                {
                    sFileName = Assembly.GetExecutingAssembly().Location;
                    sFileName = System.IO.Path.GetDirectoryName(sFileName);
                }
                else
                {
                    sFileName = sOverRidePath;
                }
                // exe file location
                if (File.Exists(sFileName + "/" + "centerpoint.sdf"))
                {
                    sLocalUserDatabase = sFileName + "/" + "centerpoint.sdf";
                }
                else if (File.Exists(sFileName + "/" + "centerpoint.mdb"))
                {
                    sLocalUserDatabase = sFileName + "/" + "centerpoint.mdb";
                }
                else
                {
                    sLocalUserDatabase = sFileName + "/" + "centerpoint.db3";
                }

                // The same folder that was searched for the database files is searched here for
                // the encrypted and plain config files.
                DirectoryInfo dirConfigDirectory = new DirectoryInfo(sFileName);

                System.IO.FileInfo[] encConfig = dirConfigDirectory.GetFiles("*.config.enc");
                System.IO.FileInfo[] openConfig = dirConfigDirectory.GetFiles("*.config");

                if (bUseFlatConfigFile)
                {
                    // The out parameters replace the two empty dictionaries created above, and the
                    // returned string is later kept in m_sConfigXML for serialization.
                    ConfigString = enc.DecryptAndUpdateIPWithXmlTextReader(GetOrderedEncryptConfigFiles(encConfig), GetOrderedUnencryptConfigFiles(openConfig), out ConfigSettings, out SpecialConfigSettings);
                }
                else
                {
                    ConfigString = enc.DecryptAndUpdateIP(GetOrderedEncryptConfigFiles(encConfig), GetOrderedUnencryptConfigFiles(openConfig));
                }

                if (System.IO.File.Exists(sFileName + "/" + @"NoCustomerPrice"))
                {
                    bUploadCustomerPricing = false;
                }
            }

            string sWriteFlatFile = string.Empty;
            // Short-circuit order matters: when AppConfigFlatFile is missing, TryGetValue fails
            // and bool.Parse is never reached. A value other than true or false, in any letter
            // case, makes bool.Parse throw a FormatException.
            if (m_bAllowUseAppConfigFlatFile && !bUsedConfigFlatFile && ConfigSettings.TryGetValue("AppConfigFlatFile", out sWriteFlatFile) && bool.Parse(sWriteFlatFile))
            {
                // we required a flat file.  And we did not get it above (from environment), so write us a flat file we can re-use
                System.IO.StreamWriter sw = new System.IO.StreamWriter("oConfigSettings.txt");
                foreach (string sKey in ConfigSettings.Keys)
                {
                    sw.Write(sKey);
                    sw.Write("!@#$%^&*");
                    sw.Write(ConfigSettings[sKey]);
                    sw.Write("!@#$%^&*");
                }
                sw.Close();

                // The special settings go to the second file, which the flat-file branch above
                // reads back unconditionally.
                System.IO.StreamWriter swSpecial = new System.IO.StreamWriter("oSpecialConfigSettings.txt");
                foreach (string sKey in SpecialConfigSettings.Keys)
                {
                    swSpecial.Write(sKey);
                    swSpecial.Write("!@#$%^&*");
                    swSpecial.Write(SpecialConfigSettings[sKey]);
                    swSpecial.Write("!@#$%^&*");
                }
                swSpecial.Close();
            }

            // On the flat-file path ConfigString stays null, so GetSerialization later writes no
            // ConfigFile element.
            m_sConfigXML = ConfigString;
            System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
            if (bUseFlatConfigFile)
            {
                // Standard settings are applied first, then the special XML entries, then the
                // resource scheduling configuration is rebuilt.
                LoadConfiguration(ConfigSettings, SpecialConfigSettings);
            }
            else
            {
                xmldoc.LoadXml(ConfigString);
                LoadConfiguration(xmldoc.DocumentElement);
            }
            if (!m_bSkipApplicationBranding)
            {
                // The override pass runs after the main load, so any setting it contains
                // overwrites the value loaded above.
                InitializeOverrideConfig(sOverRidePath);
            }

            // This runs before the check below, which reads m_sTerminalServerDatabaseDirectory.
            FindTerminalServicesDatabaseDirectory();
            // In a terminal session with the shared app folder enabled, the user database moves to
            // the shared directory unless the entry process is CALNOVIO.EXE. GetEntryAssembly
            // can return null when there is no managed entry point, so that null check has to come
            // before the name test.
            if (bUseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession() &&
                Assembly.GetEntryAssembly() != null && !Assembly.GetEntryAssembly().GetName().CodeBase
                .ToUpper().Contains("CALNOVIO.EXE"))
            {
                // No .db3 candidate is checked in this branch. When neither file exists, the path
                // still ends in centerpoint.mdb.
                if (File.Exists(m_sTerminalServerDatabaseDirectory + "/" + "centerpoint.sdf"))
                {
                    sLocalUserDatabase = m_sTerminalServerDatabaseDirectory + "/" + "centerpoint.sdf";
                }
                else if (File.Exists(m_sTerminalServerDatabaseDirectory + "/" + "centerpoint.mdb"))
                {
                    sLocalUserDatabase = m_sTerminalServerDatabaseDirectory + "/" + "centerpoint.mdb";
                }
                else
                {
                    sLocalUserDatabase = m_sTerminalServerDatabaseDirectory + "/" + "centerpoint.mdb";
                }
            }

            // The favorites count is clamped unless storage is Azure. If
            // DEFAULT_MAX_FAVORITES_COUNT were 20, then 0 or -3 would become 20, 25 would become
            // 20, and 7 would stay 7.
            if (UnitConfigurationStorageLocation != BlobStorageType.Azure)
            {
                if ((MaxMyFavorites <= 0) ||
                    MaxMyFavorites > DEFAULT_MAX_FAVORITES_COUNT)
                    MaxMyFavorites = DEFAULT_MAX_FAVORITES_COUNT;
            }
        }

        /// <summary>
        /// Applies *.config2.enc files from the override folder, or from the assembly folder when
        /// the path is null or empty. It uses the same loader as the main pass, so matching
        /// settings overwrite earlier values.
        /// </summary>
        private void InitializeOverrideConfig(string sOverridePath)
        {
            bool bUseFlatConfigFile = true;
            string sConfigString = null;

            var SpecialConfigSettings = new System.Collections.Generic.Dictionary<string, string>();
            var ConfigSettings = new System.Collections.Generic.Dictionary<string, string>();

            {
                // load from environment using encrypted and ip files
                Encryption enc = new Encryption();

                string sFileName;
                if (string.IsNullOrEmpty(sOverridePath))
                {
                    sFileName = Assembly.GetExecutingAssembly().Location;
                    sFileName = System.IO.Path.GetDirectoryName(sFileName);
                }
                else
                {
                    sFileName = sOverridePath;
                }

                DirectoryInfo dirConfigDirectory = new DirectoryInfo(sFileName);

                System.IO.FileInfo[] encConfig = dirConfigDirectory.GetFiles("*.config2.enc");
                // With no override files present, the method returns and the loaded settings are
                // left unchanged.
                if (encConfig.Length.Equals(0)) return;  //no config2 file
                if (bUseFlatConfigFile)
                {
                    // An empty list is passed in place of the plain config files, so only the
                    // encrypted override files contribute.
                    sConfigString = enc.DecryptAndUpdateIPWithXmlTextReader(GetOrderedEncryptOverrideConfigFiles(encConfig), new System.Collections.Generic.List<FileInfo>(), out ConfigSettings, out SpecialConfigSettings);
                }
                else
                {
                    sConfigString = enc.DecryptAndUpdateIP(GetOrderedEncryptOverrideConfigFiles(encConfig), new System.Collections.Generic.List<FileInfo>());
                }
            }

            if (bUseFlatConfigFile)
            {
                LoadConfiguration(ConfigSettings, SpecialConfigSettings);
            }
            else
            {
                System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
                xmldoc.LoadXml(sConfigString);
                LoadConfiguration(xmldoc.DocumentElement);
            }
        }

        // Serialization rebuilds this object - the returned value of this method would be 
        //passed to the constructor on the Serverside to
        // Defined constructor would call the LoadSerialization method
        public string GetSerialization()
        {
            // A separately constructed instance serves as the baseline. Most values below are
            // written only when they differ from it, and LoadSerialization leaves a field
            // unchanged when its element is missing.
            clsApplicationConfiguration oFakeServerConfiguration = new clsApplicationConfiguration(null, true);
            StringBuilder sbXML = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());
            oWriter.WriteStartElement("ApplicationConfiguration");
            if (bUploadCustomerPricing != oFakeServerConfiguration.UploadCustomerPricing)
            {
                oWriter.WriteStartElement("UploadCustomerPricing");
                oWriter.WriteString(bUploadCustomerPricing.ToString());
                oWriter.WriteEndElement();
            }
            if (sLocalUserDatabase != oFakeServerConfiguration.LocalCenterPointDatabase)
            {
                oWriter.WriteStartElement("LocalCenterPointDatabase");
                oWriter.WriteString(sLocalUserDatabase);
                oWriter.WriteEndElement();
            }
            // WriteRaw inserts the stored XML unescaped as the content of ConfigFile, so
            // LoadSerialization can walk its child elements as real nodes.
            if (!string.IsNullOrEmpty(m_sConfigXML))
            {
                //full application configuration xml
                oWriter.WriteStartElement("ConfigFile");
                oWriter.WriteRaw(m_sConfigXML);
                oWriter.WriteEndElement();
            }
            if (m_sTerminalServerDatabaseDirectory != oFakeServerConfiguration.TerminalServerDatabaseDirectory)
            {
                oWriter.WriteStartElement("TerminalServerDatabaseDirectory");
                oWriter.WriteString(m_sTerminalServerDatabaseDirectory);
                oWriter.WriteEndElement();
            }
            if (m_sPortsFilesDirectory != oFakeServerConfiguration.PortsFilesDirectory)
            {
                oWriter.WriteStartElement("PortsFilesDirectory");
                oWriter.WriteString(m_sPortsFilesDirectory);
                oWriter.WriteEndElement();
            }
            if (m_bForceTerminalServicesShutdown != oFakeServerConfiguration.ForceTerminalServicesShutdown)
            {
                oWriter.WriteStartElement("ForceTerminalServicesShutdown");
                oWriter.WriteString(m_bForceTerminalServicesShutdown.ToString());
                oWriter.WriteEndElement();
            }
            if (m_iMinutesFromWarningToShutdownForTS != oFakeServerConfiguration.MinutesFromWarningToShutdownForTS)
            {
                oWriter.WriteStartElement("MinutesFromWarningToShutdownForTS");
                oWriter.WriteString(m_iMinutesFromWarningToShutdownForTS.ToString());
                oWriter.WriteEndElement();
            }
            // Written whenever the value is non-empty, with no comparison against the baseline.
            if (!string.IsNullOrEmpty(_overrideCPDBConnectionString))
            {
                oWriter.WriteStartElement("OverrideCenterPointConnectionString");
                oWriter.WriteString(_overrideCPDBConnectionString);
                oWriter.WriteEndElement();
            }


            // The root element is closed and the writer flushed before the builder is read;
            // otherwise buffered output could be missing from the returned string.
            oWriter.WriteEndElement();
            oWriter.Flush();
            oWriter.Close();
            return sbXML.ToString();
        }

        public void LoadSerialization(string XML)
        {
            // take XML and deserialize it again...
            System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
            // Malformed XML makes LoadXml throw before any field is changed.
            oDoc.LoadXml(XML);

            System.Xml.XmlNode oNode;
            System.Xml.XmlNode nodeRoot = oDoc.DocumentElement;
            if (nodeRoot == null)
                return;
            oNode = nodeRoot.SelectSingleNode("UploadCustomerPricing");
            if (oNode != null)
            {
                // Values are parsed with bool.Parse and int.Parse, so malformed text throws
                // partway through. Fields assigned before that point keep their new values.
                bUploadCustomerPricing = bool.Parse(oNode.InnerText);
            }

            oNode = nodeRoot.SelectSingleNode("LocalCenterPointDatabase");
            if (oNode != null)
            {
                sLocalUserDatabase = oNode.InnerText;
            }

            oNode = oDoc.DocumentElement.SelectSingleNode("ConfigFile");
            if (oNode != null)
            {
                // Only element children are loaded, and each one goes through the full tree walk.
                // Because of that, the resource scheduling configuration is rebuilt once per child
                // element.
                foreach (XmlNode oConfigNode in oNode.ChildNodes)
                {
                    if (oConfigNode.NodeType == XmlNodeType.Element)
                    {
                        LoadConfiguration(oConfigNode);
                    }
                }
            }

            oNode = nodeRoot.SelectSingleNode("TerminalServerDatabaseDirectory");
            if (oNode != null)
            {
                m_sTerminalServerDatabaseDirectory = oNode.InnerText;
            }

            oNode = nodeRoot.SelectSingleNode("PortsFilesDirectory");
            if (oNode != null)
            {
                m_sPortsFilesDirectory = oNode.InnerText;
            }

            oNode = nodeRoot.SelectSingleNode("ForceTerminalServicesShutdown");
            if (oNode != null)
            {
                m_bForceTerminalServicesShutdown = bool.Parse(oNode.InnerText);
            }

            oNode = nodeRoot.SelectSingleNode("MinutesFromWarningToShutdownForTS");
            if (oNode != null)
            {
                m_iMinutesFromWarningToShutdownForTS = int.Parse(oNode.InnerText);
            }

            oNode = nodeRoot.SelectSingleNode("OverrideCenterPointConnectionString");
            if (oNode != null)
            {
                _overrideCPDBConnectionString = oNode.InnerText;
            }

            // Re-applied after all fields are restored, so a deserialized override connection
            // string takes effect.
            SetOverrideCenterPointDatabaseConnectionString();
        }

        private static List<System.IO.FileInfo> GetOrderedUnencryptConfigFiles(System.IO.FileInfo[] oPossibleIPFiles)
        {
            // These three helpers only pass the candidate files to
            // Encryption.GetOrderedConfigFiles with a fixed name and extension; the selection and
            // ordering happen there.
            return Encryption.GetOrderedConfigFiles(oPossibleIPFiles, "paradigmIP", ".config");

        }

        private static List<System.IO.FileInfo> GetOrderedEncryptConfigFiles(System.IO.FileInfo[] oPossibleEncFiles)
        {
            return Encryption.GetOrderedConfigFiles(oPossibleEncFiles, "Paradigm", ".config.enc");
        }

        private static List<System.IO.FileInfo> GetOrderedEncryptOverrideConfigFiles(System.IO.FileInfo[] oPossibleEncFiles)
        {
            return Encryption.GetOrderedConfigFiles(oPossibleEncFiles, "Paradigm", ".config2.enc");
        }

        /// <summary>
        /// Find our nodes with our desired settings and load them into memory (internally in global class)
        /// </summary>
        private void LoadConfiguration(System.Xml.XmlNode node)
        {
            // The tree walk runs first so that FillResourceSchedulingConfig builds from the values
            // the walk has just set.
            ProcessTree(node);
            FillResourceSchedulingConfig();
        }
        private void FillResourceSchedulingConfig()
        {
            // The current property values are captured and passed in, and the
            // ResourceSchedulingConfiguration object is replaced by a new one. The local-database
            // flag passed is always false.
            bool bUseLocalCenterPointDatabase = false;
            string sSQLServerConnectionString = this.SQLServerConnectionString;
            Color cAlternateRowColor = this.AlternateRowColor;
            bool bResourceScheduleAllowExternalUsers = this.ResourceScheduleAllowExternalUsers;
            bool bResourceScheduleShowInstallLines = this.ResourceScheduleShowInstallLines;
            bool bResourceScheduleShowTouchTimes = this.ResourceScheduleShowTouchTimes;
            bool bResourceScheduleShowInstallLineFields = this.ResourceScheduleShowInstallLineFields;
            bool bConfirmationProcess = ConfirmationProcess;
            bool bResourceSchedulingShowPurchasedPartsColumn = this.ResourceSchedulingShowPurchasedPartsColumn;
            this.ResourceSchedulingConfiguration = new ResourceSchedulingConfiguration(this, bUseLocalCenterPointDatabase, sSQLServerConnectionString, this.ResourceScheduleCommandTimeout, cAlternateRowColor, bConfirmationProcess, bResourceScheduleShowInstallLines, bResourceScheduleShowTouchTimes, bResourceSchedulingShowPurchasedPartsColumn, bResourceScheduleShowInstallLineFields, bResourceScheduleAllowExternalUsers);
        }

        /// <summary>
        /// Each special entry holds raw inner XML keyed by an element name. For example, key
        /// ArchiveConfiguration with value &lt;Item a="1"/&gt; is rebuilt as
        /// &lt;ArchiveConfiguration&gt;&lt;Item a="1"/&gt;&lt;/ArchiveConfiguration&gt; and then
        /// dispatched to that case. A key that is not a valid XML name makes WriteStartElement
        /// throw.
        /// </summary>
        private void LoadConfiguration(System.Collections.Generic.Dictionary<string, string> ConfigSettings, System.Collections.Generic.Dictionary<string, string> SpecialConfigSettings)
        {
            foreach (System.Collections.Generic.KeyValuePair<string, string> kvp in ConfigSettings)
            {
                ProcessStandardConfigurationSetting(kvp.Key, kvp.Value);
            }
            foreach (System.Collections.Generic.KeyValuePair<string, string> kvp in SpecialConfigSettings)
            {
                // rebuild xml doc...
                StringBuilder sb = new StringBuilder();
                System.Xml.XmlWriterSettings oXmlWriterSettings = new XmlWriterSettings() { Indent = true, OmitXmlDeclaration = true };
                XmlWriter oXmlWriter = XmlWriter.Create(sb, oXmlWriterSettings);
                oXmlWriter.WriteStartElement(kvp.Key);
                oXmlWriter.WriteRaw(kvp.Value);
                oXmlWriter.WriteEndElement();
                oXmlWriter.Flush();
                oXmlWriter.Close();
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.LoadXml(sb.ToString());
                // Only ProcessNode runs here, not ProcessTree, so the rebuilt element's children
                // are not visited one by one; its handler receives the whole element.
                ProcessNode(doc.DocumentElement);
            }
            FillResourceSchedulingConfig();
        }
        /// <summary>
        /// Walks in depth-first pre-order: the node itself, then each child subtree in document
        /// order. Children of a recognized section are visited too. Any child whose name is not a
        /// known case falls to the default branch, and its attributes are read as standard
        /// settings.
        /// </summary>
        private void ProcessTree(System.Xml.XmlNode node)
        {
            if (node != null)
            {
                ProcessNode(node);
            }
            if (node.HasChildNodes)
            {
                node = node.FirstChild;
                while (node != null)
                {
                    ProcessTree(node);
                    node = node.NextSibling;
                }
            }
        }
        private void ProcessNode(System.Xml.XmlNode node)
        {
            // Text, comment and other non-element nodes are ignored.
            if (XmlNodeType.Element == node.NodeType)
            {
                string sNodeName = node.Name;
                // A config element and any unknown element both take the default branch, where
                // each attribute becomes a setting name/value pair. Recognized elements do not
                // have their own attributes read as settings.
                bool Default = (sNodeName.Equals("config"));
                if (!Default)
                {
                    switch (sNodeName)
                    {
                        case "BaseQuoteHeader":
                            baseQuoteHeaderConfiguration = new BaseQuoteHeaderConfiguration(node, ref m_sBusinessSegmentText, ref m_sOrderTypeText);
                            break;
                        case "ArchiveConfiguration":
                            // load items we can use to have the template determine location of various documents
                            ArchiveConfiguraton = new ArchiveConfiguraton(node);
                            break;
                        case "FENMERORemotingConfiguration":
                            // create FENMERO endpoint in the Configuration
                            FENMERORemotingConfiguration = new FENMERORemotingConfigurationList(node.InnerXml);
                            break;
                        case "BaseInvoiceCreator":
                            BaseInvoiceCreatorConfig = new BaseInvoiceCreatorConfiguration(node.OuterXml);
                            break;
                        case "LockOutServiceValues":
                            LockOutServiceValues = new LockOutServiceValues(node);
                            break;
                        case "NewQuoteQuestions":
                            NewQuoteQuestions = new NewQuoteQuestionsConfig(node.OuterXml);
                            break;
                        case "SoldToExtraDataField":
                            // This case appends rather than replaces, so every
                            // SoldToExtraDataField element adds an entry, and loading again adds
                            // more.
                            m_lSoldToTabExtraFields.Add(new ExtraField(node));
                            break;
                        case "ClientExtraDataFields":
                            ClientExtraDataConfiguration oClientExtraDataFieldsConfiguration = new ClientExtraDataConfiguration(node);
                            ClientsExtraDataFields = oClientExtraDataFieldsConfiguration.ExtraDataList;
                            break;
                        case "CustomXML":
                            // Keeps a reference to the node itself rather than parsing it.
                            m_oCustomXML = node as System.Xml.XmlElement;
                            break;
                        case "ConfiguratorLimits":
                            GetConfiguratorQtyLimits(node);
                            break;
                        case "TouchTimeConfiguration":
                            // These three cases call LoadConfiguration on existing objects instead
                            // of creating new ones, so those objects must already exist when the
                            // element is reached.
                            TouchTimeConfiguration.LoadConfiguration(node);
                            break;
                        case "ResourceSchedulingConfiguration":
                            ResourceSchedulingConfiguration.LoadConfiguration(node);
                            break;
                        case "ClientSearchConfiguration":
                            ClientSearchConfiguration.LoadConfiguration(node);
                            break;
                        case "DevelopmentFundDiscountPricingSettings":
                            DevFundSettings = new DevelopmentFundDiscountPricingSettings(node);
                            break;
                        case "DataSyncConfiguration":
                            this.DataSyncConfiguration = new DataSyncConfiguration(node);
                            break;
                        case "ProductionBuilderConfiguration":
                            this.ProductBuilderConfiguration = new ProductionBuilderConfiguration(node);
                            break;
                        default:
                            Default = true;
                            break;
                    }
                }
                if (Default)
                {
                    // run through attributes of the config node
                    System.Xml.XmlAttributeCollection attr = node.Attributes;
                    foreach (System.Xml.XmlNode nodeAttribute in attr)
                    {
                        ProcessStandardConfigurationSetting(nodeAttribute.Name, nodeAttribute.Value);
                    }
                }
            }
        }
    }
}
