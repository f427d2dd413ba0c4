/*
 * Holds two record types, a window-style opening with four corner points and a photo with image
 * and thumbnail storage fields, plus a list type for each. Each record converts both ways between
 * its properties and two forms: a binary stream that starts with a version number and keeps a
 * fixed field order, and an XML element with one child element per property. Each list writes a
 * wrapper element holding a Collection element and hands every item to that item's own XML writer;
 * loading reverses this and appends new items. Clone and ResetFieldsForCopy work together to give
 * detached copies whose ID is set to zero.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// The XML form is a FENMEROWebViewOpeningList element that holds a Collection element with one
    /// FENMEROWebViewOpening element for each item.
    /// </summary>
    public class FENMEROWebViewOpeningList : WELLERIABinarySerializationList<FENMEROWebViewOpening>
    {
        /// <summary>
        /// Builds the XML text in memory. It creates a writer over a StringBuilder with settings
        /// from XmlSettingHelper, lets the writer overload do the work, and then flushes and closes
        /// the writer before reading the builder so that buffered output reaches the string. An
        /// empty list gives only the list element with no Collection child.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Writes one FENMEROWebViewOpeningList element into a writer the caller supplies. It
        /// neither flushes nor closes that writer, so the list can sit inside a larger document
        /// that the caller keeps writing.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("FENMEROWebViewOpeningList");

            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            // Collection is written only when there are items. The loader treats a missing
            // Collection as zero items, so an empty list round-trips to an empty list.
            if (this.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("Collection");
                foreach (FENMEROWebViewOpening item in this)
                {
                    // Each item writes its own FENMEROWebViewOpening element. Items therefore
                    // appear in list order, which is also the order the loader appends them.
                    item.GetSerialization(myXmlTextWriter);
                }
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }
        /// <summary>
        /// Parses the text into an XmlDocument and passes on its root element. Malformed XML makes
        /// LoadXml throw before any item is added.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            LoadSerialization(xd.DocumentElement);
        }
        /// <summary>
        /// Loaded items are appended with Add, and the list is not cleared first, so loading into a
        /// non-empty list keeps the old items ahead of the new ones. Two shapes are accepted: the
        /// node is the list element itself, or one of its direct children is the list element.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            if (node.Name.Equals("FENMEROWebViewOpeningList"))
            {
                foreach (XmlNode n in node.ChildNodes)
                {
                    if (n.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        // Only the Collection child is read. Any other element names under the
                        // list element are skipped without an error.
                        if (n.Name == "Collection")
                        {
                            // Each child node of Collection becomes a new FENMEROWebViewOpening,
                            // filled by that item's XmlNode overload and then appended.
                            foreach (XmlNode cn in n.ChildNodes)
                            {
                                FENMEROWebViewOpening item = new FENMEROWebViewOpening();
                                item.LoadSerialization(cn);
                                Add(item);
                            }
                        }
                    }
                }
            }
            else
            {
                // When the node is not the list element, only direct children named
                // FENMEROWebViewOpeningList are searched. A list nested any deeper is not found, and
                // the list stays unchanged.
                foreach (XmlNode n in node.ChildNodes)
                {
                    // Non-element children such as comments or text are passed over before the
                    // name test.
                    if (n.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        if (n.Name == "FENMEROWebViewOpeningList")
                        {
                            foreach (XmlNode cn in n.ChildNodes)
                            {
                                if (cn.NodeType == System.Xml.XmlNodeType.Element)
                                {
                                    if (cn.Name == "Collection")
                                    {
                                        // This is the same per-item step as in the direct branch,
                                        // reached one level deeper.
                                        foreach (XmlNode ccn in cn.ChildNodes)
                                        {
                                            FENMEROWebViewOpening item = new FENMEROWebViewOpening();
                                            item.LoadSerialization(ccn);
                                            Add(item);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Version number 1 for the list's binary form; the BinarySerializeVersion override returns
        /// it.
        /// </summary>
        private short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Overrides the base list's version property with the stored value.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        #region Custom Helpers
        /// <summary>
        /// Overrides the base list's item type with FENMEROWebViewOpening, which matches the
        /// generic argument of the base class.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(FENMEROWebViewOpening); }
        }
        /// <summary>
        /// Builds a new list holding a Clone of each item, in the same order. Editing a copied item
        /// therefore leaves the source item unchanged.
        /// </summary>
        public FENMEROWebViewOpeningList Clone()
        {
            FENMEROWebViewOpeningList list = new FENMEROWebViewOpeningList();
            foreach (FENMEROWebViewOpening item in this)
            {
                list.Add(item.Clone());
            }
            return list;
        }
        /// <summary>
        /// Resets each item in place, which sets every OpeningID in this list to 0; all other
        /// properties keep their values.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            foreach (FENMEROWebViewOpening item in this)
            {
                item.ResetFieldsForCopy();
            }
        }
        #endregion
    }
    /// <summary>
    /// The XML form is a FENMEROWebViewPhotoList element that holds a Collection element of
    /// FENMEROWebViewPhoto elements.
    /// </summary>
    public class FENMEROWebViewPhotoList : WELLERIABinarySerializationList<FENMEROWebViewPhoto>
    {
        /// <summary>
        /// Follows the same in-memory pattern as the opening list: the writer is flushed and closed
        /// before the builder is read, and an empty list yields a bare FENMEROWebViewPhotoList
        /// element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Writes into a caller-owned writer and leaves it open, so the list can be nested in a
        /// larger XML document.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("FENMEROWebViewPhotoList");

            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            // Collection is skipped when Count is 0, and loading a list with no Collection adds
            // nothing.
            if (this.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("Collection");
                foreach (FENMEROWebViewPhoto item in this)
                {
                    item.GetSerialization(myXmlTextWriter);
                }
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }
        /// <summary>
        /// Parses the text and loads from its root element; invalid XML throws before the list
        /// changes.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            LoadSerialization(xd.DocumentElement);
        }
        /// <summary>
        /// Appends to whatever is already in the list. Accepts either the FENMEROWebViewPhotoList
        /// element itself or a parent whose direct child has that name; a list nested deeper than
        /// one level is not reached.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            if (node.Name.Equals("FENMEROWebViewPhotoList"))
            {
                foreach (XmlNode n in node.ChildNodes)
                {
                    if (n.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        if (n.Name == "Collection")
                        {
                            // Each child node of Collection yields one new FENMEROWebViewPhoto,
                            // appended after it loads.
                            foreach (XmlNode cn in n.ChildNodes)
                            {
                                FENMEROWebViewPhoto item = new FENMEROWebViewPhoto();
                                item.LoadSerialization(cn);
                                Add(item);
                            }
                        }
                    }
                }
            }
            else
            {
                // This branch searches only the direct children of the given node for the list
                // element.
                foreach (XmlNode n in node.ChildNodes)
                {
                    if (n.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        if (n.Name == "FENMEROWebViewPhotoList")
                        {
                            foreach (XmlNode cn in n.ChildNodes)
                            {
                                if (cn.NodeType == System.Xml.XmlNodeType.Element)
                                {
                                    if (cn.Name == "Collection")
                                    {
                                        foreach (XmlNode ccn in cn.ChildNodes)
                                        {
                                            FENMEROWebViewPhoto item = new FENMEROWebViewPhoto();
                                            item.LoadSerialization(ccn);
                                            Add(item);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Version number 1 for the photo list's binary form, exposed through the override below.
        /// </summary>
        private short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        #region Custom Helpers
        /// <summary>
        /// Overrides the base list's item type with FENMEROWebViewPhoto, which matches the generic
        /// argument.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(FENMEROWebViewPhoto); }
        }
        /// <summary>
        /// This is a per-item copy; each photo is cloned through FENMEROWebViewPhoto.Clone.
        /// </summary>
        public FENMEROWebViewPhotoList Clone()
        {
            // The new list starts empty, and items are added in source order.
            FENMEROWebViewPhotoList list = new FENMEROWebViewPhotoList();
            foreach (FENMEROWebViewPhoto item in this)
            {
                list.Add(item.Clone());
            }
            return list;
        }
        /// <summary>
        /// Sets PhotoID to 0 on every photo in place. Openings that carry a PhotoID are not touched
        /// here.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            foreach (FENMEROWebViewPhoto item in this)
            {
                item.ResetFieldsForCopy();
            }
        }
        #endregion
    }
    /// <summary>
    /// Represents one opening with four corner points (upper-left, upper-right, lower-left,
    /// lower-right), a decimal width and height, two enum codes, a name and a confirmed flag. The
    /// binary form, the XML form and Clone all cover the same sixteen properties.
    /// </summary>
    public class FENMEROWebViewOpening : WELLERIABinarySerialization
    {
        #region Serialization
        /// <summary>
        /// Written first in the binary form and compared on load. A stream whose leading value
        /// differs is rejected.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Writes the version, then the properties in this fixed order. LoadBinarySerialization
        /// reads back in exactly the same order and with matching types, so any change to one side
        /// must be mirrored in the other or every later field is misread.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized((short)m_iBinarySerializeVersion);

            writer.Write(this.Height);
            writer.Write(this.LowerLeftX);
            writer.Write(this.LowerLeftY);
            writer.Write(this.LowerRightX);
            writer.Write(this.LowerRightY);
            // Enums are written as optimized integers through Convert.ToInt32 and come back by a
            // cast from ReadOptimizedInt32.
            writer.WriteOptimized(Convert.ToInt32(this.MeasurementType));
            writer.Write(this.Name);
            writer.Write(this.OpeningID);
            writer.Write(this.PhotoID);
            writer.WriteOptimized(Convert.ToInt32(this.OpeningType));
            writer.Write(this.UpperLeftX);
            writer.Write(this.UpperLeftY);
            writer.Write(this.UpperRightX);
            writer.Write(this.UpperRightY);
            writer.Write(this.Width);
            writer.Write(this.Confirmed);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A version mismatch throws before any property is assigned, so the object keeps its
            // previous values.
            if (reader.ReadOptimizedInt16() != (short)m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            // The reads mirror the writes: decimal for Height and Width, Int32 for coordinates and
            // IDs, string for Name, and boolean for Confirmed.
            this.Height = reader.ReadDecimal();
            this.LowerLeftX = reader.ReadInt32();
            this.LowerLeftY = reader.ReadInt32();
            this.LowerRightX = reader.ReadInt32();
            this.LowerRightY = reader.ReadInt32();
            this.MeasurementType = (ManufacturerMeasurementTypes)reader.ReadOptimizedInt32();
            this.Name = reader.ReadString();
            this.OpeningID = reader.ReadInt32();
            this.PhotoID = reader.ReadInt32();
            this.OpeningType = (WcpViewOpeningType)reader.ReadOptimizedInt32();
            this.UpperLeftX = reader.ReadInt32();
            this.UpperLeftY = reader.ReadInt32();
            this.UpperRightX = reader.ReadInt32();
            this.UpperRightY = reader.ReadInt32();
            this.Width = reader.ReadDecimal();
            this.Confirmed = reader.ReadBoolean();

            // When the object is loaded on its own, the reader is closed here. When
            // CalledFromParent is true, the reader stays open so that reading can continue past
            // this object.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Produces the XML text in memory; the writer is flushed and closed before the builder is
        /// read.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Writes one child element per property, each holding text. Numbers use the invariant
        /// culture, so a Height of 12.5 is written as "12.5" whatever the machine's locale.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("FENMEROWebViewOpening");

            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("Height");
            myXmlTextWriter.WriteString(this.Height.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LowerLeftX");
            myXmlTextWriter.WriteString(this.LowerLeftX.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LowerLeftY");
            myXmlTextWriter.WriteString(this.LowerLeftY.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LowerRightX");
            myXmlTextWriter.WriteString(this.LowerRightX.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LowerRightY");
            myXmlTextWriter.WriteString(this.LowerRightY.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("MeasurementType");
            // The enum goes out as its underlying integer, not its member name, and the loader
            // parses it back with int.Parse.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.MeasurementType).ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            // Name is written as-is, without culture formatting.
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("OpeningID");
            myXmlTextWriter.WriteString(this.OpeningID.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PhotoID");
            myXmlTextWriter.WriteString(this.PhotoID.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("OpeningType");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.OpeningType).ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UpperLeftX");
            myXmlTextWriter.WriteString(this.UpperLeftX.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UpperLeftY");
            myXmlTextWriter.WriteString(this.UpperLeftY.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UpperRightX");
            myXmlTextWriter.WriteString(this.UpperRightX.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("UpperRightY");
            myXmlTextWriter.WriteString(this.UpperRightY.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Width");
            myXmlTextWriter.WriteString(this.Width.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Confirmed");
            // Confirmed is written as 1 for true and 0 for false through Convert.ToInt32.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.Confirmed).ToString(ci));
            myXmlTextWriter.WriteEndElement();

            // Closes the FENMEROWebViewOpening element opened at the top.
            myXmlTextWriter.WriteEndElement();
        }
        /// <summary>
        /// Parses the text and loads from the root element. The root element's name is not checked.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            //now we get the root.
            this.LoadSerialization(xd.DocumentElement);
        }
        /// <summary>
        /// Reads child elements by name, so their order does not matter. A property with no
        /// matching element keeps its current value, unknown names are ignored, and when a name
        /// repeats the last element wins. A parse failure throws part way through, leaving
        /// properties read earlier already assigned. The node's own name is not checked.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            string innerText = string.Empty;
            foreach (XmlNode n in node.ChildNodes)
            {
                if (n.NodeType == System.Xml.XmlNodeType.Element)
                {
                    innerText = n.InnerText;
                    switch (n.Name)
                    {
                        case "Height":
                            // decimal.Parse with the invariant culture expects '.' as the
                            // separator, which matches how the writer formats the value.
                            this.Height = decimal.Parse(n.InnerText, ci);
                            break;
                        case "LowerLeftX":
                            this.LowerLeftX = int.Parse(n.InnerText, ci);
                            break;
                        case "LowerLeftY":
                            this.LowerLeftY = int.Parse(n.InnerText, ci);
                            break;
                        case "LowerRightX":
                            this.LowerRightX = int.Parse(n.InnerText, ci);
                            break;
                        case "LowerRightY":
                            this.LowerRightY = int.Parse(n.InnerText, ci);
                            break;
                        case "MeasurementType":
                            // A cast from int accepts any integer, including one that matches no
                            // named member of the enum.
                            this.MeasurementType = (ManufacturerMeasurementTypes)int.Parse(n.InnerText, ci);
                            break;
                        case "Name":
                            // Name takes the raw inner text; an empty element gives an empty
                            // string.
                            this.Name = n.InnerText;
                            break;
                        case "OpeningID":
                            this.OpeningID = int.Parse(n.InnerText, ci);
                            break;
                        case "OpeningType":
                            this.OpeningType = (WcpViewOpeningType)int.Parse(n.InnerText, ci);
                            break;
                        case "PhotoID":
                            this.PhotoID = int.Parse(n.InnerText, ci);
                            break;
                        case "UpperLeftX":
                            this.UpperLeftX = int.Parse(n.InnerText, ci);
                            break;
                        case "UpperLeftY":
                            this.UpperLeftY = int.Parse(n.InnerText, ci);
                            break;
                        case "UpperRightX":
                            this.UpperRightX = int.Parse(n.InnerText, ci);
                            break;
                        case "UpperRightY":
                            this.UpperRightY = int.Parse(n.InnerText, ci);
                            break;
                        case "Width":
                            this.Width = decimal.Parse(n.InnerText, ci);
                            break;
                        case "Confirmed":
                            // Any non-zero integer becomes true, so "1" and "2" both give true and
                            // "0" gives false. Text such as "true" fails in int.Parse.
                            this.Confirmed = Convert.ToBoolean(int.Parse(n.InnerText, ci));
                            break;
                    }
                }
            }
        }
        #endregion

        #region Custom Helpers
        /// <summary>
        /// Copies all sixteen properties into a new object, OpeningID included. Call
        /// ResetFieldsForCopy on the copy to zero that ID. Name shares the same string reference,
        /// which is harmless because strings are immutable.
        /// </summary>
        public FENMEROWebViewOpening Clone()
        {
            FENMEROWebViewOpening obj = new FENMEROWebViewOpening
            {
                Height = this.Height
                ,
                LowerLeftX = this.LowerLeftX
                ,
                LowerLeftY = this.LowerLeftY
                ,
                LowerRightX = this.LowerRightX
                ,
                LowerRightY = this.LowerRightY
                ,
                Confirmed = this.Confirmed
                ,
                MeasurementType = this.MeasurementType
                ,
                Name = this.Name
                ,
                OpeningID = this.OpeningID
                ,
                OpeningType = this.OpeningType
                ,
                PhotoID = this.PhotoID
                ,
                UpperLeftX = this.UpperLeftX
                ,
                UpperLeftY = this.UpperLeftY
                ,
                UpperRightX = this.UpperRightX
                ,
                UpperRightY = this.UpperRightY
                ,
                Width = this.Width
            };
            return obj;
        }
        /// <summary>
        /// Returns true only when Name has at least one character that is not whitespace, so null,
        /// "" and "  " all give false. Coordinates and size are not considered.
        /// </summary>
        public bool HasData()
        {
            return !string.IsNullOrWhiteSpace(this.Name);
        }
        /// <summary>
        /// Clears only OpeningID. PhotoID is kept, so the copy still holds the same PhotoID value.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            this.OpeningID = 0;
        }
        #endregion

        
        /// <summary>
        /// Set to 0 by ResetFieldsForCopy; every other property keeps its value.
        /// </summary>
        public int OpeningID { get; set; }
        public int PhotoID { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Width and Height are decimal here but int on FENMEROWebViewPhoto.
        /// </summary>
        public decimal Width { get; set; }
        public decimal Height { get; set; }
        public ManufacturerMeasurementTypes MeasurementType { get; set; }
        public WcpViewOpeningType OpeningType { get; set; }
        /// <summary>
        /// Each corner is stored as a separate X and Y integer, eight coordinates in all, and each
        /// has its own XML element and binary slot.
        /// </summary>
        public int UpperLeftX { get; set; }
        public int UpperLeftY { get; set; }
        public int UpperRightX { get; set; }
        public int UpperRightY { get; set; }
        public int LowerLeftX { get; set; }
        public int LowerLeftY { get; set; }
        public int LowerRightX { get; set; }
        public int LowerRightY { get; set; }
        public bool Confirmed { get; set; }
    }
    /// <summary>
    /// Represents one photo: its name, whole-number width and height, type code, creation time, and
    /// storage account, container and path strings, both for the image and for its thumbnail.
    /// Twelve properties are carried by the binary form, the XML form and Clone.
    /// </summary>
    public class FENMEROWebViewPhoto : WELLERIABinarySerialization
    {
        #region Serialization
        /// <summary>
        /// Checked against the first value of every binary stream for this type.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Binary order: version, Container, CreatedDate, Height, Name, Path, PhotoID, PhotoType,
        /// StorageAccount, Width, then the three thumbnail strings. The loader depends on this
        /// exact order, unlike the XML loader, which matches by name.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized((short)m_iBinarySerializeVersion);

            writer.Write(this.Container);
            // The DateTime goes through writer.Write and is read back by ReadDateTime in the same
            // position.
            writer.Write(this.CreatedDate);
            writer.Write(this.Height);
            writer.Write(this.Name);
            writer.Write(this.Path);
            writer.Write(this.PhotoID);
            writer.WriteOptimized(Convert.ToInt32(this.PhotoType));
            writer.Write(this.StorageAccount);
            writer.Write(this.Width);
            writer.Write(this.ThumbnailContainer);
            writer.Write(this.ThumbnailPath);
            writer.Write(this.ThumbnailStorageAccount);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A wrong version throws before any property is changed.
            if (reader.ReadOptimizedInt16() != (short)m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            this.Container = reader.ReadString();
            this.CreatedDate = reader.ReadDateTime();
            // Height and Width are read as Int32, which matches the int properties.
            this.Height = reader.ReadInt32();
            this.Name = reader.ReadString();
            this.Path = reader.ReadString();
            this.PhotoID = reader.ReadInt32();
            this.PhotoType = (WcpViewPhotoType)reader.ReadOptimizedInt32();
            this.StorageAccount = reader.ReadString();
            this.Width = reader.ReadInt32();
            this.ThumbnailContainer = reader.ReadString();
            this.ThumbnailPath = reader.ReadString();
            this.ThumbnailStorageAccount = reader.ReadString();

            // The reader is closed only for a standalone load; when a parent calls this, the
            // reader is left open for the data after this object.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Builds the XML in a StringBuilder and flushes and closes the writer before reading the
        /// result.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }
        /// <summary>
        /// The XML element order differs from the binary order, which is harmless because the XML
        /// loader matches elements by name.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("FENMEROWebViewPhoto");

            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("Height");
            myXmlTextWriter.WriteString(this.Height.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Width");
            myXmlTextWriter.WriteString(this.Width.ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Container");
            myXmlTextWriter.WriteString(this.Container);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CreatedDate");
            // ToBinary packs the ticks and the DateTimeKind into one 64-bit value, written as
            // invariant digits. The loader turns it back with DateTime.FromBinary.
            myXmlTextWriter.WriteString(this.CreatedDate.ToBinary().ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Path");
            myXmlTextWriter.WriteString(this.Path);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PhotoID");
            // Convert.ToInt32 on an int returns the same value, so PhotoID is written as plain
            // digits.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.PhotoID).ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PhotoType");
            // PhotoType is written as its underlying integer and cast back on load.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.PhotoType).ToString(ci));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StorageAccount");
            myXmlTextWriter.WriteString(this.StorageAccount);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ThumbnailContainer");
            myXmlTextWriter.WriteString(this.ThumbnailContainer);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ThumbnailPath");
            myXmlTextWriter.WriteString(this.ThumbnailPath);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ThumbnailStorageAccount");
            myXmlTextWriter.WriteString(this.ThumbnailStorageAccount);
            myXmlTextWriter.WriteEndElement();
            // The first WriteEndElement closes ThumbnailStorageAccount and the second closes the
            // FENMEROWebViewPhoto element.
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the text and loads from the root element whatever its name.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            //now we get the root.
            this.LoadSerialization(xd.DocumentElement);
        }
        /// <summary>
        /// Matches child elements by name in any order. Missing elements leave properties
        /// unchanged, unknown names are skipped, a repeated name keeps the last value, and a bad
        /// number throws with earlier properties already set.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            string innerText = string.Empty;
            foreach (XmlNode n in node.ChildNodes)
            {
                if (n.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // The element text is captured once, and every case below reads it from
                    // innerText.
                    innerText = n.InnerText;
                    switch (n.Name)
                    {
                        case "Height":
                            // int.Parse accepts only whole numbers, so a value such as "12.5"
                            // throws a FormatException here.
                            this.Height = int.Parse(innerText, ci);
                            break;
                        case "Name":
                            this.Name = innerText;
                            break;
                        case "PhotoID":
                            this.PhotoID = int.Parse(innerText, ci);
                            break;
                        case "Width":
                            this.Width = int.Parse(innerText, ci);
                            break;
                        case "Container":
                            this.Container = innerText;
                            break;
                        case "CreatedDate":
                            // Reverses the ToBinary encoding: the digits are parsed as a long and
                            // decoded into a DateTime.
                            this.CreatedDate = DateTime.FromBinary(long.Parse(innerText, ci));
                            break;
                        case "Path":
                            this.Path = innerText;
                            break;
                        case "PhotoType":
                            // The cast accepts any integer, even one with no named PhotoType
                            // member.
                            this.PhotoType = (WcpViewPhotoType)int.Parse(innerText, ci);
                            break;
                        case "StorageAccount":
                            this.StorageAccount = innerText;
                            break;
                        case "ThumbnailContainer":
                            this.ThumbnailContainer = innerText;
                            break;
                        case "ThumbnailPath":
                            this.ThumbnailPath = innerText;
                            break;
                        case "ThumbnailStorageAccount":
                            this.ThumbnailStorageAccount = innerText;
                            break;
                    }
                }
            }
        }
        #endregion

        #region Custom Helpers
        /// <summary>
        /// Copies all twelve properties, PhotoID included; ResetFieldsForCopy is what zeroes the ID
        /// on a copy.
        /// </summary>
        public FENMEROWebViewPhoto Clone()
        {
            FENMEROWebViewPhoto obj = new FENMEROWebViewPhoto
            {
                Container = this.Container
                ,
                CreatedDate = this.CreatedDate
                ,
                Height = this.Height
                ,
                Name = this.Name
                ,
                Path = this.Path
                ,
                PhotoID = this.PhotoID
                ,
                PhotoType = this.PhotoType
                ,
                StorageAccount = this.StorageAccount
                ,
                Width = this.Width
                ,
                ThumbnailContainer = this.ThumbnailContainer
                ,
                ThumbnailPath = this.ThumbnailPath
                ,
                ThumbnailStorageAccount = this.ThumbnailStorageAccount
            };
            return obj;
        }
        /// <summary>
        /// True only when Name has a non-whitespace character; null, empty or blank names give
        /// false whatever the other fields hold.
        /// </summary>
        public bool HasData()
        {
            return !string.IsNullOrWhiteSpace(this.Name);
        }
        /// <summary>
        /// Sets only PhotoID to 0. Openings whose PhotoID held the old value keep it.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            this.PhotoID = 0;
        }
        #endregion
        
        public int PhotoID { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Whole numbers here, unlike the decimal Width and Height on FENMEROWebViewOpening.
        /// </summary>
        public int Width { get; set; }
        public int Height { get; set; }
        public string Container { get; set; }
        public string Path { get; set; }
        public WcpViewPhotoType PhotoType { get; set; }
        public string StorageAccount { get; set; }
        public string ThumbnailStorageAccount { get; set; }
        public string ThumbnailContainer { get; set; }
        public string ThumbnailPath { get; set; }
        /// <summary>
        /// Keeps DateTime.MinValue until it is set or loaded; both forms round-trip it together
        /// with its Kind.
        /// </summary>
        public DateTime CreatedDate { get; set; }


    }
}
