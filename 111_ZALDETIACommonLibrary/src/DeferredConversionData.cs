/*
 * Holds an ID, a name and a completion flag, and converts them to and from XML and a versioned
 * binary form. In XML, each property is a child element of a DeferredConversionData element.
 * DeferredConversionDataList wraps many such elements under its own root and rebuilds one object
 * per child node. The binary order is version, ID, Name, Completed, and LoadBinarySerialization
 * must read them in that same order.
 */
using System;
using System.Xml;
using System.Text;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    public class DeferredConversionData : WELLERIABinarySerialization
    {
        const short m_iBinarySerializeVersion = 1;
        public int ID { get; set; }
        public string Name { get; set; }
        public Boolean Completed { get; set; }

        /// <summary>
        /// Builds a standalone XML string by passing a writer, configured by XmlSettingHelper, to
        /// the XmlWriter overload below.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Writes into an existing writer, so the list can place many of these elements under one
        /// root.
        /// </summary>
        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("DeferredConversionData");
            writer.WriteStartElement("ID");
            writer.WriteString(this.ID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("Name");
            // Completed is written raw, not escaped, while ID and Name go through WriteString.
            writer.WriteString(this.Name);
            writer.WriteEndElement();
            writer.WriteStartElement("Completed");
            // Boolean.ToString produces "True" or "False", which Convert.ToBoolean parses back in
            // LoadSerialization.
            writer.WriteRaw(this.Completed.ToString());
            writer.WriteEndElement();
            writer.WriteEndElement();
        }
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            this.LoadSerialization(xDoc.DocumentElement);
        }
        /// <summary>
        /// Each child element is optional, and a missing one leaves that property unchanged. Text
        /// that is not a valid integer or Boolean makes Convert throw FormatException.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode element;
            element = node.SelectSingleNode("ID");
            if (element != null)
            {
                this.ID = Convert.ToInt32(element.InnerText);
            }
            element = node.SelectSingleNode("Name");
            if (element != null)
            {
                this.Name = element.InnerText;
            }
            element = node.SelectSingleNode("Completed");
            if (element != null)
            {
                this.Completed = Convert.ToBoolean(element.InnerText);
            }
        }

        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The version goes first so a loader can reject a mismatched stream before reading any
            // fields.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(ID);
            writer.Write(Name);
            writer.Write(Completed);
            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The version is read as Int16 to match the short constant written first; any other
            // value throws before the fields are read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadOptimizedInt32();
            Name = reader.ReadString();
            Completed = reader.ReadBoolean();

            // The reader is closed only when this object is read on its own, not as part of a
            // parent.
            if (!CalledFromParent)
                reader.Close();
        }
    }

    public class DeferredConversionDataList : WELLERIABinarySerializationList<DeferredConversionData>
    {
        private const short m_iBinarySerializeVersion = 1;
        #region Serialization
        /// <summary>
        /// The root element is DeferredConversionDataList, and each item writes its own child
        /// element into the same writer.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("DeferredConversionDataList");

            foreach (DeferredConversionData data in this)
            {
                data.GetSerialization(writer);
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Appends one object per child node of the root; items already in the list are kept.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            foreach (XmlNode node in xDoc.DocumentElement.ChildNodes)
            {
                DeferredConversionData data = new DeferredConversionData();
                data.LoadSerialization(node);
                this.Add(data);
            }
        }
        #endregion

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion;
            }
        }
        protected override Type ChildObjectType
        {
            get { return typeof(DeferredConversionData);
            }
        }
    }
}
