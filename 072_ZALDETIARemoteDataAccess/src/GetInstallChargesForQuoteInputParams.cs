/*
 * Converts a quote GUID and a user context to a small XML fragment and back, so the arguments of
 * GetInstallChargesForQuote can travel as text. GetSerialization writes a root element named by
 * SerializationName, with one child element for each property that holds a non-default value. The
 * string LoadSerialization parses the text and passes its root element to the node overload, which
 * copies matching child elements back into the same properties.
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
    /// Represents the input parameters for the GetInstallChargesForQuote Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetInstallChargesForQuoteInputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetInstallChargesForQuoteInputParams
    {
        #region Constants

        public const string SerializationName = "GetInstallChargesForQuoteInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public Guid QuoteID { get; set; }
        public UserContexts UserContext { get; set; }

        #endregion
               

        #region Methods - Helpers

        public string GetSerialization()
        {
            // Configure the xml Writer Object!
            XmlWriterSettings xmlWriterSettings = XmlSettingHelper.GetSettings();

            // Create a string buffer to store collected components!
            StringBuilder xmlText = new StringBuilder();
            // The writer is disposed before xmlText is read, which flushes buffered output into
            // the builder; reading it inside the block could return incomplete XML.
            using (XmlWriter xmlWriter = XmlWriter.Create(xmlText, xmlWriterSettings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                // Start writing the serialization!
                xmlWriter.WriteStartElement(GetInstallChargesForQuoteInputParams.SerializationName);

                // An empty GUID is left out, so a later load keeps QuoteID's prior value, which is
                // Guid.Empty on a new instance.
                if (QuoteID != Guid.Empty)
                {
                    xmlWriter.WriteStartElement("QuoteID");
                    xmlWriter.WriteString(QuoteID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // The context is sent as its integer value, so a value of 3 is written as
                // <UserContext>3</UserContext>; zero is omitted and matches what a fresh object
                // already holds.
                if (Convert.ToInt32(UserContext) != 0)
                {
                    xmlWriter.WriteStartElement("UserContext");
                    xmlWriter.WriteString(Convert.ToInt32(UserContext).ToString());
                    xmlWriter.WriteEndElement();
                }

                // End writing the serialization!
                xmlWriter.WriteEndElement();
            }

            return xmlText.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty text returns without changing any property; malformed XML makes
            // LoadXml throw XmlException.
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

            // The root's name is not checked, and only its direct element children are read.
            // Unknown names fall through the switch, and a repeated name overwrites the earlier
            // value.
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    // Switch on the element name!
                    switch (child.Name)
                    {
                        case "QuoteID":
                            {
                                // Text that is not a GUID throws FormatException here and ends the
                                // load, while properties read earlier stay set.
                                QuoteID = new Guid(child.InnerText);

                                break;
                            }
                        case "UserContext":
                            {
                                int nUserContext;
                                // Text that is not an integer is skipped, leaving UserContext
                                // unchanged.
                                if (Int32.TryParse(child.InnerText, out nUserContext))
                                {
                                    UserContext = (UserContexts)nUserContext;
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
