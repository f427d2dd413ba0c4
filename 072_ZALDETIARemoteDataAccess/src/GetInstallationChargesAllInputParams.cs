/*
 * Carries the GetInstallationChargesAll filters (license id, license-filtering flag, optional
 * client GUID and charge name) to and from XML text. GetSerialization writes a child element under
 * a root named by SerializationName only for values that are not at their defaults. The string
 * LoadSerialization parses the text and passes the root to the node overload, which sets
 * properties from matching direct children and leaves the rest untouched. A default value that was
 * left out is therefore restored only if the target object already holds that default.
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
    /// Represents the input parameters for the GetInstallationChargesAll Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetInstallationChargesAllInputParams that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetInstallationChargesAllInputParams
    {
        #region Constants

        public const string SerializationName = "GetInstallationChargesAllInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public int LicenseID { get; set; }
        public bool UseLicenseFiltering { get; set; }
        public Guid? ClientID { get; set; }
        public string ChargeName { get; set; }

        #endregion

        #region Methods - Helpers

        public string GetSerialization()
        {
            // Configure the xml Writer Object!
            XmlWriterSettings xmlWriterSettings = XmlSettingHelper.GetSettings();

            // Create a string buffer to store collected components!
            StringBuilder xmlText = new StringBuilder();
            // The writer must be disposed, which flushes it, before xmlText.ToString() sees the
            // complete XML, so the return comes after this block.
            using (XmlWriter xmlWriter = XmlWriter.Create(xmlText, xmlWriterSettings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                // Start writing the serialization!
                xmlWriter.WriteStartElement(GetInstallationChargesAllInputParams.SerializationName);

                // Zero is omitted, so LicenseID 7 gives <LicenseID>7</LicenseID> and 0 gives
                // nothing.
                if (LicenseID != 0)
                {
                    xmlWriter.WriteStartElement("LicenseID");
                    xmlWriter.WriteString(LicenseID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // Written only when true, so the element text is always "True"; false is expressed
                // by its absence.
                if (UseLicenseFiltering)
                {
                    xmlWriter.WriteStartElement("UseLicenseFiltering");
                    xmlWriter.WriteString(UseLicenseFiltering.ToString());
                    xmlWriter.WriteEndElement();
                }

                // A null ClientID writes no element; a set one writes the GUID's hyphenated text.
                if (ClientID != null)
                {
                    xmlWriter.WriteStartElement("ClientID");
                    xmlWriter.WriteString(ClientID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // Only null is skipped, so an empty ChargeName still produces an empty element and
                // loads back as an empty string.
                if (ChargeName != null)
                {
                    xmlWriter.WriteStartElement("ChargeName");
                    xmlWriter.WriteString(ChargeName);
                    xmlWriter.WriteEndElement();
                }

                // End writing the serialization!
                xmlWriter.WriteEndElement();
            }

            return xmlText.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty input returns with no property changed; malformed XML throws
            // XmlException from LoadXml.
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

            // The loop reads only element children of the root, and the root's own name is not
            // checked. Unmatched names are ignored, and a later duplicate overwrites an earlier
            // one.
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    // Switch on the element name!
                    switch (child.Name)
                    {
                        case "LicenseID":
                            {
                                int nLicenseID;
                                // When the text is not an integer, continue skips to the next
                                // child and LicenseID keeps its prior value.
                                if (!int.TryParse(child.InnerText, out nLicenseID))
                                {
                                    continue;
                                }

                                LicenseID = nLicenseID;
                                break;
                            }
                        case "UseLicenseFiltering":
                            {
                                bool bUsefiltering;
                                // Unparseable text leaves UseLicenseFiltering as it was.
                                if (!bool.TryParse(child.InnerText, out bUsefiltering))
                                {
                                    continue;
                                }

                                UseLicenseFiltering = bUsefiltering;
                                break;
                            }
                        case "ClientID":
                            {
                                // An empty ClientID element leaves the property unchanged;
                                // non-empty text that is not a GUID makes the constructor throw
                                // FormatException.
                                if (String.IsNullOrEmpty(child.InnerText))
                                {
                                    continue;
                                }

                                ClientID = new Guid(child.InnerText);
                                break;
                            }
                        case "ChargeName":
                            {
                                // The text is taken as is, with no null or empty check, so an
                                // empty element sets an empty string.
                                ChargeName = child.InnerText;
                                break;
                            }


                    }
                }
            }
        }

        #endregion
    }
}
