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
    /// Represents the output parameters for the SaveTemplate Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the SaveTemplateOutputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class SaveTemplateOutputParams
    {
        #region Constants

        public const string SerializationName = "SaveTemplateOutputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Written as "True" or "False". Convert.ToBoolean reads either form, ignoring case.
        /// </summary>
        public bool Success { get; set; }
        /// <summary>
        /// Null means no template ID was returned, and the NewTemplateID element is then left out.
        /// </summary>
        public int? NewTemplateID { get; set; }

        #endregion

        #region Constructor - Destructor

        public SaveTemplateOutputParams()
        {
            NewTemplateID = null;

            Success = false;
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
                xmlWriter.WriteStartElement(SaveTemplateOutputParams.SerializationName);
                xmlWriter.WriteAttributeString("version", SaveTemplateOutputParams.SerializationVersion.ToString(culture));

                xmlWriter.WriteStartElement("Success");
                xmlWriter.WriteString(Success.ToString());
                xmlWriter.WriteEndElement();

                // Leaving the element out keeps NewTemplateID null on load, which is different
                // from sending zero.
                if (NewTemplateID.HasValue)
                {
                    xmlWriter.WriteStartElement("NewTemplateID");
                    xmlWriter.WriteString(NewTemplateID.Value.ToString());
                    xmlWriter.WriteEndElement();
                }

                // End writing the serialization!
                xmlWriter.WriteEndElement();

                xmlWriter.Flush();
            }

            return xmlText.ToString();
        }

        /// <summary>
        /// Null or empty input returns with no change. Malformed XML makes LoadXml throw.
        /// </summary>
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
        /// Fields with no element keep their current values. A reused instance can therefore keep
        /// an old NewTemplateID.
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
                        case "Success":
                            {
                                // Convert.ToBoolean throws FormatException for any text other than
                                // true or false.
                                Success = Convert.ToBoolean(child.InnerText);

                                break;
                            }
                        case "NewTemplateID":
                            {
                                // Throws FormatException if the text is not an integer, including
                                // empty text.
                                NewTemplateID = Convert.ToInt32(child.InnerText);

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
