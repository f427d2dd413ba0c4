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
    /// Represents the output parameters for the GetTemplateByID Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetTemplateByIDOutputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetTemplateByIDOutputParams
    {
        #region Constants

        /// <summary>
        /// Root element name that GetSerialization writes. LoadSerialization never checks it, so
        /// any root element is accepted.
        /// </summary>
        public const string SerializationName = "GetTemplateByIDOutputParams";
        /// <summary>
        /// Written as the version attribute. Loading never reads it back, so a change here is not
        /// detected on load.
        /// </summary>
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public clsTemplate Template { get; set; }

        #endregion

        #region Constructor - Destructor

        /// <summary>
        /// Starts with an empty template so that LoadSerialization always has an instance to load
        /// into.
        /// </summary>
        public GetTemplateByIDOutputParams()
        {
            Template = new clsTemplate();
        }

        /// <summary>
        /// Template must not be null before GetSerialization or LoadSerialization is called,
        /// because both dereference it.
        /// </summary>
        public GetTemplateByIDOutputParams(clsTemplate template)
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
                xmlWriter.WriteStartElement(GetTemplateByIDOutputParams.SerializationName);
                xmlWriter.WriteAttributeString("version", GetTemplateByIDOutputParams.SerializationVersion.ToString(culture));

                xmlWriter.WriteStartElement("Template");
                // The template's own XML is written as escaped text, not as child elements.
                // InnerText unescapes it on load, so the round trip gives back the same string.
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
        /// Only recognised child elements are applied. Fields with no element keep their current
        /// values, and unknown elements are ignored.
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
                                // Loads into the existing Template instance rather than replacing
                                // it.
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
