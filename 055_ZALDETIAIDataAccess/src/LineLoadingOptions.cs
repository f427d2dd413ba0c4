/*
 * Holds four boolean switches for loading lines and converts them to and from XML text and a
 * versioned binary form. GetSerialization writes a LineLoadingOptions element that holds only the
 * switches set to true. LoadSerialization accepts either raw XML text or an already-parsed node,
 * and it sets only the switches whose child elements parse as booleans. The binary pair writes and
 * then reads a version number followed by the four flags, in one fixed order that both sides
 * share.
 */
using System;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

namespace ZALDETIA.IDataAccess
{
    public class LineLoadingOptions : WELLERIABinarySerialization
    {
        public const string SerializationName = "LineLoadingOptions";
        public const int SerializationVersion = 1;
        /// <summary>
        /// Version written ahead of the binary fields; LoadBinarySerialization throws on any other
        /// value, so changing the binary field layout means changing this number.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        public Boolean CheckLocking { get; set; }
        public Boolean LoadQuoteWithoutLines { get; set; }
        public Boolean LoadUnitConfigurations { get; set; }
        public Boolean SkipLoadingUnitDrawings { get; set; }

        public String GetSerialization()
        {
            XmlWriterSettings oSettings = XmlSettingHelper.GetSettings();
            StringBuilder sData = new StringBuilder();
            using (XmlWriter oXWriter = XmlWriter.Create(sData, oSettings))
            {
                oXWriter.WriteStartElement(LineLoadingOptions.SerializationName);
                // False switches are omitted, and a reader that finds no element keeps its current
                // value. With only CheckLocking true the output is a LineLoadingOptions element
                // containing one CheckLocking element with the text True.
                if (CheckLocking)
                {
                    oXWriter.WriteStartElement("CheckLocking");
                    oXWriter.WriteString(CheckLocking.ToString());
                    oXWriter.WriteEndElement();
                }
                if (LoadQuoteWithoutLines)
                {
                    oXWriter.WriteStartElement("LoadQuoteWithoutLines");
                    oXWriter.WriteString(LoadQuoteWithoutLines.ToString());
                    oXWriter.WriteEndElement();
                }
                if (LoadUnitConfigurations)
                {
                    oXWriter.WriteStartElement("LoadUnitConfigurations");
                    oXWriter.WriteString(LoadUnitConfigurations.ToString());
                    oXWriter.WriteEndElement();
                }
                if (SkipLoadingUnitDrawings)
                {
                    oXWriter.WriteStartElement("SkipLoadingUnitDrawings");
                    oXWriter.WriteString(SkipLoadingUnitDrawings.ToString());
                    oXWriter.WriteEndElement();
                }
                oXWriter.WriteEndElement(); // LineLoadingOptions
            }

            return sData.ToString();
        }
        public void LoadSerialization(String xml)
        {
            // Null or empty text leaves every switch as it was instead of resetting it.
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            // LoadXml throws on malformed text, and nothing here catches it.
            doc.LoadXml(xml);

            LoadSerialization(doc.DocumentElement);
        }
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            Boolean bTemp = false;
            // Text and comment children are skipped, and element names not listed below are
            // ignored. Missing elements therefore keep the values already on this object.
            foreach (XmlNode rootchildNode in rootNode.ChildNodes)
            {
                if (rootchildNode.NodeType != XmlNodeType.Element)
                    continue;

                switch (rootchildNode.Name)
                {
                    case "CheckLocking":
                        // TryParse accepts True or false in any letter case; any other text leaves
                        // the property unchanged.
                        if (Boolean.TryParse(rootchildNode.InnerText, out bTemp))
                            CheckLocking = bTemp;
                        break;
                    case "LoadQuoteWithoutLines":
                        if (Boolean.TryParse(rootchildNode.InnerText, out bTemp))
                            LoadQuoteWithoutLines = bTemp;
                        break;
                    case "LoadUnitConfigurations":
                        if (Boolean.TryParse(rootchildNode.InnerText, out bTemp))
                            LoadUnitConfigurations = bTemp;
                        break;
                    case "SkipLoadingUnitDrawings":
                        if (Boolean.TryParse(rootchildNode.InnerText, out bTemp))
                            SkipLoadingUnitDrawings = bTemp;
                        break;

                    default:
                        break;
                }
            }
        }

        protected override Byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            // The four flags must be written in the same order that LoadBinarySerialization reads
            // them back.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.CheckLocking);
            writer.Write(this.LoadQuoteWithoutLines);
            writer.Write(this.LoadUnitConfigurations);
            writer.Write(this.SkipLoadingUnitDrawings);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            Int16 iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            CheckLocking = reader.ReadBoolean();
            LoadQuoteWithoutLines = reader.ReadBoolean();
            LoadUnitConfigurations = reader.ReadBoolean();
            SkipLoadingUnitDrawings = reader.ReadBoolean();

            // The reader is closed only for a top-level load; when a parent object drives the
            // load, the parent still owns and uses the reader.
            if (!calledFromParent)
                reader.Close();
        }
    }
}
