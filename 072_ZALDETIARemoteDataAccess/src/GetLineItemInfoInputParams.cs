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
    /// Represents the input parameters for the GetLineItemInfo Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetLineItemInfoInputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetLineItemInfoInputParams
    {
        #region Constants

        /// <summary>
        /// Root element name that GetSerialization writes. No version attribute is written for this
        /// type.
        /// </summary>
        public const string SerializationName = "GetLineItemInfoInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Guid.Empty means "not set" and is not written.
        /// </summary>
        public Guid LineItemID { get; set; }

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
                xmlWriter.WriteStartElement(GetLineItemInfoInputParams.SerializationName);

                // When the ID is empty, the root element is written with no children.
                if (LineItemID != Guid.Empty)
                {
                    xmlWriter.WriteStartElement("LineItemID");
                    xmlWriter.WriteString(LineItemID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // End writing the serialization!
                xmlWriter.WriteEndElement();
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
        /// When there is no LineItemID element, the current value is kept, which is Guid.Empty on a
        /// new instance.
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
                        case "LineItemID":
                            {
                                // Throws FormatException on text that is not a Guid, including
                                // empty text.
                                LineItemID = new Guid(child.InnerText);

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
