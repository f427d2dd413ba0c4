/*
 * Builds the contact search screen and its data access object by reflection, using names kept in
 * an encrypted XML settings file, and holds those settings. CentralizedContactsConfiguration loads
 * the file in its constructor into four assembly/class strings plus a list of named headers, each
 * holding named values; SaveConfig writes the same shape back. The factory reads ScreenAssembly
 * and ScreenClass, falls back to a built-in screen and data access class when the screen assembly
 * is empty, and hands the configuration to both created objects. The header and data lists
 * serialize to nested XML fragments that each parent inserts raw and later re-parses from
 * InnerXml.
 */
using System;
using System.Collections;
using System.Text;
using System.Xml;
using System.Reflection;
using WeltaRia;

namespace WeltaRia.CentralizedContacts
{
    public class CentralizedContacts
    {
        /// <summary>
        /// Loads the named assembly and creates ClassName ignoring case, then sets AppObject and
        /// ConfigSettings on the result. Assembly.Load throws if the assembly is not found.
        /// CreateInstance returns null for an unknown type, which becomes the ApplicationException
        /// below. A type that exists but does not implement IDataAccess fails the cast with
        /// InvalidCastException. Config may be null, as on the default path of CreateCCSearchForm.
        /// </summary>
        public static IDataAccess CreateCCDataAccess(string AssemblyName, string ClassName, CentralizedContactsConfiguration Config, ApplicationObject.clsApplicationObject AppObject)
        {
            IDataAccess tmp = null;
            Assembly a = Assembly.Load(AssemblyName);
            if (a != null) 
            {
                tmp = (IDataAccess)a.CreateInstance(ClassName, true);
                if (tmp == null) { throw new ApplicationException("Could not create data access " + AssemblyName + "." + ClassName); }
                tmp.AppObject = AppObject;
                tmp.ConfigSettings = Config;

            }

            return tmp;
        }

        public static ISearchForm CreateCCSearchForm(ApplicationObject.clsApplicationObject AppObject, System.Drawing.Icon FormIcon)
        {
            // A fresh configuration is read from disk on every call; a null or empty DebugAppPath
            // makes it use the folder of the assembly that defines the configuration class.
            CentralizedContactsConfiguration Config = new CentralizedContactsConfiguration(AppObject.AppConfig.DebugAppPath);

            string sAssembly = "";
            string sClass = "";
            ISearchForm tmp = null;

            sAssembly = Config.ScreenAssembly;
            sClass = Config.ScreenClass;

            bool bUseDefault = false;
            // Only an empty, non-null screen assembly selects the built-in screen. The fields
            // start as "" and LoadConfig fills them from InnerText, so a missing file or an empty
            // ScreenAssembly element ends up here, and any configured ScreenClass is then ignored.
            if (sAssembly != null && sAssembly.Length == 0)
            {
                sAssembly = "CentralizedContacts";
                sClass = "WeltaRia.CentralizedContacts.FormBaseSearch";
                bUseDefault = true;
            }


            Assembly a =  Assembly.Load(sAssembly);
            if (a != null) 
            {
                // Same loading rules as CreateCCDataAccess: the class name matches ignoring case,
                // and an unknown type yields null and so the exception below.
                tmp = (ISearchForm)a.CreateInstance(sClass, true );
                if (tmp == null) { throw new ApplicationException("Could not create search screen " + sAssembly + "." + sClass); }
                tmp.FormIcon = FormIcon;

                // The built-in screen gets AppObject directly and a LocalDataAccessSQL built with
                // a null configuration. A configured screen gets no AppObject here, only a data
                // access object created from DataAccessAssembly and DataAccessClass with the full
                // configuration.
                if (bUseDefault)
                {
                    tmp.AppObject = AppObject;
                    tmp.DataAccess = CreateCCDataAccess("CentralizedContacts", "WeltaRia.CentralizedContacts.LocalDataAccessSQL", null, AppObject);

                }
                else
                {
                    tmp.DataAccess = CreateCCDataAccess(Config.DataAccessAssembly, Config.DataAccessClass, Config, AppObject);
                }

                // On both paths ConfigSettings is set on the form last, after DataAccess.
                tmp.ConfigSettings = Config;
            }
            return tmp;
        }
    }



    public class CentralizedContactsConfiguration
    {
        /// <summary>
        /// The file name is joined to m_sAppPath with a backslash, for both loading and saving.
        /// </summary>
        const string m_cConfigFileName = "CentralizedContacts.xml.enc";
        string m_sAppPath;
        /// <summary>
        /// Named groups of settings; a data access class looks up its own header by name, as
        /// DataAccessSQL does with its full class name.
        /// </summary>
        ConfigurationHeaderList m_alConfigurationHeaderList;

            
        string m_sScreenAssembly = "";
        string m_sScreenClass = "";
        string m_sDataAccessAssembly = "";
        string m_sDataAccessClass = "";


        public string ScreenAssembly
        {
            get { return m_sScreenAssembly; }
            set { m_sScreenAssembly = value; }
        }
        public string ScreenClass
        {
            get { return m_sScreenClass; }
            set { m_sScreenClass = value; }
        }
        public string DataAccessAssembly
        {
            get { return m_sDataAccessAssembly; }
            set { m_sDataAccessAssembly = value; }
        }
        public string DataAccessClass
        {
            get { return m_sDataAccessClass; }
            set { m_sDataAccessClass = value; }
        }

        public ConfigurationHeaderList ConfigurationHeaderList
        {
            get { return m_alConfigurationHeaderList; }
            set { m_alConfigurationHeaderList = value; }
        }

        /// <summary>
        /// An empty override path falls back to the folder of this assembly. The constructor loads
        /// the file at once.
        /// </summary>
        public CentralizedContactsConfiguration(string overrideAppPath)
        {
            // Created before LoadConfig so loading can append to it; when the file is absent the
            // list stays empty rather than null.
            m_alConfigurationHeaderList = new ConfigurationHeaderList();

            if (string.IsNullOrEmpty(overrideAppPath))
            {                
                m_sAppPath = System.IO.Path.GetDirectoryName(typeof(CentralizedContactsConfiguration).Assembly.Location);
            }
            else
            {
                m_sAppPath = overrideAppPath;
            }
            LoadConfig();
        }
        /// <summary>
        /// Writes CentralizedContactsConfig with four text elements and a DataList holding the
        /// header list's own XML, then encrypts that text to the path LoadConfig reads. The element
        /// names must match the SelectSingleNode lookups in LoadConfig.
        /// </summary>
        public void SaveConfig()
        {
            System.Text.StringBuilder sBuilder = new StringBuilder();
            XmlWriter objXW = XmlWriter.Create(sBuilder, CommonLibrary.XmlSettingHelper.GetSettings());

            objXW.WriteStartElement("CentralizedContactsConfig");

            objXW.WriteStartElement("DataAccessAssembly");
            objXW.WriteString(m_sDataAccessAssembly);
            objXW.WriteEndElement();

            objXW.WriteStartElement("DataAccessClass");
            objXW.WriteString(m_sDataAccessClass);
            objXW.WriteEndElement();

            objXW.WriteStartElement("ScreenAssembly");
            objXW.WriteString(m_sScreenAssembly);
            objXW.WriteEndElement();

            objXW.WriteStartElement("ScreenClass");
            objXW.WriteString(m_sScreenClass);
            objXW.WriteEndElement();

            objXW.WriteStartElement("DataList");
            // WriteRaw inserts the ConfigurationHeaders fragment as markup, not escaped text, so
            // LoadConfig can take DataList's InnerXml and parse it again as a document.
            objXW.WriteRaw(m_alConfigurationHeaderList.GetSerialization());
            objXW.WriteEndElement();

            objXW.WriteEndElement();


            objXW.Flush();
            objXW.Close();

            WriteFileEnc(m_sAppPath + "\\" + m_cConfigFileName, sBuilder.ToString() );
        }
        void LoadConfig()
        {
            // With no file, every field keeps its empty default. If the file exists but one of the
            // five elements is missing, SelectSingleNode returns null and reading InnerText throws
            // NullReferenceException.
            if (System.IO.File.Exists(m_sAppPath + "\\" + m_cConfigFileName))
            {
                System.Xml.XmlDocument objXD = new XmlDocument();
                CommonLibrary.Security.Encryption enc = new CommonLibrary.Security.Encryption();
                // Decrypt is given the file path, and the text it returns is parsed directly as
                // XML.
                objXD.LoadXml(enc.Decrypt(m_sAppPath + "\\" + m_cConfigFileName));

                m_sDataAccessAssembly = objXD.DocumentElement.SelectSingleNode("DataAccessAssembly").InnerText;
                m_sDataAccessClass = objXD.DocumentElement.SelectSingleNode("DataAccessClass").InnerText;
                m_sScreenAssembly = objXD.DocumentElement.SelectSingleNode("ScreenAssembly").InnerText;
                m_sScreenClass = objXD.DocumentElement.SelectSingleNode("ScreenClass").InnerText;
                // LoadSerialization appends to the list, so loading twice into one instance would
                // add the headers again; the constructor calls this once, on an empty list.
                m_alConfigurationHeaderList.LoadSerialization(objXD.DocumentElement.SelectSingleNode("DataList").InnerXml);
            }
        }
        string GetFile(string FileName)
        {
            string RetVal = "";
            System.IO.StreamReader file = new System.IO.StreamReader(FileName);
            RetVal = file.ReadToEnd();
            file.Close();
            return RetVal;
        }
        void WriteFile(string FileName, string Data)
        {
            System.IO.StreamWriter file = new System.IO.StreamWriter(FileName);
            file.Write(Data);
            file.Close();
        }

        /// <summary>
        /// Encrypts Data and writes it to FileName through the shared encryption helper; LoadConfig
        /// reads it back with Decrypt.
        /// </summary>
        void WriteFileEnc(string FileName, string Data)
        {
            new CommonLibrary.Security.Encryption().Encrypt(Data, FileName);            
            
        }

    }

    /// <summary>
    /// A named group of settings, serialized as ConfigurationHeader with a Name element and a
    /// DataList that wraps a ConfigurationDatas fragment.
    /// </summary>
    public class ConfigurationHeader
    {
        string sName;
        ConfigurationDataList alConfigurationDataList;

        public ConfigurationHeader()
        {
            alConfigurationDataList = new ConfigurationDataList();
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }
        public ConfigurationDataList ConfigurationData
        {

            get { return alConfigurationDataList; }
            set { alConfigurationDataList = value; }
        }

        public string GetSerialization()
        {
            System.Text.StringBuilder sBuilder = new StringBuilder();
            XmlWriter objXW = XmlWriter.Create(sBuilder, CommonLibrary.XmlSettingHelper.GetSettings());

            objXW.WriteStartElement("ConfigurationHeader");

            objXW.WriteStartElement("Name");
            objXW.WriteString(sName);
            objXW.WriteEndElement();

            objXW.WriteStartElement("DataList");
            // Raw insertion again, so LoadSerialization below can read DataList's InnerXml back as
            // a ConfigurationDatas document.
            objXW.WriteRaw(alConfigurationDataList.GetSerialization());
            objXW.WriteEndElement();

            objXW.WriteEndElement();
            objXW.Flush();
            objXW.Close();

            return sBuilder.ToString();
        }

        /// <summary>
        /// Parses a standalone header fragment and passes its root to the node overload;
        /// ConfigurationHeaderList calls the node overload directly for each child.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument objXD = new XmlDocument();
            objXD.LoadXml(serialization);
            LoadSerialization(objXD.DocumentElement);
        }
        /// <summary>
        /// Name and DataList must both be present, or the null node throws. Data entries are
        /// appended to the existing list, so loading into a reused header adds them a second time.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xmlN;
            xmlN = node.SelectSingleNode("Name");
            sName = xmlN.InnerText;

            xmlN = node.SelectSingleNode("DataList");
            alConfigurationDataList.LoadSerialization(xmlN.InnerXml);
        }
    }

    /// <summary>
    /// One named setting with a value and a Required flag; DataAccessSQL.InitalConfigSettings
    /// returns a template list of these.
    /// </summary>
    public class ConfigurationData
    {
        string sName;
        string sValue;
        bool bRequired;

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }
        public string Value
        {

            get { return sValue; }
            set { sValue = value; }
        }
        public bool Required
        {
            get { return bRequired; }
            set { bRequired = value; }
        }

        public string GetSerialization()
        {
            System.Text.StringBuilder sBuilder = new StringBuilder();
            XmlWriter objXW = XmlWriter.Create(sBuilder, CommonLibrary.XmlSettingHelper.GetSettings());

            objXW.WriteStartElement("ConfigurationData");

            objXW.WriteStartElement("Name");
            objXW.WriteString(sName);
            objXW.WriteEndElement();

            objXW.WriteStartElement("Value");
            objXW.WriteString(sValue);
            objXW.WriteEndElement();

            objXW.WriteStartElement("Required");
            // bool.ToString writes "True" or "False", and bool.Parse in LoadSerialization reads
            // those back ignoring case. Any other text, such as "1" or "", throws FormatException.
            objXW.WriteString(bRequired.ToString());
            objXW.WriteEndElement();

            objXW.WriteEndElement();
            objXW.Flush();
            objXW.Close();

            return sBuilder.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument objXD = new XmlDocument();
            objXD.LoadXml(serialization);
            LoadSerialization(objXD.DocumentElement);
        }
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xmlN;
            xmlN = node.SelectSingleNode("Name");
            sName = xmlN.InnerText;

            xmlN = node.SelectSingleNode("Value");
            sValue = xmlN.InnerText;

            xmlN = node.SelectSingleNode("Required");
            bRequired = bool.Parse(xmlN.InnerText);


        }
    }

    /// <summary>
    /// An ArrayList typed only through its indexers, which hide the object ones. The indexers and
    /// GetSerialization cast every element to ConfigurationHeader, so anything else added through
    /// the untyped Add makes them throw InvalidCastException.
    /// </summary>
    public class ConfigurationHeaderList : ArrayList
    {
        /// <summary>
        /// Returns the ConfigurationHeader at the specified index
        /// </summary>
        public ConfigurationHeader this[int indexin]
        {
            get
            {
                return ((ConfigurationHeader)base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }


        /// <summary>
        ///  Returns the ConfigurationHeader with the specified name.
        /// </summary>
        public ConfigurationHeader this[string name]
        {
            // Linear scan that returns the first header whose Name equals name by ordinal string
            // equality, or null when none matches; DataAccessSQL checks for that null.
            get
            {
                foreach (ConfigurationHeader p in this)
                {
                    
                    if (p.Name == name)
                    {
                        return p;
                    } 
                }
                return null;
            }
            // Replaces every header with a matching name, not only the first; when none matches,
            // nothing is added.
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].Name == name)
                    {
                        this[i] = value;
                    }
                }
            }
        }

        /// <summary>
        /// Wraps each header's own fragment in ConfigurationHeaders; an empty list yields just the
        /// wrapper element, which loads back as an empty list.
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder sBuilder = new StringBuilder();
            XmlWriter objXW = XmlWriter.Create(sBuilder, CommonLibrary.XmlSettingHelper.GetSettings());

            objXW.WriteStartElement("ConfigurationHeaders");

            foreach (ConfigurationHeader s in this)
            {

                objXW.WriteRaw(s.GetSerialization());

            }

            objXW.WriteEndElement();
            objXW.Flush();
            objXW.Close();

            return sBuilder.ToString();


        }

        /// <summary>
        /// Each child of the root becomes a new ConfigurationHeader appended to this list; existing
        /// entries are kept.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument objXD = new XmlDocument();
            objXD.LoadXml(sXML);
            ConfigurationHeader objC;
            foreach (XmlNode xmlTmp in objXD.DocumentElement.ChildNodes)
            {
                objC = new ConfigurationHeader();
                objC.LoadSerialization(xmlTmp);
                this.Add(objC);
            }
        }
    }

    /// <summary>
    /// Same typing and lookup rules as ConfigurationHeaderList, for the ConfigurationData entries
    /// within one header.
    /// </summary>
    public class ConfigurationDataList : ArrayList
    {
        /// <summary>
        /// Returns the ConfigurationData at the specified index
        /// </summary>
        public ConfigurationData this[int indexin]
        {
            get
            {
                return ((ConfigurationData)base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }


        /// <summary>
        ///  Returns the ConfigurationData with the specified name.
        /// </summary>
        public ConfigurationData this[string name]
        {
            // First match by Name, or null. DataAccessSQL calls .Value on the result directly, so
            // a header without "Connection String" throws there.
            get
            {
                foreach (ConfigurationData p in this)
                {
                    if (p.Name == name)
                    {
                        return p;
                    }
                }
                return null;
            }
            set
            {
                // Replaces all entries with the given name and adds none when the name is absent.
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].Name == name)
                    {
                        this[i] = value;
                    }
                }
            }
        }

        public string GetSerialization()
        {
            System.Text.StringBuilder sBuilder = new StringBuilder();
            XmlWriter objXW = XmlWriter.Create(sBuilder, CommonLibrary.XmlSettingHelper.GetSettings());

            objXW.WriteStartElement("ConfigurationDatas");

            foreach (ConfigurationData s in this)
            {

                objXW.WriteRaw(s.GetSerialization());

            }
            
            objXW.WriteEndElement();
            objXW.Flush();
            objXW.Close();

            return sBuilder.ToString();


        }
        /// <summary>
        /// Appends one ConfigurationData per child of the root; a child that lacks Name, Value or
        /// Required throws.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument objXD = new XmlDocument();
            objXD.LoadXml(sXML);
            ConfigurationData objC;
            foreach (XmlNode xmlTmp in  objXD.DocumentElement.ChildNodes)
            {
                objC = new ConfigurationData();
                objC.LoadSerialization(xmlTmp);
                this.Add(objC);
            }
        }
    }
    
    /// <summary>
    /// Plain descriptor that names a class by assembly and class name, with display text; it holds
    /// no loading logic.
    /// </summary>
    public class DataAccessClass
    {
        string sDisplayName;
        string sAssemblyName;
        string sClassName;
        string sDescription;

        public string DisplayName
        {
            get { return sDisplayName; }
            set { sDisplayName = value; }
        }
        public string AssemblyName
        {
            get { return sAssemblyName; }
            set { sAssemblyName = value; }
        }
        public string ClassName
        {
            get { return sClassName; }
            set { sClassName = value; }
        }
        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }
        }

    }
    
    /// <summary>
    /// Typed index access for DataAccessClass; an element of another type throws
    /// InvalidCastException when indexed.
    /// </summary>
    public class DataAccessClassList : ArrayList
    {
        public DataAccessClass this[int indexin]
        {
            get
            {
                return ((DataAccessClass)base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }

    }

    /// <summary>
    /// Plain descriptor with the same four fields as DataAccessClass, naming a screen class by
    /// assembly and class name.
    /// </summary>
    public class SearchScreen
    {
        string sDisplayName;
        string sAssemblyName;
        string sClassName;
        string sDescription;

        public string DisplayName
        {
            get { return sDisplayName; }
            set { sDisplayName = value; }
        }
        public string AssemblyName
        {
            get { return sAssemblyName; }
            set { sAssemblyName = value; }
        }
        public string ClassName
        {
            get { return sClassName; }
            set { sClassName = value; }
        }
        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }
        }

    }
 

}
