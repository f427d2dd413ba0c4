/*
 * Carries the server's versioning setup to the client as XML: the enabled flag, the standard and
 * custom server version strings and a map from type names to serialization version numbers.
 * GetSerialization writes only the values that are set and nests the map through
 * VersionInitializationShared as key and value records. LoadSerialization reads them back and
 * keeps any element it does not recognize in ConversionData, which the next GetSerialization
 * writes out again unchanged. GetVersionedSerialization asks ApplicationVersioning for the version
 * to target under this type's name and wraps the serialization between ConvertToPreviousVersion
 * and RevertFromPreviousConversion.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.Autoloader.Shared;
using System.Globalization;
using System.Xml;

namespace ZALDETIA.Autoloader.Versioning
{
    public class VersioningInitializationOutput : IVersionConvertable
    {
        public const string SerializationName = "VersioningInitializationOutput";
        public const int SerializationVersion = 1;

        /// <summary>
        /// Starts disabled with an empty, non-null map, so XML without those elements still loads
        /// into a usable object.
        /// </summary>
        public VersioningInitializationOutput()
        {
            this.VersioningEnabled = false;

            this.ServerVersionMapping = new Dictionary<string, int>();
        }

        public bool VersioningEnabled { get; set; }
        public string ServerVersion { get; set; }
        public string ServerCustomVersion { get; set; }
        public Dictionary<string, int> ServerVersionMapping { get; set; }

        #region serialize

        public string GetSerialization()
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;

            StringBuilder sb = new StringBuilder();
            using (XmlWriter xmlWriter = XmlWriter.Create(sb, settings))
            {
                IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

                xmlWriter.WriteStartElement(SerializationName);
                // The lowercase attribute name matches ApplicationVersioning.VersionAttributeName,
                // the attribute GetVersionFromSerializedXml reads.
                xmlWriter.WriteAttributeString("version", SerializationVersion.ToString());

                // Only true is written, so an absent element loads as the constructor default,
                // false. bool.ToString gives True, which bool.TryParse reads back without regard
                // to case.
                if (this.VersioningEnabled)
                {
                    xmlWriter.WriteStartElement("VersioningEnabled");
                    xmlWriter.WriteString(this.VersioningEnabled.ToString());
                    xmlWriter.WriteEndElement(); 
                }

                if (!string.IsNullOrEmpty(this.ServerVersion))
                {
                    xmlWriter.WriteStartElement("ServerVersion");
                    xmlWriter.WriteString(this.ServerVersion);
                    xmlWriter.WriteEndElement(); 
                }

                if (!string.IsNullOrEmpty(this.ServerCustomVersion))
                {
                    xmlWriter.WriteStartElement("ServerCustomVersion");
                    xmlWriter.WriteString(this.ServerCustomVersion);
                    xmlWriter.WriteEndElement(); 
                }

                // A null or empty map writes no ServerMapping element, so loading that XML leaves
                // the existing map in place.
                if (this.ServerVersionMapping != null && this.ServerVersionMapping.Count > 0)
                {
                    xmlWriter.WriteStartElement("ServerMapping");
                    VersionInitializationShared.GetSerialization(xmlWriter, this.ServerVersionMapping);
                    xmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(this.ConversionData))
                {
                    // Written raw after the known elements, so unrecognized elements from the last
                    // load come back in the output, after the known ones.
                    xmlWriter.WriteRaw(this.ConversionData);
                }

                xmlWriter.WriteEndElement();
            }

            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
            {
                this.ConversionData = string.Empty;
                return;
            }

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Cleared first, also for a null root and, in the string overload, for empty text, so
            // repeated loads do not accumulate earlier unknown elements.
            this.ConversionData = string.Empty;

            if (rootNode == null) return;

            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
            bool tempnullableBool;
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "VersioningEnabled":
                            if (!bool.TryParse(node.InnerText, out tempnullableBool)) continue;
                            this.VersioningEnabled = tempnullableBool;
                            continue;
                        case "ServerVersion":
                            this.ServerVersion = node.InnerText;
                            continue;
                        case "ServerCustomVersion":
                            this.ServerCustomVersion = node.InnerText;
                            continue;
                        case "ServerMapping":
                            // A ServerMapping element replaces the map with a fresh dictionary
                            // instead of merging into the old one.
                            this.ServerVersionMapping = new Dictionary<string, int>();
                            VersionInitializationShared.LoadSerialization(node, this.ServerVersionMapping);
                            continue;
                    }


                    // Reached only for names the switch does not handle, since every matched case
                    // ends in continue. For example, an <Extra/> child is appended here as its
                    // full markup.
                    this.ConversionData += node.OuterXml;
                }
            }

        }
        #endregion serialize

        #region IVersionConvertable Members

        public string VersioningName
        {
            get { return VersioningInitializationOutput.SerializationName; }
        }

        public int VersioningNumber
        {
            get { return VersioningInitializationOutput.SerializationVersion; }
        }

        public string ConversionData { get; private set; }

        /// <summary>
        /// The target version comes from CheckForVersionOverride: null when versioning is disabled,
        /// otherwise this type's mapped number, or 1 if the type is not mapped.
        /// </summary>
        public string GetVersionedSerialization()
        {
            int? versionOverride = ApplicationVersioning.CheckForVersionOverride(VersioningInitializationOutput.SerializationName);

            return GetVersionedSerialization(versionOverride);
        }
        /// <summary>
        /// Serialization runs between the convert and revert steps, in that order, so the object is
        /// back in its own version after the text is produced.
        /// </summary>
        public string GetVersionedSerialization(int? targetVersion)
        {
            ConvertToPreviousVersion(targetVersion);
            string retVal = GetSerialization();
            RevertFromPreviousConversion(targetVersion);
            return retVal;
        }

        public void ConvertToPreviousVersion(int? previousVersion)
        {
        }
        public void RevertFromPreviousConversion(int? previousVersion)
        {
        }
        #endregion
    }

    internal static class VersionInitializationShared
    {
        /// <summary>
        /// Writes each entry as a record element with key and value children under one records
        /// element. Nothing is written for a null or empty map.
        /// </summary>
        public static void GetSerialization(System.Xml.XmlWriter xmlWriter, Dictionary<string, int> versionMapping)
        {
            if (versionMapping != null && versionMapping.Count > 0)
            {
                xmlWriter.WriteStartElement("records");

                foreach (KeyValuePair<string, int> entry in versionMapping)
                {
                    xmlWriter.WriteStartElement("record");

                    xmlWriter.WriteStartElement("key");
                    xmlWriter.WriteString(entry.Key);
                    xmlWriter.WriteEndElement();  //key

                    xmlWriter.WriteStartElement("value");
                    xmlWriter.WriteString(entry.Value.ToString());
                    xmlWriter.WriteEndElement();  //value

                    xmlWriter.WriteEndElement();  //record
                }

                xmlWriter.WriteEndElement(); //records
            }
        }

        /// <summary>
        /// Adds to the given map without clearing it. A record missing its key, or whose value is
        /// absent or not an integer, is skipped. A key already in the map makes Dictionary.Add
        /// throw ArgumentException.
        /// </summary>
        public static void LoadSerialization(XmlNode rootNode, Dictionary<string, int> versionMapping)
        {
            if (rootNode == null || versionMapping == null)
                return;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "records":
                            string name;
                            int tempInt;
                            int? ver;
                            XmlNode valueNode;
                            foreach (XmlNode versionNode in node.ChildNodes)
                            {
                                name = null;
                                ver = null;

                                // SelectSingleNode with a bare name finds the first child element
                                // of that name within the record.
                                valueNode = versionNode.SelectSingleNode("key");
                                if (valueNode != null)
                                    name = valueNode.InnerText;

                                valueNode = versionNode.SelectSingleNode("value");
                                if (valueNode != null && int.TryParse(valueNode.InnerText, out tempInt))
                                    ver = tempInt;

                                if (!string.IsNullOrEmpty(name) && ver.HasValue)
                                    versionMapping.Add(name, ver.Value);
                            }
                            break;
                    }
                }
            }
        }
    }
}
