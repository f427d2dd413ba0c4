using System;
using System.Xml;
using System.IO;
using System.Globalization;
using System.Text;
using System.Diagnostics;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// Represents the input parameters for the SaveTemplate Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the SaveTemplateRequest that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class SaveTemplateInputParams
    {
        #region Constants

        /// <summary>
        /// Root element name that GetSerialization writes. LoadSerialization never checks it.
        /// </summary>
        public const string SerializationName = "SaveTemplateInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public clsTemplate Template { get; set; }

        #endregion

        #region Constructor - Destructor

        /// <summary>
        /// Starts with an empty template so that LoadSerialization has an instance to load into.
        /// </summary>
        public SaveTemplateInputParams()
        {
            Template = new clsTemplate();
        }

        /// <summary>
        /// Template must not be null, because both serialization methods dereference it.
        /// </summary>
        public SaveTemplateInputParams(clsTemplate template)
        {
            Template = template;
        }

        #endregion

        #region Methods - Helpers

        public string GetSerialization()
        {
            // Configure the xml Writer Object!
            XmlWriterSettings xmlWriterSettings = XmlSettingHelper.GetSettings();

            // Create a string buffer to store collected components!
            StringBuilder xmlText = new StringBuilder();
            using (XmlWriter xmlWriter = XmlWriter.Create(xmlText, xmlWriterSettings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                // Start writing the serialization!
                xmlWriter.WriteStartElement(SaveTemplateInputParams.SerializationName);
                xmlWriter.WriteAttributeString("version", SaveTemplateInputParams.SerializationVersion.ToString(culture));

                xmlWriter.WriteStartElement("Template");
                // The nested template XML is escaped as text, and InnerText restores it on load.
                xmlWriter.WriteString(Template.GetSerialization());
                xmlWriter.WriteEndElement();

                // End writing the serialization!
                xmlWriter.WriteEndElement();

                xmlWriter.Flush();
            }

            return xmlText.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }

            // Load xml document from the string!
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);

            // Start loading the serialization!
            LoadSerialization(xmlDocument.DocumentElement);
        }

        /// <summary>
        /// Only the Template element is read. The version attribute and the root name are ignored.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            CultureInfo invariant = CultureInfo.InvariantCulture;

            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    // Switch on the element name!
                    switch (child.Name)
                    {
                        case "Template":
                            {
                                // Loads into the current Template instance rather than creating a
                                // new one.
                                Template.LoadSerialization(child.InnerText);

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
