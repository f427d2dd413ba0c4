using System;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Loads and saves one user's column preferences in AttributeDisplaySettings.xml, a file shared
    /// by all users. Each user is kept as a User element whose name attribute holds the user name.
    /// </summary>
    public class AttributeDisplayConfig
    {
        #region MEMBER VARS

        private string m_sAssemblyPath;
        private string m_sUserName;
        private XmlDocument m_xdSettings;
        private XmlNode m_nodeUserSettings;

        private AttributeConfigSettingList m_alSettings;

        #endregion

        #region CONSTRUCTOR

        public AttributeDisplayConfig(string sAssemblyPath, string sUser)
        {
            m_sAssemblyPath = sAssemblyPath;

            m_sUserName = sUser;

            m_alSettings = new AttributeConfigSettingList();
        }
        #endregion

        #region PROPERTIES

        public string UserName
        {
            get
            {
                return m_sUserName;
            }
            set
            {
                m_sUserName = value;
            }
        }

        public AttributeConfigSettingList Settings
        {
            get
            {
                return m_alSettings;
            }
        }
        #endregion


        #region METHODS

        public void AddSetting(AttributeConfigSetting oSetting)
        {
            m_alSettings.Add(oSetting);
        }

        public void ClearSettings()
        {
            m_alSettings.Clear();
        }

        /// <summary>
        /// Settings read from the file are added to the current list without clearing it first, so
        /// calling this twice gives duplicates unless ClearSettings is called in between.
        /// </summary>
        public void LoadSettingsXML(bool bSharedAppFolderForTerminalServices, string sTerminalServerDatabaseDirectory)
        {
            string sFileLocation = "";
            bool bGrillePatternFound = false;

            // In a terminal session with the shared folder option on, the file is taken from the
            // given directory; otherwise it sits next to the assembly.
            if ((bSharedAppFolderForTerminalServices) && (TerminalServer.TerminalServer.IsTerminalSession()))
            {
                sFileLocation = sTerminalServerDatabaseDirectory + "\\AttributeDisplaySettings.xml";
            }
            else
            {
                sFileLocation = m_sAssemblyPath;

                // The file name is cut off, leaving the assembly's folder.
                sFileLocation = System.IO.Path.GetDirectoryName(sFileLocation);
                sFileLocation += "\\AttributeDisplaySettings.xml";
            }

            if (File.Exists(sFileLocation))
            {
                m_xdSettings = new XmlDocument();
                m_xdSettings.Load(sFileLocation);

                XmlNode nodeSettings = m_xdSettings.SelectSingleNode("settings");

                //Determine if the node settings already exists for this user
                XmlNode nodeSettingForUser = null;
                if (nodeSettings != null)
                {


                    //First, try matching on the name attribute the parent node User
                    foreach (XmlNode nodeUser in nodeSettings.SelectNodes("User"))
                    {
                        XmlAttribute attName = nodeUser.Attributes?["name"];
                        if (attName != null && attName.Value == m_sUserName)
                        {
                            nodeSettingForUser = nodeUser;
                            break;
                        }
                    }
                    // Older files name the element "User-<name>". A user name that is not a valid
                    // XPath name makes SelectSingleNode throw, and the exception is swallowed so
                    // that case reads as "not found".
                    if (nodeSettingForUser == null)
                    {
                        //Try the old version of settings files where username is part of the node name, so find the node based on node name
                        try
                        {
                            nodeSettingForUser = nodeSettings.SelectSingleNode("User-" + m_sUserName);
                        }
                        catch (Exception ex)
                        {
                            //Do not need to do anything here, it is simply a test to see if node given is valid
                        }
                    }
                }

                if (nodeSettingForUser != null)
                {
                    m_nodeUserSettings = nodeSettingForUser;

                    AttributeConfigSetting oSetting;
 
                    foreach (XmlNode node in nodeSettingForUser.ChildNodes)
                    {
                        oSetting = new AttributeConfigSetting();

                        XmlNode nodeSetting;
                        nodeSetting = node.SelectSingleNode("Name");
                        if (nodeSetting != null)
                        {
                            oSetting.Name = nodeSetting.InnerText;
                        }

                        nodeSetting = node.SelectSingleNode("Value");
                        if (nodeSetting != null)
                        {
                            // Text that fails to parse leaves Enabled at its default of true.
                            bool bEnabled = true;
                            if (Boolean.TryParse(nodeSetting.InnerText, out bEnabled))
                            {
                                oSetting.Enabled = bEnabled;
                            }
                        }

                        nodeSetting = node.SelectSingleNode("Order");
                        if (nodeSetting != null)
                        {
                            oSetting.Order = Convert.ToInt32(nodeSetting.InnerText);
                        }

                        nodeSetting = node.SelectSingleNode("CheckConsistency");
                        if (nodeSetting != null)
                        {
                            bool bCheckConsis;
                            if (Boolean.TryParse(nodeSetting.InnerText, out bCheckConsis))
                            {
                                oSetting.CheckConsistency = bCheckConsis;
                            }
                            else if (oSetting.Name.Equals("Grille Pattern"))
                            {
                                //Cant check consistency for this option, since grille patter is stored in also
                                oSetting.CheckConsistency = false;
                            }
                            else if (oSetting.Name.Equals("Grille Application"))
                            {
                                //Cant check consistency for this option, since grille app is stored in also
                                oSetting.CheckConsistency = false;
                            }

                            // Set whenever the element exists, even if its text is invalid, so the
                            // element gets written back on save.
                            oSetting.ConsistnecyCheckEnabled = true;
                        }

                        // Name defaults to an empty string, so Equals is safe here even when the
                        // Name element is missing.
                        if (oSetting.Name.Equals("Grille Pattern"))
                        {
                            bGrillePatternFound = true;
                        }

                        nodeSetting = node.SelectSingleNode("ColumnWidth");
                        if (nodeSetting != null)
                        {
                            int iWidth;
                            // Widths that are zero, negative or not numbers are ignored, so
                            // ColumnWidth stays -1, which means no width was saved.
                            if (Int32.TryParse(nodeSetting.InnerText, out iWidth) && (iWidth > 0))
                            {
                                oSetting.ColumnWidth = iWidth;
                            }
                        }

                        m_alSettings.Add(oSetting);
                    }
                }

            }
            else
            {
                m_xdSettings = new XmlDocument();
                m_xdSettings.AppendChild(m_xdSettings.CreateElement("settings"));
            }

            // The fallback Grille Pattern entry keeps Order -1 and is added when the file is
            // missing, when the user has no node, or when the user's node has no such entry.
            if (bGrillePatternFound == false)
            {
                //Found that this column did not exist in this file, which will cause sorting issues with the QueryUI.
                //So lets add it manually
                var oSetting = new AttributeConfigSetting();
                oSetting.Name = "Grille Pattern";
                oSetting.Enabled = true;
                oSetting.CheckConsistency = false;
                oSetting.ConsistnecyCheckEnabled = true;
                //This should be a special indicator to the set that does the sorting, that it should default to the beginning
                m_alSettings.Add(oSetting);
            }
        }


        /// <summary>
        /// Uses the same path rule as LoadSettingsXML. It depends on LoadSettingsXML having run
        /// first, because m_xdSettings is null until then.
        /// </summary>
        public void SaveSettingsXML(bool bSharedAppFolderForTerminalServices, string sTerminalServerDatabaseDirectory)
        {
            string sFileLocation = "";


            if ((bSharedAppFolderForTerminalServices) && (TerminalServer.TerminalServer.IsTerminalSession()))
            {
                sFileLocation = sTerminalServerDatabaseDirectory + "\\AttributeDisplaySettings.xml";
            }
            else
            {
                sFileLocation = m_sAssemblyPath;

                sFileLocation = System.IO.Path.GetDirectoryName(sFileLocation);
                sFileLocation += "\\AttributeDisplaySettings.xml";
            }


            //The memorystream is needed to prevent any space indentation in CDataSection written during UserName serialization
            var mem = new MemoryStream();
            XmlWriter.Create(mem, XmlSettingHelper.GetSettings());

            //If the user node already exists, we need to remove it to prevent duplicate nodes
            //for this user because there can only ever be 1 node for each user defined in the XML file
            if (m_nodeUserSettings != null)
            {
                //Remove the user settings node, since we can not have duplicates
                m_xdSettings.SelectSingleNode("settings").RemoveChild(m_nodeUserSettings);
            }


            //Create the new User node where settings will be saved,
            //with the user's username as its name attribute
            XmlNode nodeUser;
            nodeUser = m_xdSettings.CreateNode(XmlNodeType.Element, "User", "");
            XmlAttribute attName = m_xdSettings.CreateAttribute("name");
            attName.Value = m_sUserName;
            nodeUser.Attributes.Append(attName);

            XmlNode nodeSetting;
            XmlNode nodeSub;
            foreach (AttributeConfigSetting oSetting in m_alSettings)
            {
                nodeSetting = m_xdSettings.CreateNode(XmlNodeType.Element, "DisplayColumn", "");

                //Setting Name should be a CDATA, becaus eit might have invalid xml chars such as space
                nodeSub = m_xdSettings.CreateNode(XmlNodeType.Element, "Name", "");
                // CDATA keeps any text in the name. A name that contains "]]>" cannot be put into
                // a CDATA section.
                nodeSub.InnerXml = (m_xdSettings.CreateCDataSection(oSetting.Name)).OuterXml;

                nodeSetting.AppendChild(nodeSub);

                nodeSub = m_xdSettings.CreateNode(XmlNodeType.Element, "Value", "");
                nodeSub.InnerText = (oSetting.Enabled.ToString());
                nodeSetting.AppendChild(nodeSub);

                nodeSub = m_xdSettings.CreateNode(XmlNodeType.Element, "Order", "");
                nodeSub.InnerText = (oSetting.Order.ToString());
                nodeSetting.AppendChild(nodeSub);

                // CheckConsistency is written only when it was present at load or when the entry
                // was added as the Grille Pattern fallback.
                if (oSetting.ConsistnecyCheckEnabled)
                {
                    nodeSub = m_xdSettings.CreateNode(XmlNodeType.Element, "CheckConsistency", "");
                    nodeSub.InnerText = (oSetting.CheckConsistency.ToString());
                    nodeSetting.AppendChild(nodeSub);
                }

                if (oSetting.ColumnWidth > 0)
                {
                    nodeSub = m_xdSettings.CreateNode(XmlNodeType.Element, "ColumnWidth", "");
                    nodeSub.InnerText = (oSetting.ColumnWidth.ToString());
                    nodeSetting.AppendChild(nodeSub);
                }

                nodeUser.AppendChild(nodeSetting);
            }


            XmlNode nodeBase;
            nodeBase = m_xdSettings.SelectSingleNode("settings");

            if (nodeBase != null)
            {
                if (nodeBase.ChildNodes.Count == 0)
                {
                    nodeBase.AppendChild(nodeUser);
                }
                else
                {
                    //Need to put it before the first child, to ensure each user node is on top of eachother.
                    //This is necesssary because the load order is reversed from the display order
                    nodeBase.InsertBefore(nodeUser, nodeBase.FirstChild);
                }

                m_nodeUserSettings = nodeUser;
            }

            //Terminate memorystream CDataSection with space problem
            if (mem != null)
            {
                mem.Close();
                mem.Dispose();
                mem = null;
            }

            // The whole document is written, so the entries of every other user loaded from the
            // file are kept. Saves made by others since this load are overwritten.
            m_xdSettings.Save(sFileLocation);
        }
        #endregion

    }

    /// <summary>
    /// One column preference. Order -1 and ColumnWidth -1 mean no value was set, and Enabled
    /// defaults to true.
    /// </summary>
    public class AttributeConfigSetting
    {
        #region MEMBER VARS

        private string m_sName;
        private int m_iOrder;
        private bool m_bEnabled;
        private bool m_bCheckConsistency;
        private bool m_bConsistnecyCheckEnabled;

        #endregion

        #region CONSTRUCTOR

        public AttributeConfigSetting()
        {
            m_sName = "";
            m_bEnabled = true;
            m_bCheckConsistency = false;
            m_bConsistnecyCheckEnabled = false;
            m_iOrder = -1;
            ColumnWidth = -1;
        }
        #endregion

        #region PROPERTIES

        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        public int Order
        {
            get
            {
                return m_iOrder;
            }
            set
            {
                m_iOrder = value;
            }
        }

        public bool Enabled
        {
            get
            {
                return m_bEnabled;
            }
            set
            {
                m_bEnabled = value;
            }
        }

        public bool CheckConsistency
        {
            get
            {
                return m_bCheckConsistency;
            }
            set
            {
                m_bCheckConsistency = value;
            }
        }

        public bool ConsistnecyCheckEnabled
        {
            get
            {
                return m_bConsistnecyCheckEnabled;
            }
            set
            {
                m_bConsistnecyCheckEnabled = value;
            }
        }

        public int ColumnWidth { get; set; }

        #endregion
    }
}
