/*
 * Holds one hashed unit configuration with its checksum, match levels and display name, and
 * converts it to and from a small XML fragment. A companion list type groups many of them under
 * one root element. Each property becomes its own child element, with the value held in a Value
 * attribute. The loader finds those children again by the same names, so the element names in
 * GetSerialization and LoadSerialization must stay in step. Both types carry an Obsolete attribute
 * with its error flag set, so any code that names them fails to compile.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// BoneyardConfigHash Represents the hashed information regarding a  concatenated
    /// unit configuration. When computing which Boneyard entries exist for any given
    /// scenario, each are matched against a BoneyardConfigHash and placed accordingly.
    /// </summary>

    [Obsolete("The boneyard feature is obsolete and may no longer be used.", true)]
    public class BoneyardConfigHash
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the unit configuration.
        /// </summary>
        /// <value>The boneyard unit configuration.</value>

        public string BoneyardUnitConfiguration
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the hash code.
        /// </summary>
        /// <value>The boneyard hash code.</value>

        public string BoneyardHashCode
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the checksum. This holds the user options so we can evaluate reusing this hash.
        /// </summary>
        /// <value>The boneyard checksum.</value>

        public int BoneyardChecksum
        {
            get;
            set;
        }

        /// <summary>
        /// Round-trips through the BoneyardMatchLevel element. It loads as 0 when that element is
        /// present but its Value attribute is missing or is not an integer.
        /// </summary>
        public int BoneyardMatchLevel
        {
            get;
            set;
        }

        /// <summary>
        /// Round-trips through the BoneyardMatchingLevelID element, with the same 0 fallback as
        /// BoneyardMatchLevel when the element exists but its value cannot be read.
        /// </summary>
        public int BoneyardMatchingLevelID
        {
            get;
            set;
        }
        
        
        /// <summary>
        /// Gets or sets the match level friendly display name.
        /// </summary>
        /// <value>The boneyard match level display name.</value>

        public string BoneyardMatchLevelDisplayName
        {
            get;
            set;
        }

        /// <summary>
        /// Written as True or False by bool.ToString, which bool.TryParse reads back regardless of
        /// case. A present element with a missing or unreadable Value loads as false.
        /// </summary>
        public bool BoneyardMatchIncludeMulls
        {
            get;
            set;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Creates a printable description of this object.
        /// </summary>
        /// <returns>The string representing this object for output.</returns>

        public override string ToString()
        {
            // Falls back to Object.ToString, which gives the full type name, so a null or empty
            // display name never shows as a blank entry.
            if (!string.IsNullOrEmpty(this.BoneyardMatchLevelDisplayName))
                return this.BoneyardMatchLevelDisplayName;
            else
                return base.ToString();
        }

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            // Output collects in this StringBuilder and is complete only after the Flush and Close
            // at the end.
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("BoneyardConfigHash");

            // Element order is free because the loader looks up each child by name with
            // SelectSingleNode.
            writer.WriteStartElement("BoneyardChecksum");
            writer.WriteAttributeString("Value", this.BoneyardChecksum.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BoneyardHashCode");
            // A null string is written as an empty attribute, so after a round trip it comes back
            // as an empty string, not null.
            writer.WriteAttributeString("Value", this.BoneyardHashCode);
            writer.WriteEndElement();

            writer.WriteStartElement("BoneyardMatchIncludeMulls");
            writer.WriteAttributeString("Value", this.BoneyardMatchIncludeMulls.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BoneyardMatchingLevelID");
            writer.WriteAttributeString("Value", this.BoneyardMatchingLevelID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BoneyardMatchLevel");
            writer.WriteAttributeString("Value", this.BoneyardMatchLevel.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BoneyardMatchLevelDisplayName");
            writer.WriteAttributeString("Value", this.BoneyardMatchLevelDisplayName);
            writer.WriteEndElement();

            writer.WriteStartElement("BoneyardUnitConfiguration");
            writer.WriteAttributeString("Value", this.BoneyardUnitConfiguration);
            writer.WriteEndElement();

            writer.WriteEndElement();

            // Flush and Close push any buffered text into sb; reading sb before them could return
            // truncated XML.
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>

        public void LoadSerialization(string serialization)
        {
            XmlDocument rootDoc = new XmlDocument();
            // LoadXml throws XmlException on malformed text before any property is changed.
            rootDoc.LoadXml(serialization);
            this.LoadSerialization(rootDoc.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="node">The node.</param>

        public void LoadSerialization(XmlNode node)
        {
            // Every element is optional. An absent one leaves its property at its current value,
            // so loading into a reused instance can mix old and new values.
            XmlNode hashNode = node.SelectSingleNode("BoneyardChecksum");
            XmlNode attributeNode;
            if (hashNode != null)
            {
                int iReadValue = 0;
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    // TryParse stores 0 when the text is not an integer, so a Value of "abc" sets
                    // the checksum to 0. If the Value attribute is missing, the checksum is left
                    // untouched, unlike the three integer and bool elements that follow.
                    int.TryParse(attributeNode.InnerText, out iReadValue);
                    this.BoneyardChecksum = iReadValue;
                }
            }

            hashNode = node.SelectSingleNode("BoneyardHashCode");
            if (hashNode != null)
            {
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    // The string properties, like the checksum, change only when the Value
                    // attribute exists.
                    this.BoneyardHashCode = attributeNode.InnerText;
                }
            }

            hashNode = node.SelectSingleNode("BoneyardMatchIncludeMulls");
            if (hashNode != null)
            {
                bool bReadValue = false;
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    bool.TryParse(attributeNode.InnerText, out bReadValue);
                }
                // Assigned even when the Value attribute is missing, in which case the property
                // becomes false.
                this.BoneyardMatchIncludeMulls = bReadValue;
            }

            hashNode = node.SelectSingleNode("BoneyardMatchingLevelID");
            if (hashNode != null)
            {
                int iReadValue = 0;
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    int.TryParse(attributeNode.InnerText, out iReadValue);
                }
                // Set to 0 when the element is present but its Value is missing or not an integer.
                this.BoneyardMatchingLevelID = iReadValue;
            }

            hashNode = node.SelectSingleNode("BoneyardMatchLevel");
            if (hashNode != null)
            {
                int iReadValue = 0;
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    int.TryParse(attributeNode.InnerText, out iReadValue);
                }
                this.BoneyardMatchLevel = iReadValue;
            }

            hashNode = node.SelectSingleNode("BoneyardMatchLevelDisplayName");
            if (hashNode != null)
            {
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    this.BoneyardMatchLevelDisplayName = attributeNode.InnerText;
                }
            }

            hashNode = node.SelectSingleNode("BoneyardUnitConfiguration");
            if (hashNode != null)
            {
                attributeNode = hashNode.Attributes.GetNamedItem("Value");
                if (attributeNode != null)
                {
                    this.BoneyardUnitConfiguration = attributeNode.InnerText;
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// A list of hashes that serializes as a BoneyardConfigHashList root wrapping each item's own
    /// fragment.
    /// </summary>
    [Obsolete("The boneyard feature is obsolete and may no longer be used.", true)]
    public class BoneyardConfigHashList : System.Collections.Generic.List<BoneyardConfigHash>
    {
        #region Properties

        #region Indexer

        /// <summary>
        /// Hides the List&lt;T&gt; indexer but only forwards to it, so reads and writes behave
        /// exactly as on the base list.
        /// </summary>
        public new BoneyardConfigHash this[int indexin]
        {
            get { return base[indexin]; }
            set { base[indexin] = value; }
        }

        #endregion

        #endregion

        #region Methods

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("BoneyardConfigHashList");
            foreach (BoneyardConfigHash bch in this)
            {
                // WriteRaw inserts each item's XML text unchanged, so the outer writer neither
                // escapes nor checks it; each fragment must already be well-formed.
                writer.WriteRaw(bch.GetSerialization());
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="sXML">The s XML.</param>

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            // Each child of the root becomes one new item appended to the list. Existing items are
            // kept, so loading the same text twice doubles the contents.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                BoneyardConfigHash bch = new BoneyardConfigHash();
                bch.LoadSerialization(node);
                this.Add(bch);
            }
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="rootNode">The root node.</param>

        public void LoadSerialization(XmlNode rootNode)
        {
            // Does the same as the string overload, for a node already parsed, such as one found
            // inside a larger document.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                BoneyardConfigHash bch = new BoneyardConfigHash();
                bch.LoadSerialization(node);
                this.Add(bch);
            }
        }

        #endregion
    }
}
