/*
 * Extends a held-item type with its link to one line item: selection, delivery method, retention
 * tie, status and appointment. The XML form wraps the full HeldItemType serialization in a Base
 * element ahead of its own fields. The binary form writes its own version, then the complete
 * HeldItemType record, then its own fields. The serialization and Clone members hide the base ones
 * rather than override them, so the version that runs depends on the static type of the reference.
 * LineItemHeldItemList adds lookups by held-item type ID and line item ID on top of the same copy,
 * clone and XML list logic.
 */
using System;
using System.Xml;
using System.Text;
using System.Collections.Generic;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class LineItemHeldItem : HeldItemType
    {
        #region Constructors
        /// <summary>
        /// Defaults for a fresh link: no line item (Guid.Empty), selected, no delivery method, not
        /// tied to retention, no status and no appointment. The implicit base constructor has
        /// already set the type fields.
        /// </summary>
        public LineItemHeldItem()
        {
            LineItemHeldItemID = 0;
            LineItemID = System.Guid.Empty;
            Selected = true;
            DeliveryMethod = HeldItemDeliveryMethods.None;
            TiedToRetention = false;
            Status = HeldItemStatuses.None;
            AppointmentID = 0;
        }

        /// <summary>
        /// The base copy constructor copies the type fields; this one then copies every link field,
        /// including both IDs.
        /// </summary>
        public LineItemHeldItem(LineItemHeldItem oMaster)
            : base(oMaster)
        {
            LineItemHeldItemID = oMaster.LineItemHeldItemID;
            LineItemID = oMaster.LineItemID;
            Selected = oMaster.Selected;
            DeliveryMethod = oMaster.DeliveryMethod;
            TiedToRetention = oMaster.TiedToRetention;
            Status = oMaster.Status;
            AppointmentID = oMaster.AppointmentID;
        }
        #endregion Constructors
        #region Properties
        /// <summary>
        /// Record ID of this link; it is 0 on a new object and after Clone.
        /// </summary>
        public Int32 LineItemHeldItemID { get; set; }
        /// <summary>
        /// Line item this entry belongs to and the filter key of the list lookups. It is Guid.Empty
        /// on a new object and after Clone.
        /// </summary>
        public System.Guid LineItemID { get; set; }
        public Boolean Selected { get; set; }
        public HeldItemDeliveryMethods DeliveryMethod { get; set; }
        public Boolean TiedToRetention { get; set; }
        public HeldItemStatuses Status { get; set; }
        public Int32 AppointmentID { get; set; }
        #endregion Properties
        #region Public Methods
        /// <summary>
        /// Starts from a full copy, then clears the link identity: line item, record ID, status and
        /// appointment. Unlike HeldItemType.Clone, HeldItemTypeID is kept, so the clone keeps its
        /// held-item type. Selected, DeliveryMethod and TiedToRetention also carry over.
        /// </summary>
        public new LineItemHeldItem Clone()
        {
            LineItemHeldItem oClone = new LineItemHeldItem(this);

            oClone.LineItemID = System.Guid.Empty;
            oClone.LineItemHeldItemID = 0;
            oClone.Status = HeldItemStatuses.None;
            oClone.AppointmentID = 0;

            return oClone;
        }
        #endregion Public Methods
        #region XML Serialization
        /// <summary>
        /// Serializes this object.
        /// </summary>
        public new string GetSerialization()
        {
            // This method hides the base one rather than overriding it, so a caller holding a
            // HeldItemType reference gets only the base element. The list serializer calls it
            // through a LineItemHeldItem reference.
            XmlWriter myXmlTextWriter;
            StringBuilder oSB;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("LineItemHeldItem");

            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("Base");
            // base.GetSerialization returns a complete HeldItemType element. It is inserted raw so
            // that it stays as markup inside Base instead of being escaped as text.
            myXmlTextWriter.WriteRaw(base.GetSerialization());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineItemHeldItemID");
            myXmlTextWriter.WriteString(this.LineItemHeldItemID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Selected");
            myXmlTextWriter.WriteString(this.Selected.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("DeliveryMethod");
            // Enums are written by name through ToString and parsed back by name, so renaming an
            // enum member stops older XML holding that name from loading.
            myXmlTextWriter.WriteString(this.DeliveryMethod.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TiedToRetention");
            myXmlTextWriter.WriteString(this.TiedToRetention.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Status");
            myXmlTextWriter.WriteString(this.Status.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("AppointmentID");
            myXmlTextWriter.WriteString(this.AppointmentID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        /// <summary>
        /// Populates this object from xml.
        /// </summary>
        /// <param name="serialization"></param>
        public new void LoadSerialization(string serialization)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            oDOM.LoadXml(serialization);
            LoadSerialization(oDOM.DocumentElement);
        }

        /// <summary>
        /// Populates this object from xml.
        /// </summary>
        public new void LoadSerialization(XmlNode node)
        {
            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            XmlNode oNode;
            Int32 iInt;
            Boolean bBool;

            // The InnerXml of Base is the nested HeldItemType element, which the base string
            // loader reparses as a separate document. This class hides the XmlNode overload
            // instead of overriding it, so that inner call reaches HeldItemType's loader and fills
            // only the type fields.
            oNode = node.SelectSingleNode("Base");
            if (oNode != null)
            {
                base.LoadSerialization(oNode.InnerXml);
            }

            oNode = node.SelectSingleNode("LineItemHeldItemID");
            if (oNode != null && Int32.TryParse(oNode.InnerText, out iInt))
            {
                this.LineItemHeldItemID = iInt;
            }

            oNode = node.SelectSingleNode("Selected");
            if (oNode != null && Boolean.TryParse(oNode.InnerText, out bBool))
            {
                this.Selected = bBool;
            }

            // Unlike the TryParse fields, Enum.Parse throws on text that is neither a member name
            // nor a number. A bad DeliveryMethod or Status aborts the load partway, with the
            // earlier fields already assigned.
            oNode = node.SelectSingleNode("DeliveryMethod");
            if (oNode != null)
            {
                this.DeliveryMethod = (HeldItemDeliveryMethods)Enum.Parse(typeof(HeldItemDeliveryMethods), oNode.InnerText);
            }

            oNode = node.SelectSingleNode("TiedToRetention");
            if (oNode != null && Boolean.TryParse(oNode.InnerText, out bBool))
            {
                this.TiedToRetention = bBool;
            }

            oNode = node.SelectSingleNode("Status");
            if (oNode != null)
            {
                this.Status = (HeldItemStatuses)Enum.Parse(typeof(HeldItemStatuses), oNode.InnerText);
            }

            oNode = node.SelectSingleNode("AppointmentID");
            if (oNode != null && Int32.TryParse(oNode.InnerText, out iInt))
            {
                this.AppointmentID = iInt;
            }
        }
        #endregion XML Serialization
        #region BinarySerialization Methods
        private const Int32 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Binary layout: this class's version, then the whole HeldItemType record with its own
        /// version, then the link fields, with enums stored as Int32. LoadBinarySerialization reads
        /// in the same order, so renumbering enum members changes what older data decodes to.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(LineItemHeldItem.m_iBinarySerializeVersion);
            // Passing true marks the base record as embedded in this one, matching the reader
            // side.
            base.GetBinarySerialization(writer, true);
            writer.WriteOptimized(this.LineItemHeldItemID);
            writer.Write(this.Selected);
            writer.WriteOptimized((Int32)this.DeliveryMethod);
            writer.Write(this.TiedToRetention);
            writer.WriteOptimized((Int32)this.Status);
            writer.WriteOptimized(this.AppointmentID);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // This checks only the outer version; the embedded HeldItemType record checks its own
            // version inside the base call.
            Int32 ver = reader.ReadOptimizedInt16();
            if (ver != LineItemHeldItem.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // The base is told it is called from a parent, so it leaves the reader open for the
            // remaining fields; closing happens below.
            base.LoadBinarySerialization(reader, true);
            // At this point the reader sits just past the embedded HeldItemType record.
            this.LineItemHeldItemID = reader.ReadOptimizedInt32();
            this.Selected = reader.ReadBoolean();
            this.DeliveryMethod = (HeldItemDeliveryMethods)reader.ReadOptimizedInt32();
            this.TiedToRetention = reader.ReadBoolean();
            this.Status = (HeldItemStatuses)reader.ReadOptimizedInt32();
            this.AppointmentID = reader.ReadOptimizedInt32();
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion BinarySerialization Methods
    }

    /// <summary>
    /// Typed list of LineItemHeldItem. It gives the base list class its version number and child
    /// type.
    /// </summary>
    public class LineItemHeldItemList : WELLERIABinarySerializationList<LineItemHeldItem>
    {
        #region BinarySerialization Methods
        private const Int32 m_iBinarySerializeVersion = 1;
        protected override Int16 BinarySerializeVersion { get { return LineItemHeldItemList.m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(LineItemHeldItem); } }
        #endregion BinarySerialization Methods
        #region Constructors
        public LineItemHeldItemList()
            : base()
        {
        }

        /// <summary>
        /// Deep copy that keeps every ID and link; Clone instead applies the resets of
        /// LineItemHeldItem.Clone to each item.
        /// </summary>
        public LineItemHeldItemList(LineItemHeldItemList lMaster)
            : this()
        {
            foreach (LineItemHeldItem oMaster in lMaster)
            {
                this.Add(new LineItemHeldItem(oMaster));
            }
        }
        #endregion Constructors
        #region Public Methods
        public LineItemHeldItemList Clone()
        {
            LineItemHeldItemList oClone = new LineItemHeldItemList();

            foreach (LineItemHeldItem oThis in this)
            {
                oClone.Add(oThis.Clone());
            }

            return oClone;
        }

        /// <summary>
        /// Returns the items of type id whose LineItemID appears in lineItemIDs. lineItemIDs must
        /// not be null unless the list is empty. The result holds the same item objects, not
        /// copies, so edits made through it change this list's items.
        /// </summary>
        public LineItemHeldItemList GetItemsByHeldItemTypeID(Int32 id, List<System.Guid> lineItemIDs)
        {
            LineItemHeldItemList oAnswer = new LineItemHeldItemList();

            foreach (LineItemHeldItem oThis in this)
            {
                if (oThis.HeldItemTypeID == id && lineItemIDs.Contains(oThis.LineItemID))
                {
                    oAnswer.Add(oThis);
                }
            }
            return oAnswer;
        }

        /// <summary>
        /// Returns the same shared objects, filtered by line item alone. Passing Guid.Empty returns
        /// the items not tied to a line item, such as fresh clones.
        /// </summary>
        public LineItemHeldItemList GetItemsByLineItemID(Guid lineItemID)
        {
            LineItemHeldItemList oAnswer = new LineItemHeldItemList();

            foreach (LineItemHeldItem oThis in this)
            {
                if (oThis.LineItemID == lineItemID)
                {
                    oAnswer.Add(oThis);
                }
            }
            return oAnswer;
        }

        /// <summary>
        /// Returns the first item that matches both type and line item, or null when none does; a
        /// later duplicate is never returned.
        /// </summary>
        public LineItemHeldItem GetItem(Int32 id, System.Guid lineItemID)
        {
            LineItemHeldItem oReturn = null;
            foreach (LineItemHeldItem oThis in this)
            {
                if (oThis.HeldItemTypeID == id && lineItemID.Equals(oThis.LineItemID))
                {
                    oReturn = oThis;
                    break;
                }
            }
            return oReturn;
        }

        /// <summary>
        /// Returns true as soon as one item is Selected; an empty list, or one with nothing
        /// selected, gives false.
        /// </summary>
        public Boolean HasItems()
        {
            foreach (LineItemHeldItem oThis in this)
            {
                if (oThis.Selected)
                {
                    return true;
                }
            }
            return false;
        }
        #endregion Public Methods
        #region XML Serialization
        public string GetSerialization()
        {
            StringBuilder oSB;
            XmlWriter myXmlTextWriter;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            // The root element has the same name as each child element. LoadSerialization ignores
            // the root's name and reads only its children.
            myXmlTextWriter.WriteStartElement("LineItemHeldItem");
            foreach (LineItemHeldItem oLIR in this)
            {
                myXmlTextWriter.WriteRaw(oLIR.GetSerialization());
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
            oDOM.LoadXml(sXML);
            // Each root child becomes a new item appended to the current contents; the list is not
            // cleared first.
            foreach (XmlNode oNode in oDOM.DocumentElement.ChildNodes)
            {
                LineItemHeldItem oLIHI = new LineItemHeldItem();
                oLIHI.LoadSerialization(oNode);
                this.Add(oLIHI);
            }
        }
        #endregion XML Serialization
    }
}
