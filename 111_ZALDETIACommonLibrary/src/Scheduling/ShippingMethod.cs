/*
 * Describes a shipping method and converts it to and from two formats: XML elements, and the
 * binary format of the WELLERIABinarySerialization base. GetSerialization(XmlWriter) writes each
 * field as a lowercase child of a shippingmethod element. The string overload wraps that call in a
 * writer over a StringBuilder, and ShippingMethodList nests each item under a shippingmethods
 * element. XML loading matches child elements by name, so their order does not matter there. The
 * binary writer and reader must handle the same fields in the same order, after a version number,
 * and the nullable ShippingAddressDefaultFOB is stored only when it has a value.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// ShippingMethod can be stored as XML or in binary form through WELLERIABinarySerialization.
    /// </summary>
    public class ShippingMethod : WELLERIABinarySerialization
    {
        /// <summary>
        /// GetBinarySerialization writes this version first and LoadBinarySerialization compares
        /// against it. Any other stored value makes loading throw, so data written with a different
        /// field layout is refused rather than misread.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Starts every string empty, every enum at its None or NONE member and every flag false,
        /// so a fresh instance has a value for each element the XML writer emits.
        /// </summary>
        public ShippingMethod()
            : base()
        {
            this.ShippingMethodID = Guid.Empty;
            this.Name = string.Empty;
            this.Notes = string.Empty;
            this.VisibleToConsumer = false;
            this.TruckingMethodType = ShippingInfoTypes.None;
            this.TrackingNumberType = ShippingInfoTypes.None;
            this.AlwaysVisible = false;
            this.UseCalender = false;
            this.NeedTrailer = false;
            this.DefaultFOB = FOB.NONE;
            // default(FOB?) is null, meaning no shipping-address FOB is set. GetSerialization then
            // skips its element, and the binary writer stores only a false flag.
            this.ShippingAddressDefaultFOB = default(FOB?);
            this.AccountingNote = string.Empty;
            this.FreightCode = string.Empty;
        }

        public Guid ShippingMethodID { get; set; }
        public string Name { get; set; }
        public string Notes { get; set; }
        public bool VisibleToConsumer { get; set; }
        public ShippingInfoTypes TruckingMethodType { get; set; }
        public ShippingInfoTypes TrackingNumberType { get; set; }
        public bool AlwaysVisible { get; set; }
        public bool UseCalender { get; set; }
        public bool NeedTrailer { get; set; }
        public FOB DefaultFOB { get; set; }
        public FOB? ShippingAddressDefaultFOB { get; set; }
        public string AccountingNote { get; set; }
        public string FreightCode { get; set; }

        /// <summary>
        /// Writes this instance as one shippingmethod element onto a writer the caller owns and
        /// must flush and close, which lets a list write many instances into one document. The id
        /// uses Guid's default hyphenated text and booleans use bool.ToString ("True"/"False"),
        /// forms that LoadSerialization parses back.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("shippingmethod");

            myXmlTextWriter.WriteStartElement("id", null);
            myXmlTextWriter.WriteString(this.ShippingMethodID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("name", null);
            myXmlTextWriter.WriteString(this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("notes", null);
            myXmlTextWriter.WriteString(this.Notes);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("visibletoconsumer", null);
            myXmlTextWriter.WriteString(this.VisibleToConsumer.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("trackingnumbertype", null);
            // Enums are written as integers; a TrackingNumberType whose value is 3 becomes "3",
            // and LoadSerialization casts the parsed integer back to the enum.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.TrackingNumberType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("truckingmethodtype", null);
            myXmlTextWriter.WriteString(Convert.ToInt32(this.TruckingMethodType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("alwaysvisible", null);
            myXmlTextWriter.WriteString(this.AlwaysVisible.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("usecalender", null);
            myXmlTextWriter.WriteString(this.UseCalender.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("needtrailer", null);
            myXmlTextWriter.WriteString(this.NeedTrailer.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("defaultfob", null);
            myXmlTextWriter.WriteString(((int)(this.DefaultFOB)).ToString());
            myXmlTextWriter.WriteEndElement();

            // The element is left out when there is no value. LoadSerialization resets the
            // property to null before reading, so a missing element reads back as no value.
            if (this.ShippingAddressDefaultFOB != null)
            {
                myXmlTextWriter.WriteStartElement("shippingaddressdefaultfob", null);
                myXmlTextWriter.WriteString(((int)(this.ShippingAddressDefaultFOB)).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("accountingnote", null);
            myXmlTextWriter.WriteString(AccountingNote.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("freightcode", null);
            myXmlTextWriter.WriteString(FreightCode.ToString());
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Builds a standalone XML string for this one instance by passing a new writer over a
        /// StringBuilder through the writer overload. Flushing and closing before ToString makes
        /// sure all buffered output has reached the builder.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbTaskXml = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sbTaskXml, XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sbTaskXml.ToString();
        }

        /// <summary>
        /// Sets the members of the class Instance using the xml specified.
        /// </summary>
        public void LoadSerialization(string serializedData)
        {
            // Parses the whole string and passes on its root element. Malformed XML makes LoadXml
            // throw before any field is changed.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serializedData);
            this.LoadSerialization(xmlDoc.DocumentElement as XmlNode);
        }


        /// <summary>
        /// Sets the members of the class Instance using the xml specified.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            // Clears the optional FOB first, so that reloading a reused instance from XML without
            // shippingaddressdefaultfob leaves it null instead of keeping an old value. Every
            // other field keeps its current value when its element is absent.
            this.ShippingAddressDefaultFOB = default(FOB?);
            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                // Only element children are read; other node kinds are skipped, and unknown
                // element names fall through the switch without effect.
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    string value = childNode.InnerText;
                    switch (childNode.Name)
                    {
                        case "id":
                            // new Guid, bool.Parse and int.Parse throw on text in the wrong
                            // format, so one bad element stops the load partway, with the fields
                            // read before it already assigned.
                            this.ShippingMethodID = new Guid(value);
                            break;
                        case "name":
                            this.Name = value;
                            break;
                        case "notes":
                            this.Notes = value;
                            break;
                        case "visibletoconsumer":
                            this.VisibleToConsumer = bool.Parse(value);
                            break;
                        case "trackingnumbertype":
                            // The cast does not check that the integer is a defined member of the
                            // enum, so any integer is accepted.
                            this.TrackingNumberType = (ShippingInfoTypes)int.Parse(value);
                            break;
                        case "truckingmethodtype":
                            this.TruckingMethodType = (ShippingInfoTypes)int.Parse(value);
                            break;
                        case "alwaysvisible":
                            this.AlwaysVisible = bool.Parse(value);
                            break;
                        case "usecalender":
                            this.UseCalender = bool.Parse(value);
                            break;
                        case "needtrailer":
                            this.NeedTrailer = bool.Parse(value);
                            break;
                        case "defaultfob":
                            this.DefaultFOB = (FOB)Convert.ToInt32(value);
                            break;
                        case "shippingaddressdefaultfob":
                            this.ShippingAddressDefaultFOB = ((FOB)Convert.ToInt32(value));
                            break;
                        case "accountingnote":
                            this.AccountingNote = value;
                            break;
                        case "freightcode":
                            this.FreightCode = value;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns Name, so a shipping method shown as text appears as its name.
        /// </summary>
        public override string ToString()
        {
            return this.Name;
        }

        #region Binary Serialization
        
        /// <summary>
        /// Writes the version first, then each field in a fixed order that LoadBinarySerialization
        /// reads back exactly. Adding, removing or reordering a field needs the same change there
        /// and a new m_iBinarySerializeVersion. The id is stored as a string, and enums are stored
        /// as integers with WriteOptimized.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //if any changes are made to this method, you must increment the serialize version

            //Serialize the version
            writer.WriteOptimized( m_iBinarySerializeVersion );

            //If any changes are made in the method, you must increment the constant

            //Make sure that it gets Deserialized in the same order.

            //Binary serialize the data
            writer.Write(ShippingMethodID.ToString());
            writer.Write( this.Name );
            writer.Write(this.Notes);
            writer.Write(this.VisibleToConsumer);
            writer.WriteOptimized(Convert.ToInt32(this.TruckingMethodType));
            writer.WriteOptimized(Convert.ToInt32(this.TrackingNumberType));
            writer.Write(this.AlwaysVisible);
            writer.Write(this.UseCalender);
            writer.Write(this.NeedTrailer);
            writer.WriteOptimized(Convert.ToInt32(this.DefaultFOB));
            // The nullable value is stored as a presence flag, followed by the integer only when
            // present. For example, null writes just false, while a value of 2 writes true and
            // then 2.
            writer.Write(this.ShippingAddressDefaultFOB != null);
            if(this.ShippingAddressDefaultFOB != null)
                writer.WriteOptimized(Convert.ToInt32(this.ShippingAddressDefaultFOB));
            writer.Write(this.AccountingNote);
            writer.Write(this.FreightCode);

            // CalledFromParent is handed to SerializationWriter.ReturnData, which produces the
            // returned bytes.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version mismatch throws before anything is assigned, so the instance keeps its
            // previous values.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception( SerializationReader.GetVersionMismatchMessage() );

            //Make sure to get these in the same order that you serialized them.
            this.ShippingMethodID = new Guid(reader.ReadString());
            this.Name = reader.ReadString();
            this.Notes = reader.ReadString();
            this.VisibleToConsumer = reader.ReadBoolean();
            this.TruckingMethodType = (ShippingInfoTypes)Convert.ToInt32(reader.ReadOptimizedInt32());
            this.TrackingNumberType = (ShippingInfoTypes)Convert.ToInt32(reader.ReadOptimizedInt32());
            this.AlwaysVisible = reader.ReadBoolean();
            this.UseCalender = reader.ReadBoolean();
            this.NeedTrailer = reader.ReadBoolean();
            this.DefaultFOB = (FOB)Convert.ToInt32(reader.ReadOptimizedInt32());
            // Mirrors the writer's presence flag: true is followed by the integer, and false sets
            // the property back to null.
            if(reader.ReadBoolean())
                this.ShippingAddressDefaultFOB = ((FOB)Convert.ToInt32(reader.ReadOptimizedInt32()));
            else
                this.ShippingAddressDefaultFOB = default(FOB?);
            this.AccountingNote = reader.ReadString();
            this.FreightCode = reader.ReadString();

            // A standalone load closes the reader here. When called from a parent, the reader is
            // left open for the caller that passed it in.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// Collection of shipping methods that gives the binary base class its list version and child
    /// type, and round-trips to XML under a shippingmethods root.
    /// </summary>
    public class ShippingMethodList : WELLERIABinarySerializationList<ShippingMethod>
    {
        #region binary serialization methods and helpers

        /// <summary>
        /// Hides the base indexer so callers get a ShippingMethod directly; the getter casts
        /// whatever the base returns.
        /// </summary>
        public new ShippingMethod this[int indexin]
        {
            get { return (ShippingMethod)base[indexin]; }
            set { base[indexin] = value; }
        }

        //if any changes are made to this method, you must increment the serialize version
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// This list-level version is separate from ShippingMethod's own constant. A change to the
        /// item layout bumps the item's constant, and a change to the list layout bumps this one.
        /// </summary>
        protected override short BinarySerializeVersion => m_iBinarySerializeVersion;

        //If any changes are made in the method, you must increment the constant
        protected override Type ChildObjectType => typeof(ShippingMethod);
        #endregion

        #region Xml serialization methods and helpers
        /// <summary>
        /// Writes a shippingmethods element holding one shippingmethod element per item, in index
        /// order; an empty list gives an empty shippingmethods element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbTaskXml = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sbTaskXml, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("shippingmethods");
            for (int i = 0; i < this.Count; i++)
            {
                this[i].GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sbTaskXml.ToString();
        }

        /// <summary>
        /// Sets the members of the class Instance using the xml specified.
        /// </summary>
        public void LoadSerialization(string serializedData)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serializedData);
            this.LoadSerialization(xmlDoc.DocumentElement as XmlNode);
        }

        /// <summary>
        /// Sets the members of the class Instance using the xml specified.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            // Each child node of the root becomes a new item appended after the existing ones. The
            // list is not cleared first, so loading the same XML twice doubles its contents.
            for (int i = 0; i < rootNode.ChildNodes.Count; i++)
            {
                XmlNode childNode = rootNode.ChildNodes[i];
                ShippingMethod ship = new ShippingMethod();
                ship.LoadSerialization(childNode);
                this.Add(ship);
            }
        }
        #endregion
    }
}
