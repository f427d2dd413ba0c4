using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;

using ZALDETIA.AutoloaderLib;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// A list of SynchronizedPKBrandVersionInfoEntry that is serializable.
    /// </summary>
    public class SynchronizedPKBrandVersionInfoList : List<SynchronizedPKBrandVersionInfoEntry>
    {
        /// <summary>
        /// Serializes the SynchronizedPKBrandVersionInfoList as xml.
        /// </summary>
        /// <returns>A string representation of the entry.</returns>
        public string GetSerialization()
        {
            StringBuilder sbSerialize = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            XmlWriter xmlSerializer = XmlWriter.Create(sbSerialize, xmlSettings);
            xmlSerializer.WriteStartElement("SynchronizedPKBrandVersionInfoList");

            foreach (SynchronizedPKBrandVersionInfoEntry entry in this)
            {
                xmlSerializer.WriteRaw(entry.GetSerialization());
            }
            xmlSerializer.WriteEndElement();
            xmlSerializer.Flush();
            xmlSerializer.Close();

            return sbSerialize.ToString();
        }

        /// <summary>
        /// Loads the SynchronizedPKBrandVersionInfoList from serialized xml.
        /// </summary>
        /// <param name="sXML">The serialized SynchronizedPKBrandVersionInfoList to be loaded.</param>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            XmlNode mainList = xmlDoc.DocumentElement;
            SynchronizedPKBrandVersionInfoEntry entry;
            // Unlike the other lists, only children named SynchronizedPKBrandVersionInfoEntry are
            // read, and anything else under the root is skipped. Entries are appended to those
            // already in the list.
            foreach (XmlNode subList in mainList.SelectNodes("SynchronizedPKBrandVersionInfoEntry"))
            {
                // Load the production key information
                entry = new SynchronizedPKBrandVersionInfoEntry();
                entry.LoadSerialization(subList);
                Add(entry);
            }
        }
    }

    /// <summary>
    /// Information about a production key and brand version pair which is
    /// synchronized with the database.
    /// </summary>
    public class SynchronizedPKBrandVersionInfoEntry
    {
        /// <summary>
        /// The type of configurator.  Same as ConfiguratorType in the PKG_Configurators table.
        /// </summary>
        public int ConfiguratorType { get; set; }

        /// <summary>
        /// The production key version.  Same as VersionCheckValue in PKG_ProductionKeys.
        /// </summary>
        public int PKVersion { get; set; }

        /// <summary>
        /// The brand identifier.  Same as BrandId in PKG_Brands.
        /// </summary>
        public int BrandID { get; set; }

        /// <summary>
        /// True if this represents a version associated with a .trdb version release.
        /// </summary>
        public bool IsTransformationRelease { get; set; }

        /// <summary>
        /// The data and time that this version was released.
        /// </summary>
        public DateTime DateReleased { get; set; }

        /// <summary>
        /// Serializes the SynchronizedPKBrandVersionInfoEntry as xml.
        /// </summary>
        /// <returns>A string representation of the entry.</returns>
        public string GetSerialization()
        {
            StringBuilder sbSerialize = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            XmlWriter xmlSerializer = XmlWriter.Create(sbSerialize, xmlSettings);
            xmlSerializer.WriteStartElement("SynchronizedPKBrandVersionInfoEntry");

            xmlSerializer.WriteStartElement("ConfiguratorType");
            xmlSerializer.WriteString(ConfiguratorType.ToString(CultureInfo.InvariantCulture));
            xmlSerializer.WriteEndElement();

            xmlSerializer.WriteStartElement("PKVersion");
            xmlSerializer.WriteString(PKVersion.ToString(CultureInfo.InvariantCulture));
            xmlSerializer.WriteEndElement();

            xmlSerializer.WriteStartElement("BrandID");
            xmlSerializer.WriteString(BrandID.ToString(CultureInfo.InvariantCulture));
            xmlSerializer.WriteEndElement();

            xmlSerializer.WriteStartElement("IsTransformationRelease");
            // bool writes "True" or "False", and bool.TryParse on load ignores case, so either
            // spelling reads back.
            xmlSerializer.WriteString(IsTransformationRelease.ToString(CultureInfo.InvariantCulture));
            xmlSerializer.WriteEndElement();

            xmlSerializer.WriteStartElement("DateReleased");
            // The invariant format is month/day/year hours:minutes:seconds. Fractions of a second
            // and the DateTimeKind are therefore not kept across a round trip.
            xmlSerializer.WriteString(DateReleased.ToString(CultureInfo.InvariantCulture));
            xmlSerializer.WriteEndElement();

            xmlSerializer.WriteEndElement();
            xmlSerializer.Flush();
            xmlSerializer.Close();

            return sbSerialize.ToString();
        }

        /// <summary>
        /// Loads the SynchronizedPKBrandVersionInfoEntry from serialized xml.
        /// </summary>
        /// <param name="node">The serialized SynchronizedPKBrandVersionInfoEntry to be loaded.</param>
        public void LoadSerialization(XmlNode node)
        {
            // Each child element must exist or the read throws, but bad text does not throw. A
            // failed TryParse leaves 0, false or DateTime.MinValue in the property.
            XmlNode curNode;

            int intValue = 0;
            curNode = node.SelectSingleNode("ConfiguratorType");
            int.TryParse(curNode.InnerText, out intValue);
            ConfiguratorType = intValue;

            intValue = 0;
            curNode = node.SelectSingleNode("PKVersion");
            int.TryParse(curNode.InnerText, out intValue);
            PKVersion = intValue;

            intValue = 0;
            curNode = node.SelectSingleNode("BrandID");
            int.TryParse(curNode.InnerText, out intValue);
            BrandID = intValue;

            bool boolean = false;
            curNode = node.SelectSingleNode("IsTransformationRelease");
            bool.TryParse(curNode.InnerText, out boolean);
            IsTransformationRelease = boolean;

            curNode = node.SelectSingleNode("DateReleased");
            DateTime dateTime;
            // Parsed with the same invariant culture GetSerialization writes with, so the text
            // reads back the same whatever the machine's regional settings.
            DateTime.TryParse(curNode.InnerText, CultureInfo.InvariantCulture, DateTimeStyles.None, out dateTime);
            DateReleased = dateTime;
        }
    }
}
