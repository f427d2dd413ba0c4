/*
 * Describes a discount tier: a name, a priority, a low and a high threshold, a percentage and a
 * start and end date, tied to a discount and a tree by ID. Each bucket converts to and from XML
 * and to and from a versioned binary stream. DiscountBucketList does the same for a list by
 * wrapping each bucket's XML under one root and reading back only DiscountBucket children. The XML
 * and binary forms use different field orders, so each writer and reader pair must be kept in step
 * separately.
 */
using WeltaRia.WebCommon;
using System;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class DiscountBucket : WELLERIABinarySerialization
    {
        #region Serialization Members

        /// <summary>
        /// Written first in each binary record and checked on read; any mismatch throws.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        public int DiscountBucketID;
        public Guid DiscountID;
        public int TreeID;
        public string Name;
        /// <summary>
        /// A byte, so the XML loader rejects values above 255 with an overflow from Convert.ToByte.
        /// </summary>
        public byte Priority;
        public float LowThreshold;
        public float HighThreshold;
        public float DiscountPercent;
        public DateTime StartDate;
        public DateTime EndDate;

        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("DiscountBucket");

            writer.WriteStartElement("DiscountBucketID");
            // Int32 ToString adds no group separators, so the text reads back through
            // Convert.ToInt32.
            writer.WriteString(this.DiscountBucketID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteString(this.Name);
            writer.WriteEndElement();

            writer.WriteStartElement("DiscountID");
            writer.WriteString(this.DiscountID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("TreeID");
            writer.WriteString(this.TreeID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("DiscountPercent");
            // Invariant formatting pairs with the invariant parse on load; e.g. 7.5 is written
            // "7.5" even where the local decimal separator is a comma.
            writer.WriteString(this.DiscountPercent.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("LowThreshold");
            writer.WriteString(this.LowThreshold.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("HighThreshold");
            writer.WriteString(this.HighThreshold.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("Priority");
            writer.WriteString(this.Priority.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("StartDate");
            // XML keeps only the date: a StartDate with a time of day comes back at midnight,
            // while the binary form keeps the full value.
            writer.WriteString(this.StartDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("EndDate");
            writer.WriteString(this.EndDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteEndElement();	// DiscountBucket

            writer.Flush();
            writer.Close();

            return sb.ToString();

        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                // Each lookup targets a direct child by name; a missing element makes InnerText
                // throw on a null node, and malformed text throws from the converter.
                this.DiscountBucketID = Convert.ToInt32(rootNode.SelectSingleNode("DiscountBucketID").InnerText);
                this.Name = rootNode.SelectSingleNode("Name").InnerText;
                this.DiscountID = new Guid(rootNode.SelectSingleNode("DiscountID").InnerText);
                this.TreeID = Convert.ToInt32(rootNode.SelectSingleNode("TreeID").InnerText);
                this.DiscountPercent = (float)Convert.ToDouble(rootNode.SelectSingleNode("DiscountPercent").InnerText, CultureInfo.InvariantCulture);
                this.LowThreshold = (float)Convert.ToDouble(rootNode.SelectSingleNode("LowThreshold").InnerText, CultureInfo.InvariantCulture);
                this.HighThreshold = (float)Convert.ToDouble(rootNode.SelectSingleNode("HighThreshold").InnerText, CultureInfo.InvariantCulture);
                this.Priority = Convert.ToByte(rootNode.SelectSingleNode("Priority").InnerText);
                // The pattern must match what GetSerialization wrote, or ParseExact throws a
                // FormatException.
                this.StartDate = DateTime.ParseExact(rootNode.SelectSingleNode("StartDate").InnerText, "yyyy-MM-dd", CultureInfo.InvariantCulture);
                this.EndDate = DateTime.ParseExact(rootNode.SelectSingleNode("EndDate").InnerText, "yyyy-MM-dd", CultureInfo.InvariantCulture);
            }
        }

        #region Serialization methods

        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The binary order (bucket ID, discount ID, percent, high, low, name, priority, tree,
            // start, end) differs from the XML order and must match LoadBinarySerialization one
            // for one.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.DiscountBucketID);
            writer.Write(this.DiscountID);
            writer.Write(this.DiscountPercent);
            writer.Write(this.HighThreshold);
            writer.Write(this.LowThreshold);
            writer.Write(this.Name);
            writer.Write(this.Priority);
            writer.Write(this.TreeID);
            writer.Write(this.StartDate);
            writer.Write(this.EndDate);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion) throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.DiscountBucketID = reader.ReadInt32();
            this.DiscountID = reader.ReadGuid();
            this.DiscountPercent = reader.ReadSingle();
            this.HighThreshold = reader.ReadSingle();
            this.LowThreshold = reader.ReadSingle();
            this.Name = reader.ReadString();
            this.Priority = reader.ReadByte();
            this.TreeID = reader.ReadInt32();
            this.StartDate = reader.ReadDateTime();
            this.EndDate = reader.ReadDateTime();
            // Only a top-level load closes the reader; a parent reading nested records keeps it
            // open.
            if (!CalledFromParent) reader.Close();
        }
        #endregion
    }

    public class DiscountBucketList : WELLERIABinarySerializationList<DiscountBucket>
    {
        #region Serialization Members

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("DiscountBuckets");
            foreach (DiscountBucket objBucket in this)
            {
                // Each bucket's XML is embedded unescaped as a child of DiscountBuckets.
                writer.WriteRaw(objBucket.GetSerialization());
            }

            writer.WriteEndElement();	// DiscountBuckets

            writer.Flush();
            writer.Close();

            return sb.ToString();

        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                // Only direct DiscountBucket children are read; other nodes under the root are
                // ignored, and the loaded buckets are appended to any already in the list.
                XmlNodeList odNodes = rootNode.SelectNodes("DiscountBucket");
                foreach (XmlNode odNode in odNodes)
                {
                    DiscountBucket discountBucket = new DiscountBucket();
                    discountBucket.LoadSerialization(odNode);
                    this.Add(discountBucket);
                }
            }
        }

        #region Serialization

        /// <summary>
        /// These two overrides give the base list its record version and the type of its items.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(DiscountBucket);
            }
        }

        #endregion

    }

}
