/*
 * Holds a line item's number, description and child-line flag, and converts them to and from XML
 * text for the GetLineItemInfo result. GetSerialization emits a child element only for non-empty
 * strings and for a true flag. LoadSerialization parses the text into a document and sets
 * properties from matching direct children of the root, leaving any property without an element
 * unchanged.
 */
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
    /// Represents the output parameters for the GetLineItemInfo Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetLineItemInfoOutputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetLineItemInfoOutputParams
    {
        #region Constants

        public const string SerializationName = "GetLineItemInfoOutputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public string LineNumber { get; set; }
        public string LineDescription { get; set; }
        public bool IsChildLine { get; set; }

        #endregion

        #region Methods - Helpers

        public string GetSerialization()
        {
            // Configure the xml Writer Object!
            XmlWriterSettings xmlWriterSettings = XmlSettingHelper.GetSettings();

            // Create a string buffer to store collected components!
            StringBuilder xmlText = new StringBuilder();
            // Disposing the writer here flushes its buffered output into xmlText; the string is
            // read only after that.
            using (XmlWriter xmlWriter = XmlWriter.Create(xmlText, xmlWriterSettings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                // Start writing the serialization!
                xmlWriter.WriteStartElement(GetLineItemInfoOutputParams.SerializationName);

                // Null and empty are both omitted, so an empty LineNumber comes back as null on a
                // new instance rather than as an empty string.
                if (LineNumber != null && LineNumber != string.Empty)
                {
                    xmlWriter.WriteStartElement("LineNumber");
                    xmlWriter.WriteString(LineNumber);
                    xmlWriter.WriteEndElement();
                }
                
                // Same rule as LineNumber: an empty description is not written and is not restored
                // as empty.
                if (LineDescription != null && LineDescription != string.Empty)
                {
                    xmlWriter.WriteStartElement("LineDescription");
                    xmlWriter.WriteString(LineDescription);
                    xmlWriter.WriteEndElement();
                }

                // The flag appears only when true, with text "True"; a missing element means false
                // on a fresh object.
                if (IsChildLine)
                {
                    xmlWriter.WriteStartElement("IsChildLine");
                    xmlWriter.WriteString(IsChildLine.ToString());
                    xmlWriter.WriteEndElement();
                }

                // End writing the serialization!
                xmlWriter.WriteEndElement();
            }

            return xmlText.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty text returns with nothing changed; malformed XML makes LoadXml throw
            // XmlException.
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

            // Only the root's direct element children are read. The root's name is not checked,
            // and unknown elements are ignored.
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    // Switch on the element name!
                    switch (child.Name)
                    {
                        case "LineNumber":
                            {
                                // Assigned without checks, so an empty element would set an empty
                                // string, although GetSerialization never writes one.
                                LineNumber = child.InnerText;
                                break;
                            }
                        case "LineDescription":
                            {
                                LineDescription = child.InnerText;
                                break;
                            }
                        case "IsChildLine":
                            {
                                bool bIsChildLine;
                                // Text that is not a boolean leaves IsChildLine at its previous
                                // value instead of throwing.
                                if (Boolean.TryParse(child.InnerText, out bIsChildLine))
                                {
                                    IsChildLine = bIsChildLine;
                                }

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
