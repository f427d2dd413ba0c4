/*
 * Holds a held-item type record (ID, name, active flag) and moves it to and from two formats. One
 * is an XML string with one child element per field. The other is a versioned binary record
 * written through the shared binary serialization base class. HeldItemTypeList wraps these
 * records: its XML is a root element holding each item's own XML verbatim, and loading hands each
 * root child to the item loader. Binary reads must take fields in exactly the order they were
 * written, after checking the leading version number. Copy constructors keep IDs, while Clone
 * resets them.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class HeldItemType : WELLERIABinarySerialization
    {
        #region Constructors
        /// <summary>
        /// A new record starts with ID 0, an empty name and Active true. LoadSerialization leaves
        /// these values in place for any element missing from the XML.
        /// </summary>
        public HeldItemType()
        {
            HeldItemTypeID = 0;
            Name = String.Empty;
            Active = true;
        }

        /// <summary>
        /// Copies every field, including the ID, so the copy refers to the same record; use Clone
        /// when a record with ID 0 is wanted.
        /// </summary>
        public HeldItemType(HeldItemType oMaster)
            : this()
        {
            HeldItemTypeID = oMaster.HeldItemTypeID;
            Name = oMaster.Name;
            Active = oMaster.Active;
        }
        #endregion Constructors
        #region Properties
        public Int32 HeldItemTypeID { get; set; }
        public String Name { get; set; }
        public Boolean Active { get; set; }
        #endregion Properties
        #region Public Methods
        /// <summary>
        /// Copies all fields, then zeroes the ID; the name and active flag are kept.
        /// </summary>
        public HeldItemType Clone()
        {
            HeldItemType oClone = new HeldItemType(this);

            oClone.HeldItemTypeID = 0;

            return oClone;
        }
        #endregion Public Methods
        #region XML Serialization
        /// <summary>
        /// Serializes this object.
        /// </summary>
        public virtual string GetSerialization()
        {
            // Writes one HeldItemType element with HeldItemTypeID, Name and Active children.
            // Boolean.ToString gives True or False, which Boolean.TryParse in the loader accepts.
            XmlWriter myXmlTextWriter;
            StringBuilder oSB;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("HeldItemType");

            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("HeldItemTypeID");
            myXmlTextWriter.WriteString(this.HeldItemTypeID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Active");
            myXmlTextWriter.WriteString(this.Active.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();

            // The writer must be flushed and closed before the StringBuilder holds the complete
            // text.
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        /// <summary>
        /// Populates this object from xml.
        /// </summary>
        /// <param name="serialization"></param>
        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            // LoadXml throws XmlException on malformed text. The root element, not the document
            // node, is passed on so that the field lookups are relative to it.
            oDOM.LoadXml(serialization);
            LoadSerialization(oDOM.DocumentElement);
        }

        /// <summary>
        /// Populates this object from xml.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            XmlNode oNode;
            Int32 iInt;
            Boolean bBool;

            // Each field is looked up as a direct child of node. A missing element, or text that
            // fails to parse, leaves the current value unchanged instead of throwing.
            oNode = node.SelectSingleNode("HeldItemTypeID");
            if (oNode != null && Int32.TryParse(oNode.InnerText, out iInt))
            {
                this.HeldItemTypeID = iInt;
            }

            oNode = node.SelectSingleNode("Name");
            if (oNode != null)
            {
                this.Name = oNode.InnerText;
            }

            oNode = node.SelectSingleNode("Active");
            if (oNode != null && Boolean.TryParse(oNode.InnerText, out bBool))
            {
                this.Active = bBool;
            }
        }
        #endregion XML Serialization
        #region BinarySerialization Methods
        /// <summary>
        /// Leads every binary record, and LoadBinarySerialization rejects a record whose leading
        /// number differs, so the field list below is tied to this value.
        /// </summary>
        private const Int32 m_iBinarySerializeVersion = 1;
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The field order here must match the read order in LoadBinarySerialization.
            // LineItemHeldItem nests this whole record inside its own, so it depends on this order
            // as well.
            writer.WriteOptimized(HeldItemType.m_iBinarySerializeVersion);
            writer.WriteOptimized(this.HeldItemTypeID);
            writer.WriteOptimized(this.Name);
            writer.Write(this.Active);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int32 ver = reader.ReadOptimizedInt16();
            if (ver != HeldItemType.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.HeldItemTypeID = reader.ReadOptimizedInt32();
            this.Name = reader.ReadOptimizedString();
            this.Active = reader.ReadBoolean();
            // The reader is closed only when this object is the outermost one; when it is
            // embedded, the parent still has fields to read from the same reader.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion BinarySerialization Methods
    }

    /// <summary>
    /// Typed list of HeldItemType. The two overrides give the base list class this list's version
    /// number and the type of its children.
    /// </summary>
    public class HeldItemTypeList : WELLERIABinarySerializationList<HeldItemType>
    {
        #region BinarySerialization Methods
        private const Int32 m_iBinarySerializeVersion = 1;
        protected override Int16 BinarySerializeVersion { get { return HeldItemTypeList.m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(HeldItemType); } }
        #endregion BinarySerialization Methods
        #region Constructors
        public HeldItemTypeList()
            : base()
        {
        }

        /// <summary>
        /// Deep copy built with the item copy constructor, so every ID is kept.
        /// </summary>
        public HeldItemTypeList(HeldItemTypeList lMaster)
            : this()
        {
            foreach (HeldItemType oMaster in lMaster)
            {
                this.Add(new HeldItemType(oMaster));
            }
        }
        #endregion Constructors
        #region Public Methods
        /// <summary>
        /// Builds the copy from each item's Clone, so every copy has ID 0; the order is kept.
        /// </summary>
        public HeldItemTypeList Clone()
        {
            HeldItemTypeList oClone = new HeldItemTypeList();

            foreach (HeldItemType oThis in this)
            {
                oClone.Add(oThis.Clone());
            }

            return oClone;
        }
        #endregion Public Methods
        #region XML Serialization
        /// <summary>   Serializes this object. </summary>
        public string GetSerialization()
        {
            // Output is a HeldItemTypeList root with each item's full serialization inserted raw,
            // not escaped, between its tags.
            StringBuilder oSB;
            XmlWriter myXmlTextWriter;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            myXmlTextWriter.WriteStartElement("HeldItemTypeList");
            foreach (HeldItemType oHeldItemType in this)
            {
                myXmlTextWriter.WriteRaw(oHeldItemType.GetSerialization());
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            // Each child node of the root becomes one new item, appended after any items already
            // present. The list is not cleared first, so loading the same XML twice doubles the
            // contents.
            oDOM.LoadXml(sXML);
            foreach (XmlNode oNode in oDOM.DocumentElement.ChildNodes)
            {
                HeldItemType oHeldItemType = new HeldItemType();
                oHeldItemType.LoadSerialization(oNode);
                this.Add(oHeldItemType);
            }
        }
        #endregion XML Serialization
    }
}
