/*
 * Holds ship-to address records for a client and turns lists of them into an XML string and back.
 * GetSerialization walks an ArrayList of ClientShipData and writes one clientship element per
 * record inside UserManagement/clientshiping. Most address fields are stored in a Value attribute,
 * while the later fields are stored as element text. Contact lists are handed to ClientContactList
 * and embedded as raw XML. LoadSerialization parses that shape back into new ClientShipData
 * objects, one per child of the root's first child. Neither method reads the calling instance's
 * own fields, so any instance can run them. ClientShipCalenderData is a separate per-weekday
 * holder that the serialization code here does not touch.
 */
using System;
using System.Xml;
using System.Globalization;
using System.Collections;
using System.Text;
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// Holds a ship flag and a load-day number for each of the seven weekdays. The constructor
    /// starts every flag at false and every load day at -1.
    /// </summary>
    public class ClientShipCalenderData
    {
        private bool m_ShipMonday;
        private bool m_ShipTuesday;
        private bool m_ShipWenesday;
        private bool m_ShipThursday;
        private bool m_ShipFriday;
        private bool m_ShipSaturday;
        private bool m_ShipSunday;

        private int m_ShipMondayLoadDay;
        private int m_ShipTuesdayLoadDay;
        private int m_ShipWenesdayLoadDay;
        private int m_ShipThursdayLoadDay;
        private int m_ShipFridayLoadDay;
        private int m_ShipSaturdayLoadDay;
        private int m_ShipSundayLoadDay;

        public ClientShipCalenderData()
        {
            m_ShipMonday = false;
            m_ShipTuesday = false;
            m_ShipWenesday = false;
            m_ShipThursday = false;
            m_ShipFriday = false;
            m_ShipSaturday = false;
            m_ShipSunday = false;

            m_ShipMondayLoadDay = -1;
            m_ShipTuesdayLoadDay = -1;
            m_ShipWenesdayLoadDay = -1;
            m_ShipThursdayLoadDay = -1;
            m_ShipFridayLoadDay = -1;
            m_ShipSaturdayLoadDay = -1;
            m_ShipSundayLoadDay = -1;
        }

        public bool ShipMonday
        {
            get { return m_ShipMonday; }
            set { m_ShipMonday = value; }
        }
        public bool ShipTuesday
        {
            get { return m_ShipTuesday; }
            set { m_ShipTuesday = value; }
        }
        public bool ShipWenesday
        {
            get { return m_ShipWenesday; }
            set { m_ShipWenesday = value; }
        }
        public bool ShipThursday
        {
            get { return m_ShipThursday; }
            set { m_ShipThursday = value; }
        }
        public bool ShipFriday
        {
            get { return m_ShipFriday; }
            set { m_ShipFriday = value; }
        }
        public bool ShipSaturday
        {
            get { return m_ShipSaturday; }
            set { m_ShipSaturday = value; }
        }
        public bool ShipSunday
        {
            get { return m_ShipSunday; }
            set { m_ShipSunday = value; }
        }

        public int ShipMondayLoadDay
        {
            get { return m_ShipMondayLoadDay; }
            set { m_ShipMondayLoadDay = value; }
        }
        public int ShipTuesdayLoadDay
        {
            get { return m_ShipTuesdayLoadDay; }
            set { m_ShipTuesdayLoadDay = value; }
        }
        public int ShipWenesdayLoadDay
        {
            get { return m_ShipWenesdayLoadDay; }
            set { m_ShipWenesdayLoadDay = value; }
        }
        public int ShipThursdayLoadDay
        {
            get { return m_ShipThursdayLoadDay; }
            set { m_ShipThursdayLoadDay = value; }
        }
        public int ShipFridayLoadDay
        {
            get { return m_ShipFridayLoadDay; }
            set { m_ShipFridayLoadDay = value; }
        }
        public int ShipSaturdayLoadDay
        {
            get { return m_ShipSaturdayLoadDay; }
            set { m_ShipSaturdayLoadDay = value; }
        }
        public int ShipSundayLoadDay
        {
            get { return m_ShipSundayLoadDay; }
            set { m_ShipSundayLoadDay = value; }
        }
    }

    public class ClientShipData
    {

        /// <summary>
        /// Written as the Version attribute of the UserManagement root element; LoadSerialization
        /// never reads or checks it.
        /// </summary>
        private const int SerializationVersion = 2;

        private System.Guid m_ID;
        private System.Guid m_ClientID;
        private string m_IntegrationID;
        private string m_Name;
        private string m_Address1;
        private string m_Address2;
        private string m_Address3;
        private string m_City;
        private string m_State;
        private string m_Zip;
        private string m_Phone;
        private string m_MobilePhone;
        private string m_Fax;
        private double m_dTax1;
        private double m_dTax2;
        private string m_ExtraData;
        private string m_Comment;
        private string m_ShipZone;
        private int m_ShipLeadTime;
        private string m_DropNumber;
        private string m_RouteCode;
        private System.Guid m_ShippingBranchID;
        private System.Guid m_ShippingMethodID;
        private float m_fPriceAdjustmentFactor;
        private int m_iClientTaxCodeID;
        private string m_sCounty;
        private string m_sCountry;

        /// <summary>
        /// Created empty by the constructor; both serialization methods call into it without a null
        /// check, so setting ClientContacts to null breaks them.
        /// </summary>
        private ClientContactList m_alClientContacts;
        /// <summary>
        /// Both serialization methods index slots 0 to 3 directly as ExtraField1 to ExtraField4, so
        /// a replacement list set through ExtraFields needs at least four entries or they throw
        /// ArgumentOutOfRangeException.
        /// </summary>
        private List<string> m_alExtraFields;

        /// <summary>
        /// Most string fields start as empty strings because GetSerialization calls ToString and
        /// Length on them, which would throw on null. DropNumber and RouteCode are left null, and
        /// they are not serialized. Tax1 and Tax2 start at -1, while the tax code and price factor
        /// start at 0.
        /// </summary>
        public ClientShipData()
        {
            m_ID = System.Guid.Empty;
            m_ClientID = System.Guid.Empty;
            m_ShippingBranchID = System.Guid.Empty;
            m_Name = "";
            m_IntegrationID = "";
            m_Name = "";
            m_Address1 = "";
            m_Address2 = "";
            m_Address3 = "";
            m_City = "";
            m_State = "";
            m_Zip = "";
            m_Phone = "";
            m_MobilePhone = string.Empty;
            m_Fax = "";
            m_dTax1 = -1;
            m_dTax2 = -1;
            m_ExtraData = "";
            m_Comment = "";
            m_ShipZone = "";
            m_sCounty = "";
            m_sCountry = string.Empty;
            m_ShipLeadTime = 0;
            m_ShippingMethodID = System.Guid.Empty;
            m_iClientTaxCodeID = 0;
            m_fPriceAdjustmentFactor = 0;
            TwoStep = false;
            Email     = string.Empty;

            m_alClientContacts = new ClientContactList();

            m_alExtraFields = new List<string>();
            // Five null slots mean an unset extra field is null; GetSerialization skips null or
            // empty slots, so they stay null after a round trip.
            for (int ct = 0; ct < 5; ct++)
                m_alExtraFields.Add(null);
        }

        public string County
        {
            get
            {
                return m_sCounty;
            }
            set
            {
                m_sCounty = value;
            }
        }

        public string Name
        {
            get
            {
                return m_Name;
            }
            set
            {
                m_Name = value;
            }
        }
        public string Address1
        {
            get
            {
                return m_Address1;
            }
            set
            {
                m_Address1 = value;
            }
        }
        public string Address2
        {
            get
            {
                return m_Address2;
            }
            set
            {
                m_Address2 = value;
            }
        }
        public string Address3
        {
            get
            {
                return m_Address3;
            }
            set
            {
                m_Address3 = value;
            }
        }
        public string City
        {
            get
            {
                return m_City;
            }
            set
            {
                m_City = value;
            }
        }
        public string State
        {
            get
            {
                return m_State;
            }
            set
            {
                m_State = value;
            }
        }
        public string Zip
        {
            get
            {
                return m_Zip;
            }
            set
            {
                m_Zip = value;
            }
        }
        public string Country
        {
            get
            {
                return m_sCountry;
            }
            set
            {
                m_sCountry = value;
            }
        }
        public string Phone
        {
            get
            {
                return m_Phone;
            }
            set
            {
                m_Phone = value;
            }
        }
        public string MobilePhone
        {
            get
            {
                return m_MobilePhone;
            }
            set
            {
                m_MobilePhone = value;
            }
        }
        public string Fax
        {
            get
            {
                return m_Fax;
            }
            set
            {
                m_Fax = value;
            }
        }
        public string ExtraData
        {
            get
            {
                return m_ExtraData;
            }
            set
            {
                m_ExtraData = value;
            }
        }

        public System.Guid ClientID
        {
            get
            {
                return m_ClientID;
            }
            set
            {
                m_ClientID = value;
            }
        }

        public string IntegrationID
        {
            get
            {
                return m_IntegrationID;
            }
            set
            {
                m_IntegrationID = value;
            }
        }

        public double Tax1
        {
            get
            {
                return m_dTax1;
            }
            set
            {
                m_dTax1 = value;
            }
        }

        public double Tax2
        {
            get
            {
                return m_dTax2;
            }
            set
            {
                m_dTax2 = value;
            }
        }

        public System.Guid ID
        {
            get
            {
                return m_ID;
            }
            set
            {
                m_ID = value;
            }
        }

        public string Comment
        {
            get
            {
                return m_Comment;
            }
            set
            {
                m_Comment = value;
            }
        }

        public string ShipZone
        {
            get
            {
                return m_ShipZone;
            }
            set
            {
                m_ShipZone = value;
            }
        }

        public int ShipLeadTime
        {
            get
            {
                return m_ShipLeadTime;
            }
            set
            {
                m_ShipLeadTime = value;
            }
        }
        public string DropNumber
        {
            get
            {
                return m_DropNumber;
            }
            set
            {
                m_DropNumber = value;
            }
        }
        public string RouteCode
        {
            get
            {
                return m_RouteCode;
            }
            set
            {
                m_RouteCode = value;
            }
        }

        public System.Guid ShippingBranchID
        {
            get
            {
                return m_ShippingBranchID;
            }
            set
            {
                m_ShippingBranchID = value;
            }
        }

        public System.Guid ShippingMethodID
        {
            get
            {
                return m_ShippingMethodID;
            }
            set
            {
                m_ShippingMethodID = value;
            }
        }

        public int ClientTaxCodeID
        {
            get
            {
                return m_iClientTaxCodeID;
            }
            set
            {
                m_iClientTaxCodeID = value;
            }
        }

        public float PriceAdjustmentFactor
        {
            get
            {
                return m_fPriceAdjustmentFactor;
            }
            set
            {
                m_fPriceAdjustmentFactor = value;
            }
        }

        public ClientContactList ClientContacts
        {
            get
            {
                return m_alClientContacts;
            }
            set
            {
                m_alClientContacts = value;
            }
        }

        /// <summary>
        /// Serialized only when true, so a record loaded without a TwoStep element keeps the
        /// default false.
        /// </summary>
        public bool TwoStep { get; set; }

        /// <summary>
        /// Written only when not null or empty; on load an absent element leaves the empty string
        /// set by the constructor.
        /// </summary>
        public string Email { get; set; }
        
        /// <summary>
        /// Gets or sets extra fields
        /// </summary>
        public List<string> ExtraFields
        {
            get
            {
                return m_alExtraFields;
            }
            set
            {
                m_alExtraFields = value;
            }
        }


        /// <summary>
        /// this function will return the given ship-to records serialized as a string
        /// </summary>
        public string GetSerialization(ArrayList sqlResult)
        {
            StringBuilder sb = new StringBuilder();
            
            // The output is indented and has no XML declaration, so the returned string starts
            // directly with the UserManagement element.
            System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            System.Xml.XmlWriter xtw = System.Xml.XmlWriter.Create(sb,settings);

            //Initialize the main tag
            xtw.WriteStartElement("UserManagement");
            xtw.WriteAttributeString("Version", SerializationVersion.ToString());

            // Used for the tax values and the price adjustment factor so their decimal text does
            // not depend on the thread culture.
            IFormatProvider culture = CultureInfo.InvariantCulture;

            xtw.WriteStartElement("clientshiping", null);

            foreach (ClientShipData client in sqlResult)
            {
                xtw.WriteStartElement("clientship", null);

                //<id>
                xtw.WriteStartElement("id", null);
                // Guid.ToString gives the hyphenated form, which the Guid string constructor in
                // LoadSerialization accepts.
                xtw.WriteAttributeString("Value", client.ID.ToString());
                xtw.WriteEndElement();

                //<clientid>1</clientid>
                xtw.WriteStartElement("clientid", null);
                xtw.WriteAttributeString("Value", client.ClientID.ToString());
                xtw.WriteEndElement();

                //<name>name1</name>
                xtw.WriteStartElement("name", null);
                // Name, IntegrationID, the address lines, City, State, Zip, Phone, MobilePhone and
                // Fax are dereferenced with ToString, so each must be non-null here.
                xtw.WriteAttributeString("Value", client.Name.ToString());
                xtw.WriteEndElement();

                //<county>county1</county>
                xtw.WriteStartElement("county", null);
                xtw.WriteAttributeString("Value", client.County);
                xtw.WriteEndElement();

                //<integrationid>integrationid</integrationid>
                xtw.WriteStartElement("integrationid", null);
                xtw.WriteAttributeString("Value", client.IntegrationID.ToString());
                xtw.WriteEndElement();

                //<address1>address1</address1>
                xtw.WriteStartElement("address1", null);
                xtw.WriteAttributeString("Value", client.Address1.ToString());
                xtw.WriteEndElement();

                //<address2>address2</address2>
                xtw.WriteStartElement("address2", null);
                xtw.WriteAttributeString("Value", client.Address2.ToString());
                xtw.WriteEndElement();
                //<address3>address3</address3>
                xtw.WriteStartElement("address3", null);
                xtw.WriteAttributeString("Value", client.Address3.ToString());
                xtw.WriteEndElement();

                //<city>city1</city>
                xtw.WriteStartElement("city", null);
                xtw.WriteAttributeString("Value", client.City.ToString());
                xtw.WriteEndElement();

                //<state>state1</state>
                xtw.WriteStartElement("state", null);
                xtw.WriteAttributeString("Value", client.State.ToString());
                xtw.WriteEndElement();

                //<zip>zip1</zip>
                xtw.WriteStartElement("zip", null);
                xtw.WriteAttributeString("Value", client.Zip.ToString());
                xtw.WriteEndElement();

                // An empty Country is omitted entirely; on load a missing country element leaves
                // Country at its empty default, so the round trip matches. A null Country throws
                // at Length.
                if (client.Country.Length > 0)
                {
                    //<country>country1</country>
                    xtw.WriteStartElement("country", null);
                    xtw.WriteAttributeString("Value", client.Country.ToString());
                    xtw.WriteEndElement();
                }

                //<phone>phone1</phone>
                xtw.WriteStartElement("phone", null);
                xtw.WriteAttributeString("Value", client.Phone.ToString());
                xtw.WriteEndElement();

                //<mobile>mobile1</mobile>
                xtw.WriteStartElement("mobile", null);
                xtw.WriteAttributeString("Value", client.MobilePhone.ToString());
                xtw.WriteEndElement();

                //<fax>fax1</fax>
                xtw.WriteStartElement("fax", null);
                xtw.WriteAttributeString("Value", client.Fax.ToString());
                xtw.WriteEndElement();

                //<tax1>tax1</tax1>
                xtw.WriteStartElement("tax1", null);
                // Tax1 and Tax2 are written with the invariant culture, so 0.5 is always "0.5"
                // and matches the invariant parse on load.
                xtw.WriteAttributeString("Value", client.Tax1.ToString(culture));
                xtw.WriteEndElement();

                //<tax2>tax2</tax2>
                xtw.WriteStartElement("tax2", null);
                xtw.WriteAttributeString("Value", client.Tax2.ToString(culture));
                xtw.WriteEndElement();

                //<extradata>string</extradata>
                xtw.WriteStartElement("extradata", null);
                // From here on, values are written as element text rather than a Value attribute.
                // The writer escapes markup characters, and LoadSerialization reads these elements
                // back with InnerText.
                xtw.WriteString(client.ExtraData);
                xtw.WriteEndElement();

                xtw.WriteStartElement("comment", null);
                xtw.WriteString(client.Comment);
                xtw.WriteEndElement();

                xtw.WriteStartElement("shipzone", null);
                xtw.WriteString(client.ShipZone);
                xtw.WriteEndElement();

                xtw.WriteStartElement("shipmethod", null);
                xtw.WriteString(client.ShippingMethodID.ToString());
                xtw.WriteEndElement();

                xtw.WriteStartElement("shipleadtime", null);
                // The integer is formatted with the current culture and parsed back with
                // int.Parse, which also uses the current culture.
                xtw.WriteString(client.ShipLeadTime.ToString());
                xtw.WriteEndElement();

                xtw.WriteStartElement("clienttaxcodeid", null);
                xtw.WriteString(client.ClientTaxCodeID.ToString());
                xtw.WriteEndElement();

                xtw.WriteStartElement("adjustmentfactor", null);
                // Uses the invariant culture, so a factor of 1.25 is written as "1.25". The loader
                // parses it with its culture variable, which stays invariant unless a CultureInfo
                // attribute overrides it.
                xtw.WriteString(client.PriceAdjustmentFactor.ToString(culture));
                xtw.WriteEndElement();

                xtw.WriteStartElement("ClientContacts");
                // WriteRaw inserts the contact list's XML unescaped, so contacts appear as real
                // child elements. LoadSerialization hands the InnerXml of this element back to
                // ClientContactList.LoadSerialization.
                xtw.WriteRaw(client.ClientContacts.GetSerialization());
                xtw.WriteEndElement();

                if (client.TwoStep)
                {
                    xtw.WriteStartElement("TwoStep");
                    // Boolean.ToString writes "True", which Convert.ToBoolean reads back on load.
                    xtw.WriteString(client.TwoStep.ToString());
                    xtw.WriteEndElement();
                }

                if (!String.IsNullOrEmpty(client.Email))
                {
                    xtw.WriteStartElement("Email");
                    xtw.WriteString(client.Email);
                    xtw.WriteEndElement();
                }

                // ct runs from 1 to 4, so element ExtraField1 holds slot 0 and ExtraField4 holds
                // slot 3. Slots that are null or empty produce no element.
                for (int ct = 1; ct < 5; ct++)
                {
                    if (!String.IsNullOrEmpty(client.ExtraFields[ct - 1]))
                    {
                        xtw.WriteStartElement("ExtraField" + ct.ToString());
                        xtw.WriteString(client.ExtraFields[ct - 1]);
                        xtw.WriteEndElement();
                    }
                }

                // Closes this record's clientship element.
                xtw.WriteEndElement();
            }

            // The first call closes clientshiping and the second closes UserManagement, matching
            // the two start calls before the loop.
            xtw.WriteEndElement();
            xtw.WriteEndElement();

            // Flush pushes any buffered output into the StringBuilder; without it, sb could be
            // missing the tail of the document.
            xtw.Flush();
            xtw.Close();


            return sb.ToString();
        }

        /// <summary>
        /// Returns an ArrayList of new ClientShipData objects, one per record element. LoadXml
        /// throws XmlException on malformed text. A missing required element or a bad GUID or
        /// number stops the whole load with an exception, with no partial result.
        /// </summary>
        public System.Collections.ArrayList LoadSerialization(string serialized)
        {
            System.Collections.ArrayList returnValue = new System.Collections.ArrayList();

            System.Xml.XmlDocument xdoc = new System.Xml.XmlDocument();
            xdoc.LoadXml(serialized);
            IFormatProvider culture = CultureInfo.InvariantCulture;

            // In GetSerialization's output this is the clientshiping element. It is checked for a
            // CultureInfo attribute that selects the culture used for the tax and factor values.
            // GetSerialization never writes that attribute, so its own output is always parsed
            // with the invariant culture.
            System.Xml.XmlNode ONode = xdoc.DocumentElement.FirstChild;
            //See if is contained the CultureInfo attribute to verify the appwide setting
            try
            {
                for (int ctr = 0; ctr < ONode.Attributes.Count; ctr++)
                    if (ONode.Attributes[ctr].Name == "CultureInfo")
                        culture = new CultureInfo(ONode.Attributes[ctr].Value, true);
            }
            catch
            {
            }

            XmlNode node;

            // Every child of the root's first child is treated as one clientship record, whatever
            // its element name.
            foreach (System.Xml.XmlNode child in xdoc.DocumentElement.ChildNodes[0])
            {
                ClientShipData client = new ClientShipData();

                //<clientid>1</clientid>
                node = child.SelectSingleNode("clientid");
                // The clientid, name and id elements are required: a missing element makes
                // GetAttrValue throw. Text that is not a GUID makes the Guid constructor throw
                // FormatException.
                client.ClientID = new System.Guid(GetAttrValue(node, 0));

                //<name>name1</name>
                node = child.SelectSingleNode("name");
                client.Name = Convert.ToString(GetAttrValue(node, 0));

                //<id></id>
                node = child.SelectSingleNode("id");
                client.ID = new System.Guid(GetAttrValue(node, 0));


                //<county>county1</county>
                node = child.SelectSingleNode("county");
                // The county element is optional, and without it County stays empty.
                if (node != null)
                {
                    client.County = GetAttrValue(node, 0);
                }

                //<integrationid>integrationid</integrationid>
                node = child.SelectSingleNode("integrationid");
                client.IntegrationID = Convert.ToString(GetAttrValue(node, 0));

                //<address1>address1</address1>
                node = child.SelectSingleNode("address1");
                client.Address1 = Convert.ToString(GetAttrValue(node, 0));

                //<address2>address2</address2>
                node = child.SelectSingleNode("address2");
                client.Address2 = Convert.ToString(GetAttrValue(node, 0));
                //<address3>address3</address3>
                node = child.SelectSingleNode("address3");
                client.Address3 = Convert.ToString(GetAttrValue(node, 0));

                //<city>city1</city>
                node = child.SelectSingleNode("city");
                client.City = Convert.ToString(GetAttrValue(node, 0));

                //<state>state1</state>
                node = child.SelectSingleNode("state");
                client.State = Convert.ToString(GetAttrValue(node, 0));

                //<billzip>zip1</billzip> or <zip>zip1</zip>
                node = child.SelectSingleNode("billzip") ?? child.SelectSingleNode("zip");
                client.Zip = Convert.ToString(GetAttrValue(node, 0));

                //<country>country1</country>
                node = child.SelectSingleNode("country");
                if (node != null)
                {
                    client.Country = Convert.ToString(GetAttrValue(node, 0));
                }

                //<phone>phone1</phone>
                node = child.SelectSingleNode("phone");
                client.Phone = Convert.ToString(GetAttrValue(node, 0));

                //<mobile>mobile1</mobile>
                node = child.SelectSingleNode("mobile");
                client.MobilePhone = Convert.ToString(GetAttrValue(node, 0));

                //<fax>fax1</fax>
                node = child.SelectSingleNode("fax");
                client.Fax = Convert.ToString(GetAttrValue(node, 0));

                //<tax1>tax1</tax1>
                node = child.SelectSingleNode("tax1");
                // Parses with the selected culture, so under the invariant culture the text "0.5"
                // becomes 0.5. The tax1 and tax2 elements are required.
                client.Tax1 = Convert.ToDouble(GetAttrValue(node, 0), culture);

                //<tax2>tax2</tax2>
                node = child.SelectSingleNode("tax2");
                client.Tax2 = Convert.ToDouble(GetAttrValue(node, 0), culture);

                //<extradata>string</extradata>
                node = child.SelectSingleNode("extradata");
                // The extradata, comment, shipzone, shipmethod and shipleadtime elements are
                // required. A missing one leaves node null, and reading InnerText then throws.
                client.ExtraData = node.InnerText;

                node = child.SelectSingleNode("comment");
                client.Comment = node.InnerText;

                node = child.SelectSingleNode("shipzone");
                client.ShipZone = node.InnerText;

                node = child.SelectSingleNode("shipmethod");
                // The element text must be a GUID in a format the Guid string constructor accepts.
                client.ShippingMethodID = new System.Guid(node.InnerText);

                node = child.SelectSingleNode("shipleadtime");
                client.ShipLeadTime = int.Parse(node.InnerText);

                node = child.SelectSingleNode("clienttaxcodeid");
                // If the element is missing, the tax code stays 0 from the constructor.
                if (node != null)
                    client.ClientTaxCodeID = int.Parse(node.InnerText);

                node = child.SelectSingleNode("adjustmentfactor");
                // If the element is missing, the factor stays 0 from the constructor.
                if (node != null)
                    client.PriceAdjustmentFactor = float.Parse(node.InnerText, culture);

                node = child.SelectSingleNode("TwoStep");
                // Convert.ToBoolean accepts "True" or "False" in any letter case; any other text
                // throws FormatException.
                if (node != null)
                    client.TwoStep = Convert.ToBoolean(node.InnerText);

                node = child.SelectSingleNode("Email");
                if (node != null)
                    client.Email = node.InnerText;

                // The ClientContacts element is required. Its inner XML is loaded into the contact
                // list the constructor created for this record.
                client.ClientContacts.LoadSerialization(child.SelectSingleNode("ClientContacts").InnerXml);

                // This mirrors the writer: ExtraField1 to ExtraField4 fill slots 0 to 3, and
                // absent elements leave their slot null.
                for (int ct = 1; ct < 5; ct++)
                {
                    node = child.SelectSingleNode("ExtraField" + ct.ToString());
                    if (node != null)
                        client.ExtraFields[ct - 1] = node.InnerText;
                }

                returnValue.Add(client);
            }

            return returnValue;
        }

        /// <summary>
        /// Reads the attribute at position Count rather than by name, so callers passing 0 depend
        /// on Value being the element's first attribute. An element without attributes makes this
        /// throw.
        /// </summary>
        private string GetAttrValue(System.Xml.XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
    }
}
