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
    /// Represents the output parameters for the GetInstallationCategories Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetInstallationCategoriesOutputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetInstallationCategoriesOutputParams
    {
        #region Constants

        /// <summary>
        /// Root element name that GetSerialization writes. No version attribute is written for this
        /// type.
        /// </summary>
        public const string SerializationName = "GetInstallationCategoriesOutputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Passed through as opaque text. This class neither compresses nor decompresses it.
        /// </summary>
        public string CategoriesCompressed { get; set; }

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
                xmlWriter.WriteStartElement(GetInstallationCategoriesOutputParams.SerializationName);

                // Null and empty are both left out. On load, a missing element leaves the property
                // as it was, which is null on a new instance.
                if (!String.IsNullOrEmpty(CategoriesCompressed))
                {
                    xmlWriter.WriteStartElement("CategoriesCompressed");
                    xmlWriter.WriteString(CategoriesCompressed);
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
        /// Only the CategoriesCompressed element is read. Other elements are ignored.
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
                        case "CategoriesCompressed":
                            {
                                // InnerText unescapes any XML entities that WriteString added, so
                                // the original string comes back.
                                CategoriesCompressed = child.InnerText;

                                break;
                            }
                    }
                }
            }
        }

        #endregion
    }
}
