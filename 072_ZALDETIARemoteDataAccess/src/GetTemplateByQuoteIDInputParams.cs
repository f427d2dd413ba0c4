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
    /// Represents the input parameters for the GetTemplateByQuoteID Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetTemplateByQuoteIDInputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetTemplateByQuoteIDInputParams
    {
        #region Constants

        /// <summary>
        /// Root element name that GetSerialization writes. LoadSerialization does not check it.
        /// </summary>
        public const string SerializationName = "GetTemplateByQuoteIDInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Defaults to Guid.Empty. Unlike the other ID inputs, it is always written, even when
        /// empty.
        /// </summary>
        public Guid QuoteID { get; set; }

        #endregion

        #region Constructor - Destructor

        /// <summary>
        /// Leaves QuoteID as Guid.Empty until it is set or loaded.
        /// </summary>
        public GetTemplateByQuoteIDInputParams() { }

        public GetTemplateByQuoteIDInputParams(Guid gQuoteID) 
        {
            QuoteID = gQuoteID;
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
                xmlWriter.WriteStartElement(GetTemplateByQuoteIDInputParams.SerializationName);
                xmlWriter.WriteAttributeString("version", GetTemplateByQuoteIDInputParams.SerializationVersion.ToString(culture));

                xmlWriter.WriteStartElement("QuoteID");
                // Guid.ToString() gives the hyphenated 36-character form, for example
                // 00000000-0000-0000-0000-000000000000, which the Guid constructor parses back.
                xmlWriter.WriteString(QuoteID.ToString());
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
        /// When there is no QuoteID element, the current value is kept.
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
                        case "QuoteID":
                            {
                                // Throws FormatException if the text is not a Guid, including
                                // empty text.
                                QuoteID = new Guid(child.InnerText);

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
