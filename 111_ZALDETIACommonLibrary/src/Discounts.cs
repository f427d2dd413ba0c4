/*
 * Represents a named discount with a description, per-language names and descriptions keyed by an
 * integer LCID, and a list of effective dates. It moves through XML, a versioned binary stream and
 * a DataRow constructor. Translations are written only when present and are read back into the
 * dictionaries the constructor creates, so the default constructor must run before any load.
 * DiscountsList serializes a whole set of discounts and can replace each discount's name with its
 * translation for a given LCID. It then re-sorts, because CompareTo orders discounts by name.
 */
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class Discounts : WELLERIABinarySerialization, IComparable<Discounts>
    {
        #region Serialization Members

        /// <summary>
        /// Checked on every binary load; a record with a different leading value throws.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion) throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.DiscountID = reader.ReadGuid();
            this.DiscountName = reader.ReadString();
            this.Description = reader.ReadString();
            // Both dictionaries are replaced with freshly read ones rather than merged, whereas
            // the XML loader adds into the existing dictionaries.
            this.TranslatedNames = reader.ReadDictionary<int, string>();
            this.TranslatedDescriptions = reader.ReadDictionary<int, string>();
            // The effective-date list reads its own record from the same reader, right after the
            // dictionaries, matching the write order below.
            this.DiscountEffectiveDates.LoadBinarySerialization(reader);

            if (!CalledFromParent) reader.Close();

        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.DiscountID);
            writer.Write(this.DiscountName);
            writer.Write(this.Description);
            writer.Write(this.TranslatedNames);
            writer.Write(this.TranslatedDescriptions);

            // Must stay last so it matches the read order in LoadBinarySerialization.
            this.DiscountEffectiveDates.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        #endregion
        private string m_sDiscountName;
        public string DiscountName
        {
            set { this.m_sDiscountName = value; }
            get { return this.m_sDiscountName; }
        }

        // Translated Dictionaries
        public Dictionary<int, string> TranslatedNames;
        public Dictionary<int, string> TranslatedDescriptions;

        public Guid DiscountID;
        public string Description;

        public DiscountEffectiveDateList DiscountEffectiveDates;

        #region Constructors
        /// <summary>
        /// The dictionaries and the date list are created here, so XML and binary loads never meet
        /// a null collection on an instance built this way.
        /// </summary>
        public Discounts()
        {
            this.TranslatedNames = new Dictionary<int, string>();
            this.TranslatedDescriptions = new Dictionary<int, string>();
            this.DiscountEffectiveDates = new DiscountEffectiveDateList();
        }

        /// <summary>
        /// Requires a Guid DiscountID column and a DiscountName column; a DBNull Description leaves
        /// Description null.
        /// </summary>
        public Discounts(DataRow Row)
            : this()
        {
            this.DiscountID = (Guid)Row["DiscountID"];
            this.DiscountName = Row["DiscountName"].ToString();
            if (Row["Description"] != DBNull.Value)
            {
                this.Description = Row["Description"].ToString();
            }
        }
        #endregion
        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("Discount");

            writer.WriteStartElement("DiscountID");
            writer.WriteString(this.DiscountID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("DiscountName");
            writer.WriteString(this.DiscountName);
            writer.WriteEndElement();

            writer.WriteStartElement("Description");
            // A null Description writes an empty element, so after a round trip it comes back as
            // an empty string.
            writer.WriteString(this.Description);
            writer.WriteEndElement();

            // The TranslatedNames element is left out when there are no entries; the loader treats
            // a missing element as no translations.
            if (this.TranslatedNames != null && this.TranslatedNames.Count > 0)
            {
                writer.WriteStartElement("TranslatedNames");
                foreach (KeyValuePair<int, string> kvp in this.TranslatedNames)
                {
                    writer.WriteStartElement("TranslatedName");
                    // LCID is the only attribute written, and the loader relies on this by reading
                    // the first attribute.
                    writer.WriteAttributeString("LCID", kvp.Key.ToString());
                    writer.WriteString(kvp.Value);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }

            if (this.TranslatedDescriptions != null && this.TranslatedDescriptions.Count > 0)
            {
                writer.WriteStartElement("TranslatedDescriptions");
                foreach (KeyValuePair<int, string> kvp in this.TranslatedDescriptions)
                {
                    writer.WriteStartElement("TranslatedDescription");
                    writer.WriteAttributeString("LCID", kvp.Key.ToString());
                    writer.WriteString(kvp.Value);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }

            // The date list appends its own elements inside Discount before the root closes.
            this.DiscountEffectiveDates.GetSerialization(writer);

            writer.WriteEndElement();	// Discount

            writer.Flush();
            writer.Close();

            return sb.ToString();

        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;
            this.LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            this.DiscountID = new Guid(rootNode.SelectSingleNode("DiscountID").InnerText);
            this.Description = rootNode.SelectSingleNode("Description").InnerText;
            this.DiscountName = rootNode.SelectSingleNode("DiscountName").InnerText;

            XmlNode translatedNamesNode = rootNode.SelectSingleNode("TranslatedNames");
            if (translatedNamesNode != null)
            {
                // e.g. <TranslatedName LCID="1031">Rabatt</TranslatedName> adds key 1031 with
                // value Rabatt; a non-numeric LCID skips the node, and a key already present makes
                // Dictionary.Add throw.
                foreach (XmlNode node in translatedNamesNode.ChildNodes)
                {
                    // Text, comment and wrongly named child nodes are skipped.
                    if (node.NodeType == XmlNodeType.Element && node.Name == "TranslatedName")
                    {
                        string value = node.InnerText;
                        int lcid;
                        if (int.TryParse(node.Attributes[0].Value, out lcid))
                        {
                            this.TranslatedNames.Add(lcid, value);
                        }
                    }
                }
            }

            // The same variable is reused for the descriptions element, and the loop below mirrors
            // the names loop.
            translatedNamesNode = rootNode.SelectSingleNode("TranslatedDescriptions");
            if (translatedNamesNode != null)
            {
                foreach (XmlNode node in translatedNamesNode.ChildNodes)
                {
                    if (node.NodeType == XmlNodeType.Element && node.Name == "TranslatedDescription")
                    {
                        string value = node.InnerText;
                        int lcid;
                        if (int.TryParse(node.Attributes[0].Value, out lcid))
                        {
                            this.TranslatedDescriptions.Add(lcid, value);
                        }
                    }
                }
            }

            // When the date element is absent, the list keeps its current entries.
            if (rootNode.SelectSingleNode("DiscountEffectiveDates") != null)
            {
                this.DiscountEffectiveDates.LoadSerialization(rootNode.SelectSingleNode("DiscountEffectiveDates"));
            }
        }

        public override string ToString()
        {
            // A null name is shown as an empty string.
            if (DiscountName == null)
            {
                return "";
            }
            else
            {
                return DiscountName;
            }
        }


        public int CompareTo(Discounts compareDiscount)
        {
            // Culture-sensitive comparison by name; this discount's name must be non-null because
            // it is dereferenced, while a null name on the argument sorts before it.
            return (this.DiscountName.CompareTo(compareDiscount.DiscountName));
        }
    }



    public class DiscountsList : WELLERIABinarySerializationList<Discounts>
    {
        #region Serialization Members

        private const short m_iBinarySerializeVersion = 1;

        #endregion
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // Each discount's XML is embedded unescaped under DiscountsList.
            writer.WriteStartElement("DiscountsList");
            foreach (Discounts objDiscount in this)
            {
                writer.WriteRaw(objDiscount.GetSerialization());
            }

            writer.WriteEndElement();	// DiscountsList

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            // Every child node of the root becomes a Discounts object that is appended to the
            // list.
            XmlNodeList odNodes = doc.DocumentElement.ChildNodes;

            foreach (XmlNode odNode in odNodes)
            {
                Discounts discounts = new Discounts();
                discounts.LoadSerialization(odNode);
                this.Add(discounts);
            }
        }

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
                return typeof(Discounts);
            }
        }

        /// <summary>
        /// Overwrites DiscountName in place, so the previous name is lost: with LCID 1031 mapped to
        /// "Rabatt", a discount named "Discount" becomes "Rabatt", while a missing or empty
        /// translation leaves the name unchanged.
        /// </summary>
        public void SetDiscountNamesForLCID(int LCID)
        {
            string sTranslatedName;
            foreach (Discounts aDiscount in this)
            {
                if (aDiscount.TranslatedNames.TryGetValue(LCID, out sTranslatedName))
                {
                    if (!String.IsNullOrEmpty(sTranslatedName) && !sTranslatedName.Equals(aDiscount.DiscountName))
                    {
                        aDiscount.DiscountName = sTranslatedName;
                    }
                }
            }
            // Re-sorts because the names, which CompareTo orders by, may have changed.
            this.Sort();
        }
    }
}
