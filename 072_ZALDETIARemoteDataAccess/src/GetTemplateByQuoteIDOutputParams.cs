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
    /// Represents the output parameters for the GetTemplateByQuoteID Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetTemplateByQuoteIDOutputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetTemplateByQuoteIDOutputParams
    {
        #region Constants

        public const string SerializationName = "GetTemplateByQuoteIDOutputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public clsTemplate Template { get; set; }

        #endregion

        #region Constructor - Destructor

        public GetTemplateByQuoteIDOutputParams()
        {
            Template = new clsTemplate();
        }

        public GetTemplateByQuoteIDOutputParams(clsTemplate template)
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
                xmlWriter.WriteStartElement(GetTemplateByQuoteIDOutputParams.SerializationName);
                xmlWriter.WriteAttributeString("version", GetTemplateByQuoteIDOutputParams.SerializationVersion.ToString(culture));

                xmlWriter.WriteStartElement("Template");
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
