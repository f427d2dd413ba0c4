/*
 * Holds display strings for one logical drive, identified by its root such as "c:", and moves them
 * between WMI, XML and callers. A new instance holds "Not Available" in every field.
 * GetLogicalDiskInfo overwrites those fields from the Win32_LogicalDisk instance for that root and
 * turns sizes into comma-grouped megabyte text. GetSerialization writes the six strings as a
 * logicaldisk element whose children each carry one Value attribute, and LoadSerilization or
 * LoadSerialization read that shape back, so the element names in both places must stay in step.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Management;
using System.Xml;
using System.Text;

namespace ZALDETIA.AutoloaderLib
{
    public class LogicalDisk
    {
        #region Private Members

        /// <summary>
        /// Used as given as the key in the WMI path, so its exact form (such as "c:") is what the
        /// Win32_LogicalDisk lookup receives.
        /// </summary>
        private string m_sRootDirectory;
        private string m_sLogicalDiskName;
        private string m_sLogicalDiskDescription;
        private string m_sLogicalDiskType;
        private string m_sLogicalDiskFileSystem;
        private string m_sLogicalDiskSize;
        private string m_sLogicalDiskFreeSpace;
        /// <summary>
        /// Group size for InsertComma: one comma every three digits, counted from the right.
        /// </summary>
        private const int INS_COMMA = 3;

        #endregion

        #region Public Methods

        public LogicalDisk(string rootDirectory)
        {
            m_sRootDirectory = rootDirectory;
            m_sLogicalDiskName = "Not Available";
            m_sLogicalDiskDescription = "Not Available";
            m_sLogicalDiskType = "Not Available";
            m_sLogicalDiskFileSystem = "Not Available";
            m_sLogicalDiskSize = "Not Available";
            m_sLogicalDiskFreeSpace = "Not Available";
        }

        /// <summary>
        /// Fills the fields inside one try block. If any step throws (the lookup fails, a property
        /// is null or a parse fails), the method stops there silently. Fields set before the
        /// failure keep their new values and the rest keep what they held before.
        /// </summary>
        public void GetLogicalDiskInfo()
        {
            try
            {
                ManagementPath mp = new ManagementPath();
                mp = ManagementPath.DefaultPath;
                // With root "c:" the relative path becomes Win32_LogicalDisk='c:', which selects
                // that single instance by its key.
                mp.RelativePath = "Win32_LogicalDisk='" + m_sRootDirectory + "'";
                ManagementObject moc = new ManagementObject(mp);
                // Get loads the instance's properties, and the indexer reads below depend on it.
                moc.Get();

                m_sLogicalDiskName = moc["Name"].ToString();
                m_sLogicalDiskDescription = moc["Description"].ToString();
                m_sLogicalDiskFileSystem = moc["FileSystem"].ToString();
                
                // DriveType arrives as a number; it is parsed to Int32 and passed to an
                // EnumConverter built for the type of driveTypes, which returns the matching
                // member name in place of the number.
                m_sLogicalDiskType = moc["DriveType"].ToString();
                Enum driveTypes = DriveType.Unknown; 
                EnumConverter typeConverter = new EnumConverter(driveTypes.GetType());
                m_sLogicalDiskType = typeConverter.ConvertToString(Int32.Parse(m_sLogicalDiskType));

                string numToConvert = moc["Size"].ToString();
                long longNumToConvert = long.Parse(numToConvert);
                // Integer division by 1,024,000: a Size of 512,000,000,000 bytes gives 500000,
                // InsertComma makes that "500,000", and the suffix gives "500,000 MB". Any
                // remainder is dropped.
                numToConvert = (longNumToConvert / 1024000).ToString();
                numToConvert = InsertComma(numToConvert);
                m_sLogicalDiskSize = numToConvert + " MB";

                numToConvert = moc["FreeSpace"].ToString();
                longNumToConvert = long.Parse(numToConvert);
                numToConvert = (longNumToConvert / 1024000).ToString();
                numToConvert = InsertComma(numToConvert);
                m_sLogicalDiskFreeSpace = numToConvert + " MB";
            }
            catch
            {
            }
        }

        /// <summary>
        /// Serializes the LogicalDisk object and exposes its contents as an XML string 
        /// and can be retrieved into a new object by calling 
        /// LoadSerialization
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            // Create XML writer.
            StringBuilder stringBuilder = new StringBuilder();
            System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
            settings.Indent = true;
            // Leaving out the XML declaration produces a bare fragment, which clsMachineInfo can
            // embed inside its own document with WriteRaw.
            settings.OmitXmlDeclaration = true;

            System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(stringBuilder, settings);

            xmlWriter.WriteStartElement("logicaldisk");
            xmlWriter.WriteStartElement("name");
            xmlWriter.WriteAttributeString("Value", m_sLogicalDiskName);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("description");
            xmlWriter.WriteAttributeString("Value", m_sLogicalDiskDescription);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("type");
            xmlWriter.WriteAttributeString("Value", m_sLogicalDiskType);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("filesystem");
            xmlWriter.WriteAttributeString("Value", m_sLogicalDiskFileSystem);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("size");
            xmlWriter.WriteAttributeString("Value", m_sLogicalDiskSize);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("freespace");
            xmlWriter.WriteAttributeString("Value", m_sLogicalDiskFreeSpace);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            
            // Close writer.
            xmlWriter.Flush();
            // Closing the writer completes the element in stringBuilder before its text is
            // returned.
            xmlWriter.Close();
            xmlWriter = null;

            return stringBuilder.ToString();
        }

        /// <summary>
        /// Populates the LogicalDisk object based on the serialized data passed in.
        /// </summary>
        /// <param name="serializedData">A string value obtained from calling the GetSerialization method
        /// on an instance of this object</param>
        public void LoadSerilization(string serializedData)
        {
            // Parses the whole string and passes its root element, which should be logicaldisk, to
            // the node overload.
            XmlDocument xmlDoc2 = new XmlDocument();
            xmlDoc2.LoadXml(serializedData);
            XmlNode rootNode = xmlDoc2.DocumentElement;
            LoadSerialization(rootNode);
        }

        /// <summary>
        /// Populates the LogicalDisk object based on the serialized data passed in.
        /// </summary>
        /// <param name="node">An Xml Node containing the LogicalDisk information</param>
        public void LoadSerialization(XmlNode node)
        {
            // Each child is found by name under node and its first attribute is read. A missing
            // child gives a null node, so GetAttrValue throws, and any fields read before that
            // point have already been overwritten.
            XmlNode childNode;
            childNode = node.SelectSingleNode("name");
            m_sLogicalDiskName = GetAttrValue(childNode, 0);
            childNode = node.SelectSingleNode("description");
            m_sLogicalDiskDescription = GetAttrValue(childNode, 0);
            childNode = node.SelectSingleNode("type");
            m_sLogicalDiskType = GetAttrValue(childNode, 0);
            childNode = node.SelectSingleNode("filesystem");
            m_sLogicalDiskFileSystem = GetAttrValue(childNode, 0);
            childNode = node.SelectSingleNode("size");
            m_sLogicalDiskSize = GetAttrValue(childNode, 0);
            childNode = node.SelectSingleNode("freespace");
            m_sLogicalDiskFreeSpace = GetAttrValue(childNode, 0);
        }

        #endregion

        #region Properties

        public string LogicalDiskName 
        {
            get { return m_sLogicalDiskName; }
        }

        public string LogicalDiskDescription
        {
            get { return m_sLogicalDiskDescription; }
        }

        public string LogicalDiskType
        {
            get { return m_sLogicalDiskType; }
        }

        public string LogicalDiskFileSystem
        {
            get { return m_sLogicalDiskFileSystem; }
        }

        public string LogicalDiskSize
        {
            get { return m_sLogicalDiskSize; }
        }

        public string LogicalDiskFreeSpace
        {
            get { return m_sLogicalDiskFreeSpace; }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Inserts commas from right to left using positions based on the original length, so each
        /// insert lands to the left of earlier ones and does not shift them. For "1234567" (length
        /// 7), a comma goes in at 4 to give "1234,567", then at 1 to give "1,234,567". Strings of
        /// three or fewer characters come back unchanged.
        /// </summary>
        private string InsertComma(string input)
        {
            string strReturn = input;
            int iStrLen = input.Length;
            for (int i = INS_COMMA; i < iStrLen; i += INS_COMMA)
            {
                strReturn = input.Insert(iStrLen - i, ",");
                input = strReturn;
            }
            return strReturn;
        }

        /// <summary>
        /// Returns the value of the attribute at position Count. Every call here passes 0, so the
        /// first attribute, Value in data written by GetSerialization, is the one read.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap map1 = node.Attributes;
            return map1.Item(Count).Value;
        }

        #endregion
    }
}
