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
    /// Represents the output parameters for the GetInstallationChargesAll Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetInstallationChargesAllOutputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetInstallationChargesAllOutputParams
    {
        #region Constants

        /// <summary>
        /// Root element name that GetSerialization writes. No version attribute is written for this
        /// type.
        /// </summary>
        public const string SerializationName = "GetInstallationChargesAllOutputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Opaque text payload. This class neither compresses nor decompresses it.
        /// </summary>
        public string InstallChargesCompressed { get; set; }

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
                xmlWriter.WriteStartElement(GetInstallationChargesAllOutputParams.SerializationName);

                // Null and empty are both left out. Loading then keeps the current value, which is
                // null on a new instance.
                if (!String.IsNullOrEmpty(InstallChargesCompressed))
                {
                    xmlWriter.WriteStartElement("InstallChargesCompressed");
                    xmlWriter.WriteString(InstallChargesCompressed);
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
        /// Only the InstallChargesCompressed element is read. Other elements are ignored.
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
                        case "InstallChargesCompressed":
                            {
                                // InnerText returns the text with the XML escaping removed.
                                InstallChargesCompressed = child.InnerText;

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
