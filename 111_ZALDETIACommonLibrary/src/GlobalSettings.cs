using System;
using System.Globalization;

using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    //<Summary>
    // Class:ThreadCultureParameters
    // Description: This class contains the default ThreadCulture 
    // and ThreadUICulture of the thread so that
    // the changes made do not affect other threads
    //<Parameters name= "ThreadCulture">  contains threadCultureinfo</paramname>
    //<Parameters name= "ThreadUICulture"> contains threadUICloculure</paramname>
    //</Parameters>
    //</Summary>
    public class ThreadCultureParameters
    {
        /// <summary>
        /// Holds a thread's culture and UI culture so they can be put back after a temporary
        /// change.
        /// </summary>
        public CultureInfo ThreadCulture; //stores the threadCulture
        public CultureInfo ThreadUICulture; //stores the threadUICulture
    }

    public class GlobalSettings : WELLERIABinarySerializationDictionary<String, GlobalSetting>
    {
        #region Binary Serialization

        private const int m_iBinarySerializeVersion = 1;

        protected override Int16 BinarySerializeVersion
        {
            get { return GlobalSettings.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(GlobalSetting); }
        }

        #endregion

        /// <summary>
        /// Gets an XML serialization string of this object.
        /// </summary>
        /// <returns>XML Serialization of this object in string form.</returns>
        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter oXMLWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                oXMLWriter.WriteStartElement("GlobalSettings");
                // Settings are written in dictionary enumeration order, which is not guaranteed to
                // follow insertion order.
                foreach (GlobalSetting oGlobalSetting in this.Values)
                {
                    oGlobalSetting.GetSerialization(oXMLWriter);
                }
                oXMLWriter.WriteEndElement();
            }
            return myStringBuilder.ToString();
        }



        /// <summary>
        /// Loads an XML serialization string of this object.
        /// </summary>
        /// <param name="xml">XML Serialization of this object in string form.</param>
        public void LoadSerialization(String xml)
        {
            if (!String.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);
                // The whole document is passed so the lookup below can find GlobalSettings as the
                // root element.
                this.LoadSerialization(doc);
            }
        }



        /// <summary>
        /// Loads XML retrieved starting at the given node.
        /// </summary>
        /// <param name="rootNode">Node marking the begining of XML for this object.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                // rootNode must be the parent of the GlobalSettings element. Passing that element
                // itself makes SelectSingleNode return null and the chain throw.
                XmlNodeList ruleNodes = rootNode.SelectSingleNode("GlobalSettings").SelectNodes("Setting");
                foreach (XmlNode writer in ruleNodes)
                {

                    GlobalSetting oGlobalSettings = new GlobalSetting();
                    oGlobalSettings.LoadSerialization(writer);
                    // Add throws ArgumentException on a duplicate name, including a name already
                    // in the dictionary before loading.
                    this.Add(oGlobalSettings.Name, oGlobalSettings);
                }
            }

        }
    }

    public class GlobalSetting : WELLERIABinarySerializationWithKey
    {
        #region Binary Serialization

        private const int m_iBinarySerializeVersion = 1;

        #endregion

        #region CTOR

        public GlobalSetting()
            : base()
        {
        }



        public GlobalSetting(String name, String value)
            : this()
        {
            this.Name = name;
            this.Value = value;
        }

        #endregion



        public String Name { get; set; }
        public String Value { get; set; }

        #region IAWTSList Members

        /// <summary>
        /// The setting name is the dictionary key, so two settings with the same Name cannot
        /// coexist.
        /// </summary>
        public override Object Key
        {
            get { return Name; }
        }

        #endregion

        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            writer.WriteOptimized(GlobalSetting.m_iBinarySerializeVersion);

            writer.WriteOptimized(Name);
            writer.WriteOptimized(Value);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != GlobalSetting.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            Name = reader.ReadOptimizedString();
            Value = reader.ReadOptimizedString();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Retrieves this object and returns its XML serialization.
        /// </summary>
        /// <param name="oXMLWriter">Writer to which we should append XML.</param>
        public void GetSerialization(XmlWriter oXMLWriter)
        {

            oXMLWriter.WriteStartElement("Setting");
            {
                // A null Name or Value is written as an empty element.
                oXMLWriter.WriteElementString("Name", this.Name);
                oXMLWriter.WriteElementString("Value", this.Value);
            }
            oXMLWriter.WriteEndElement();
        }

        /// <summary>
        /// Loads this object with the values retrieved from the given node.
        /// </summary>
        /// <param name="rootNode">Node marking the start of this object's XML serialization.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                // Name must hold text. An empty Name element has no FirstChild and
                // throws NullReferenceException; an empty Value element loads as an empty string.
                Name = rootNode.SelectSingleNode("Name").FirstChild.Value.ToString();
                Value = rootNode.SelectSingleNode("Value").InnerText;
            }
        }

    }
}
