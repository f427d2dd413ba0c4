/*
 * Holds one set of name, postal and contact strings and moves it between three forms: a
 * field-by-field copy, an XML fragment and a versioned binary stream. Every string starts as
 * String.Empty, and that all-empty state is also what the XML writer compares against. So only
 * fields that differ from it are written, and a missing element on load leaves the property
 * unchanged. The binary pair writes a version number and then all thirteen strings in a fixed
 * order, which the reader follows exactly. Derived classes extend each form by calling into these
 * members and then adding their own fields.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// This class holds address information of an order.  
    /// This class cares no detail about Billing or Shipping.
    /// </summary>
    public class AddressInfo : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version number written at the head of this class's binary form. LoadBinarySerialization
        /// rejects any stream whose leading number differs, so data written under one value cannot
        /// be read back once the value changes.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        #region Attributes
        /// <summary>
        /// Each backing field starts as String.Empty rather than null. As a result a new instance
        /// reports HasAddressInfo as false and writes no field elements to XML.
        /// </summary>
        private string m_sName = System.String.Empty;
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        private string m_sAddress1 = System.String.Empty;
        /// <summary>
        /// The Address1 property holds the first line of the contact address.
        /// </summary>
        public string Address1
        {
            get { return m_sAddress1; }
            set { m_sAddress1 = value; }
        }
        private string m_sAddress2 = System.String.Empty;
        public string Address2
        {
            get { return m_sAddress2; }
            set { m_sAddress2 = value; }
        }
        private string m_sAddress3 = System.String.Empty;
        public string Address3
        {
            get { return m_sAddress3; }
            set { m_sAddress3 = value; }
        }
        private string m_sCity = System.String.Empty;
        /// <summary>
        /// The City property  contains the contact address' city.
        /// </summary>
        public string City
        {
            get { return m_sCity; }
            set { m_sCity = value; }
        }
        private string m_sCounty = System.String.Empty;
        public string County
        {
            get { return m_sCounty; }
            set { m_sCounty = value; }
        }
        private string m_sState = System.String.Empty;
        /// <summary>
        /// The State property  contains the contact address' state.
        /// </summary>
        public string State
        {
            get { return m_sState; }
            set { m_sState = value; }
        }

        private string m_sCountry = System.String.Empty;
        public string Country
        {
            get { return m_sCountry; }
            set { m_sCountry = value; }
        }

        private string m_sPostalCode = System.String.Empty;
        /// <summary>
        /// The PostalCode property holds the contact address' postal code.
        /// </summary>
        public string PostalCode
        {
            get { return m_sPostalCode; }
            set { m_sPostalCode = value; }
        }

        private string m_sPhone = System.String.Empty;
        /// <summary>
        /// The Phone property contains the contact's phone number.
        /// </summary>
        public string Phone
        {
            get { return m_sPhone; }
            set { m_sPhone = value; }
        }
        private string m_sMobilePhone = System.String.Empty;
        public string MobilePhone
        {
            get { return m_sMobilePhone; }
            set { m_sMobilePhone = value; }
        }
        private string m_sEmail = System.String.Empty;
        /// <summary>
        /// The Email property contains the contact's email address.
        /// </summary>
        public string Email
        {
            get { return m_sEmail; }
            set { m_sEmail = value; }
        }
        private string m_sFax = System.String.Empty;
        /// <summary>
        /// The Fax property contains the contact's fax number.
        /// </summary>
        public string Fax
        {
            get { return m_sFax; }
            set { m_sFax = value; }
        }
        #endregion
        #region Methods
        /// <summary>
        /// This method Clone creates an AddressInfo that has the same values as this AddressInfo.
        /// </summary>
        /// <returns>A copy of the AddressInfo.</returns>
        public virtual AddressInfo Clone()
        {
            // A fresh AddressInfo is filled by CopyTo. Strings are immutable, so sharing the
            // references gives a copy whose later changes do not affect this instance.
            AddressInfo addressInfo = new AddressInfo();
            return CopyTo(addressInfo);
        }
        /// <summary>
        /// The CopyTo method copies the AddressInfo to a targetAddressInfo.
        /// </summary>
        /// <param name="targetAddressInfo">The AddressInfo to get copied to.</param>
        /// <returns>The copy of the AddressInfo.</returns>
        protected virtual AddressInfo CopyTo(AddressInfo targetAddressInfo)
        {

            // All thirteen fields are assigned onto the caller's target, which may be a derived
            // instance. Returning that same target lets derived Clone methods cast the result back
            // to their own type before adding their extra fields.
            targetAddressInfo.Name = this.Name;
            targetAddressInfo.Address1 = this.Address1;
            targetAddressInfo.Address2 = this.Address2;
            targetAddressInfo.Address3 = this.Address3;
            targetAddressInfo.City = this.City;
            targetAddressInfo.County = this.County;
            targetAddressInfo.State = this.State;
            targetAddressInfo.PostalCode = this.PostalCode;
            targetAddressInfo.Country = this.Country;
            targetAddressInfo.Phone = this.Phone;
            targetAddressInfo.MobilePhone = this.MobilePhone;
            targetAddressInfo.Email = this.Email;
            targetAddressInfo.Fax = this.Fax;
            return targetAddressInfo;

        }
        /// <summary>
        /// This property HasAddressInfo returns true when any attribute of the AddressInfo is not empty.
        /// </summary>
        /// <returns>True if any AddressInfo attribute is not empty. False if all attributes are null or empty Strings.</returns>
        public bool HasAddressInfo
        {
            get
            {
                // Null and empty both count as absent, but a field holding only spaces counts as
                // present and makes this true. The first non-empty field ends the check; for
                // example, an instance with only Email set to "x" returns true at the Email test.
                if (!string.IsNullOrEmpty(this.Name)) return true;
                if (!string.IsNullOrEmpty(this.Address1)) return true;
                if (!string.IsNullOrEmpty(this.Address2)) return true;
                if (!string.IsNullOrEmpty(this.Address3)) return true;
                if (!string.IsNullOrEmpty(this.City)) return true;
                if (!string.IsNullOrEmpty(this.County)) return true;
                if (!string.IsNullOrEmpty(this.State)) return true;
                if (!string.IsNullOrEmpty(this.Country)) return true;
                if (!string.IsNullOrEmpty(this.PostalCode)) return true;
                if (!string.IsNullOrEmpty(this.Phone)) return true;
                if (!string.IsNullOrEmpty(this.MobilePhone)) return true;
                if (!string.IsNullOrEmpty(this.Email)) return true;
                if (!string.IsNullOrEmpty(this.Fax)) return true;
                return false;
            }
        }
        #endregion
        #region Serialization
        /// <summary>
        /// Builds the XML in a StringBuilder. With IncludeRootNode false the field elements are
        /// written with no enclosing element, giving a fragment for a caller to embed. With true
        /// they are wrapped in an AddressInfo element, which LoadSerialization(String) can parse as
        /// a document.
        /// </summary>
        public virtual string GetSerialization(bool IncludeRootNode)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder("");
            System.Xml.XmlWriterSettings xs = XmlSettingHelper.GetSettings();
            System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, xs);
            if (IncludeRootNode == true)
            {
                writer.WriteStartElement("AddressInfo");
            }
            // A fresh instance supplies the default for every field, and an element is written
            // only when the current value differs. A new AddressInfo therefore writes nothing but
            // the optional root, and one with only City set to "C" gives just <City>C</City>
            // inside it.
            AddressInfo def = new AddressInfo();
            if (def.Name != Name)
            {
                writer.WriteStartElement("Name");
                writer.WriteString(Name);
                writer.WriteEndElement();
            }
            if (def.Address1 != Address1)
            {
                writer.WriteStartElement("Address1");
                writer.WriteString(Address1);
                writer.WriteEndElement();
            }
            if (def.Address2 != Address2)
            {
                writer.WriteStartElement("Address2");
                writer.WriteString(Address2);
                writer.WriteEndElement();
            }
            if (def.Address3 != Address3)
            {
                writer.WriteStartElement("Address3");
                writer.WriteString(Address3);
                writer.WriteEndElement();
            }
            if (def.City != City)
            {
                writer.WriteStartElement("City");
                writer.WriteString(City);
                writer.WriteEndElement();
            }
            if (def.County != County)
            {
                writer.WriteStartElement("County");
                writer.WriteString(County);
                writer.WriteEndElement();
            }
            if (def.State != State)
            {
                writer.WriteStartElement("State");
                writer.WriteString(State);
                writer.WriteEndElement();
            }
            if (def.Country != Country)
            {
                writer.WriteStartElement("Country");
                writer.WriteString(Country);
                writer.WriteEndElement();
            }
            if (def.PostalCode != PostalCode)
            {
                writer.WriteStartElement("PostalCode");
                writer.WriteString(PostalCode);
                writer.WriteEndElement();
            }
            if (def.Phone != Phone)
            {
                writer.WriteStartElement("Phone");
                writer.WriteString(Phone);
                writer.WriteEndElement();
            }
            // Fax is written before MobilePhone and Email here. The loader finds elements by name,
            // so their order carries no meaning on reload.
            if (def.Fax != Fax)
            {
                writer.WriteStartElement("Fax");
                writer.WriteString(Fax);
                writer.WriteEndElement();
            }
            if (def.MobilePhone != MobilePhone)
            {
                writer.WriteStartElement("MobilePhone");
                writer.WriteString(MobilePhone);
                writer.WriteEndElement();
            }

            if (def.Email != Email)
            {
                writer.WriteStartElement("Email");
                writer.WriteString(Email);
                writer.WriteEndElement();
            }



            if (IncludeRootNode == true)
            {
                writer.WriteEndElement();
            }
            // Flushing and closing the writer before reading the StringBuilder puts all pending
            // output, including the closing root tag, into the returned text.
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }
        public virtual string GetSerialization()
        {
            // The parameterless form returns the bare fragment without the AddressInfo wrapper.
            // QuoteShippingInfo depends on this to place address fields directly inside its own
            // element.
            return GetSerialization(false);

        }

        public virtual void LoadSerialization(String Serialization)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();

            // LoadXml throws on text that is not a well-formed document, including a bare fragment
            // with more than one top-level element. The root element's name is not checked; only
            // its children are read.
            doc.LoadXml(Serialization);
            LoadSerialization(doc.DocumentElement);

        }

        public virtual void LoadSerialization(System.Xml.XmlNode Node)
        {
            System.Xml.XmlNode n = null;
            System.IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

            // The culture comes from an optional CultureInfo attribute on the node and falls back
            // to the invariant culture. The CultureInfo constructor throws when the attribute
            // names no known culture.
            if (Node.Attributes != null)
            {
                n = Node.Attributes.GetNamedItem("CultureInfo");
                if (n != null)
                    culture = new System.Globalization.CultureInfo(n.Value, true);
            }


            // Each field is looked up as a direct child element by name. A missing element keeps
            // the property's current value instead of resetting it, so loading into a reused
            // instance keeps any values the XML omits. An empty element gives String.Empty through
            // InnerText.
            n = Node.SelectSingleNode("Name");
            if (n != null)
            {
                Name = n.InnerText;
            }
            n = Node.SelectSingleNode("Address1");
            if (n != null)
            {
                Address1 = n.InnerText;
            }

            n = Node.SelectSingleNode("Address2");
            if (n != null)
            {
                Address2 = n.InnerText;
            }
            n = Node.SelectSingleNode("Address3");
            if (n != null)
            {
                Address3 = n.InnerText;
            }
            n = Node.SelectSingleNode("City");
            if (n != null)
            {
                City = n.InnerText;
            }
            n = Node.SelectSingleNode("County");
            if (n != null)
            {
                County = n.InnerText;
            }
            n = Node.SelectSingleNode("State");
            if (n != null)
            {
                State = n.InnerText;
            }
            n = Node.SelectSingleNode("Country");
            if (n != null)
            {
                Country = n.InnerText;
            }
            n = Node.SelectSingleNode("PostalCode");
            if (n != null)
            {
                PostalCode = n.InnerText;
            }
            n = Node.SelectSingleNode("Phone");
            if (n != null)
            {
                Phone = n.InnerText;
            }
            n = Node.SelectSingleNode("Fax");
            if (n != null)
            {
                Fax = n.InnerText;
            }
            n = Node.SelectSingleNode("MobilePhone");
            if (n != null)
            {
                MobilePhone = n.InnerText;
            }
            n = Node.SelectSingleNode("Email");
            if (n != null)
            {
                Email = n.InnerText;
            }
        }
        #endregion

        #region Binary Serialization

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The version is read first because the writer put it first. Any other value stops the
            // load with an exception before any property is changed.
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new System.Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }


            // Fields are read in exactly the order GetBinarySerialization writes them, with
            // Country before PostalCode and Fax before MobilePhone. Reordering one side without
            // the other shifts every later value into the wrong property.
            Name = reader.ReadString(); //	1	Name	string	
            Address1 = reader.ReadString(); //	1	Address1	string	
            Address2 = reader.ReadString(); //	1	Address2	string	
            Address3 = reader.ReadString(); //	1	Address3	string	
            City = reader.ReadString(); //	1	City	string	
            County = reader.ReadString(); //	1	County	string	
            State = reader.ReadString(); //	1	State	string	
            Country = reader.ReadString(); //	1	Country	string	
            PostalCode = reader.ReadString(); //	1	PostalCode	string	
            Phone = reader.ReadString(); //	1	Phone	string	
            Fax = reader.ReadString(); //	1	Fax	string	
            MobilePhone = reader.ReadString(); //	1	MobilePhone	string	
            Email = reader.ReadString(); //	1	Email	string
            // Derived classes call this with CalledFromParent true while they still have fields to
            // read, so the reader is closed only by the outermost call.
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }

        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The version goes out first so LoadBinarySerialization can check it before reading
            // any field.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(Name);                       //	1	Name	string	
            writer.Write(Address1);                   //	1	Address1	string	
            writer.Write(Address2);                   //	1	Address2	string	
            writer.Write(Address3);                   //	1	Address3	string	
            writer.Write(City);                       //	1	City	string	
            writer.Write(County);                     //	1	County	string	
            writer.Write(State);                      //	1	State	string	
            writer.Write(Country);                    //	1	Country	string	
            writer.Write(PostalCode);                 //	1	PostalCode	string	
            writer.Write(Phone);                      //	1	Phone	string	
            writer.Write(Fax);                        //	1	Fax	string	
            writer.Write(MobilePhone);                //	1	MobilePhone	string	
            writer.Write(Email);                      //	1	Email	string	            
            // CalledFromParent is passed on so a nested call from a derived class can be told
            // apart from the outermost call. The derived classes shown discard the array this
            // returns when they call it.
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        #endregion Binary Serialization
    }
}
