/*
 * Stores a dependency record of four integers, and a list of them, as XML. PKDependency writes a
 * <PKDependency> element with one child per property and reads it back by child name.
 * PKDependencyList wraps the raw entry XML in <PKDependencyList> and on load builds and appends
 * one PKDependency per child node. Both string loaders return without change on null or empty
 * input.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.Xml;
using System.Xml.XPath;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public class PKDependency
    {
        public int ConfiguratorType { get; set; }
        public int PKVersion { get; set; }
        public int BrandID { get; set; }
        public int PKDependentOn { get; set; }

        public string GetSerialization()
        {
            StringBuilder sbSerialize = new StringBuilder();
            XmlWriterSettings wSettings = new XmlWriterSettings();
            wSettings.Indent = true;
            wSettings.OmitXmlDeclaration = true;
            // The declaration is omitted so PKDependencyList can paste this output raw into its
            // own element.
            XmlWriter wSerializer = XmlWriter.Create(sbSerialize, wSettings);
            CultureInfo cultInfo = CultureInfo.InvariantCulture;
            wSerializer.WriteStartElement("PKDependency");

            wSerializer.WriteStartElement("ConfiguratorType");
            wSerializer.WriteString(ConfiguratorType.ToString());
            wSerializer.WriteEndElement();

            wSerializer.WriteStartElement("PKVersion");
            wSerializer.WriteString(PKVersion.ToString());
            wSerializer.WriteEndElement();

            wSerializer.WriteStartElement("BrandID");
            wSerializer.WriteString(BrandID.ToString());
            wSerializer.WriteEndElement();

            wSerializer.WriteStartElement("PKDependentOn");
            wSerializer.WriteString(PKDependentOn.ToString());
            wSerializer.WriteEndElement();

            // Closes <PKDependency>; closing the writer then pushes all buffered output into
            // sbSerialize before it is read.
            wSerializer.WriteEndElement();
            wSerializer.Flush();
            wSerializer.Close();

            return sbSerialize.ToString();
        }

        public void LoadSerialization(string serialization) 
        {
            // Null or empty text leaves every property at its current value instead of reaching
            // LoadXml.
            if (string.IsNullOrEmpty(serialization)) return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode Root)
        {
            CultureInfo cultInfo = CultureInfo.InvariantCulture;
            // Children are looked up by name, so their order is free; text such as "12" gives 12.
            // A missing child gives a null node and the InnerText access throws, and non-numeric
            // text makes Convert.ToInt32 throw a FormatException.
            XmlNode curNode = Root.SelectSingleNode("ConfiguratorType");
            ConfiguratorType = Convert.ToInt32(curNode.InnerText);

            curNode = Root.SelectSingleNode("PKVersion");
            PKVersion = Convert.ToInt32(curNode.InnerText);

            curNode = Root.SelectSingleNode("BrandID");
            BrandID = Convert.ToInt32(curNode.InnerText);

            curNode = Root.SelectSingleNode("PKDependentOn");
            PKDependentOn = Convert.ToInt32(curNode.InnerText);

        }
    }

    public class PKDependencyList : List<PKDependency>
    {
        public string GetSerialization()
        {
            StringBuilder SBResult = new StringBuilder();
            XmlWriterSettings XWSettings = new XmlWriterSettings();
            XWSettings.Indent = true;
            XWSettings.OmitXmlDeclaration = true;
            XmlWriter XWSerializer = XmlWriter.Create(SBResult, XWSettings);
            XWSerializer.WriteStartElement("PKDependencyList");
            foreach(PKDependency APKD in this) {
                // Each entry's XML goes in unescaped, so it nests as a child element.
                XWSerializer.WriteRaw(APKD.GetSerialization());
            }
            XWSerializer.WriteEndElement();
            XWSerializer.Flush();
            XWSerializer.Close();

            return SBResult.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            // A null or empty string leaves the list unchanged.
            if (string.IsNullOrEmpty(sXML)) return;

            XmlDocument XD = new XmlDocument();
            XD.LoadXml(sXML);
            XmlNode MainList = XD.DocumentElement;
            PKDependency Entry;
            // XmlDocument drops indentation whitespace by default, so the child nodes here are the
            // entries; each is appended after the existing items.
            foreach(XmlNode SubList in MainList.ChildNodes) {
                // Load the production key information
                Entry = new PKDependency();
                Entry.LoadSerialization(SubList);
                Add(Entry);
            }
        }
    }
}
