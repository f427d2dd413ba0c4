/*
 * Holds one scheduled line item: its identifiers, numbers, quantities, dates, shipping and client
 * details, manufacturing status and an optional nested ComponentCollection. The default
 * constructor fills every field with a sentinel (-1, DateTime.MinValue, Guid.Empty or null). The
 * copy constructor and CloneMe both produce copies that clone the nested collection rather than
 * share it. GenerateXML writes each property as a child element of a Component element tagged with
 * the current culture's name, and LoadSerialization reads the same layout back, using that culture
 * to parse dates. Some sentinels (a non-positive ShipmentNumber, DateTime.MinValue dates, empty
 * shipping IDs) are written as empty elements and restored on load, so the two methods must be
 * changed together.
 */
using System;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;


namespace ZALDETIA.SchedulerNET
{
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1053:StaticHolderTypesShouldNotHaveDefaultConstructors")]
    public class Component
    {
        #region Constructors

        /// <summary>
        /// Every number starts at -1, every date at DateTime.MinValue, every Guid at Guid.Empty and
        /// every reference at null. GenerateXML and LoadSerialization treat some of these as "not
        /// set", and Components stays null until a collection is assigned or loaded.
        /// </summary>
        public Component()
        {
            m_gLineItemID = Guid.Empty;
            m_gLineItemMasterID = Guid.Empty;
            m_gQuoteID = Guid.Empty;
            m_gClientID = Guid.Empty;
            m_iLineItemNumber = -1;
            m_iLineItemMasterNumber = -1;
            m_iQuoteNumber = -1;
            m_iSalesOrderNumber = -1;
            m_iWorkOrderNumber = -1;
            m_sUOM = null;
            m_iLIQuantity = -1;
            m_iQuantity = -1;
            m_sDescription = null;
            m_iShipmentNumber = -1;
            m_dtShipDate = DateTime.MinValue;
            m_sProductCode = null;
            m_sPurchaseOrderNumber = null;
            m_eManufacturingStatus = ScheduledStatus.NotScheduled;
            m_dtStartByDate = DateTime.MinValue;
            m_sCategoryCode = null;
            m_eConfiguratorType = ConfiguratorTypes.NonConfigured;
            m_bRushOrder = false;
            m_gShippingMethodID = Guid.Empty;
            m_sShippingMethodName = null;
            m_gShippingZoneID = Guid.Empty;
            m_sShippingZoneName = null;
            m_sQuoteName = null;
            m_dtOrderDate = DateTime.MinValue;
            m_sClientName = null;
            m_sClientIntegrationID = null;
            m_sQuoteHeaderXML = null;
            m_oComponents = null;
        }
        /// <summary>
        /// Copies every property of c into the new instance, so c must not be null. String fields
        /// are shared, which is harmless because strings are immutable. The nested collection is
        /// cloned through ComponentCollection.CloneMe, so edits to the copy's children never reach
        /// c's children.
        /// </summary>
        public Component(Component c)
        {
            m_gLineItemID = c.LineItemID;
            m_gLineItemMasterID = c.LineItemMasterID;
            m_gQuoteID = c.QuoteID;
            m_gClientID = c.ClientID;
            m_iLineItemNumber = c.LineItemNumber;
            m_iLineItemMasterNumber = c.LineItemMasterNumber;
            m_iQuoteNumber = c.QuoteNumber;
            m_iSalesOrderNumber = c.SalesOrderNumber;
            m_iWorkOrderNumber = c.WorkOrderNumber;
            m_sUOM = c.UOM;
            m_iLIQuantity = c.LIQuantity;
            m_iQuantity = c.Quantity;
            m_sDescription = c.Description;
            m_iShipmentNumber = c.ShipmentNumber;
            m_dtShipDate = c.ShipDate;
            m_sProductCode = c.ProductCode;
            m_sPurchaseOrderNumber = c.PurchaseOrderNumber;
            m_eManufacturingStatus = c.ManufacturingStatus;
            m_dtStartByDate = c.StartByDate;
            m_sCategoryCode = c.CategoryCode;
            m_eConfiguratorType = c.ConfiguratorType;
            m_bRushOrder = c.RushOrder;
            m_gShippingMethodID = c.ShippingMethodID;
            m_sShippingMethodName = c.ShippingMethodName;
            m_gShippingZoneID = c.ShippingZoneID;
            m_sShippingZoneName = c.ShippingZoneName;
            m_sQuoteName = c.QuoteName;
            m_dtOrderDate = c.OrderDate;
            m_sClientName = c.ClientName;
            m_sClientIntegrationID = c.ClientIntegrationID;
            m_sQuoteHeaderXML = c.QuoteHeaderXML;
            // A null collection stays null, matching what the default constructor gives.
            if (c.Components != null)
                m_oComponents = c.Components.CloneMe();
            else
                m_oComponents = null;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Builds a copy by starting from the default constructor and assigning each property in
        /// turn; the result matches the copy constructor field for field. Any property added to the
        /// class must also be added here, to the copy constructor, to GenerateXML and to
        /// LoadSerialization, or whichever of them misses it will drop it.
        /// </summary>
        public Component CloneMe()
        {
            Component Clone = new Component();

            Clone.Description = this.Description;
            Clone.LineItemID = this.LineItemID;
            Clone.LineItemMasterID = this.LineItemMasterID;
            Clone.ClientID = this.ClientID;
            Clone.LineItemMasterNumber = this.LineItemMasterNumber;
            Clone.LineItemNumber = this.LineItemNumber;
            Clone.LIQuantity = this.LIQuantity;
            Clone.Quantity = this.Quantity;
            Clone.QuoteID = this.QuoteID;
            Clone.QuoteNumber = this.QuoteNumber;
            Clone.SalesOrderNumber = this.SalesOrderNumber;
            Clone.ShipmentNumber = this.ShipmentNumber;
            Clone.ShipDate = this.ShipDate;
            Clone.UOM = this.UOM;
            Clone.WorkOrderNumber = this.WorkOrderNumber;
            Clone.ProductCode = this.ProductCode;
            Clone.PurchaseOrderNumber = this.PurchaseOrderNumber;
            Clone.ManufacturingStatus = this.ManufacturingStatus;
            Clone.StartByDate = this.StartByDate;
            Clone.CategoryCode = this.CategoryCode;
            Clone.ConfiguratorType = this.ConfiguratorType;
            Clone.RushOrder = this.RushOrder;
            Clone.ShippingMethodID = this.ShippingMethodID;
            Clone.ShippingMethodName = this.ShippingMethodName;
            Clone.ShippingZoneID = this.ShippingZoneID;
            Clone.ShippingZoneName = this.ShippingZoneName;
            Clone.QuoteName = this.QuoteName;
            Clone.OrderDate = this.OrderDate;
            Clone.ClientName = this.ClientName;
            Clone.ClientIntegrationID = this.ClientIntegrationID;
            Clone.QuoteHeaderXML = this.QuoteHeaderXML;
            // ComponentCollection.CloneMe clones each child through this method, so nested
            // collections are copied to their full depth. When the source has none,
            // Clone.Components keeps the null set by the default constructor.
            if (this.Components != null)
                Clone.Components = Components.CloneMe();

            return Clone;
        }

        #endregion

        #region Private Data Members

        /// <summary>
        /// Backing fields for the properties below. The properties only get and set them with no
        /// checks, so any value, including negatives or null, can be stored.
        /// </summary>
        Guid m_gLineItemID;
        Guid m_gLineItemMasterID;
        Guid m_gQuoteID;
        Guid m_gClientID;
        Int32 m_iLineItemNumber;
        Int32 m_iLineItemMasterNumber;
        Int32 m_iQuoteNumber;
        Int32 m_iSalesOrderNumber;
        Int32 m_iWorkOrderNumber;
        String m_sUOM;
        Int32 m_iLIQuantity;
        Int32 m_iQuantity;
        String m_sDescription;
        Int32 m_iShipmentNumber;
        DateTime m_dtShipDate;
        String m_sProductCode;
        string m_sPurchaseOrderNumber;
        ScheduledStatus m_eManufacturingStatus;
        DateTime m_dtStartByDate;
        string m_sCategoryCode;
        ConfiguratorTypes m_eConfiguratorType;
        Boolean m_bRushOrder;
        Guid m_gShippingMethodID;
        String m_sShippingMethodName;
        Guid m_gShippingZoneID;
        String m_sShippingZoneName;
        String m_sQuoteName;
        DateTime m_dtOrderDate;
        String m_sClientName;
        string m_sClientIntegrationID;
        string m_sQuoteHeaderXML;
        /// <summary>
        /// Null when this component has no children; GenerateXML(true) writes the collection only
        /// when it is non-null.
        /// </summary>
        ComponentCollection m_oComponents;
        #endregion

        #region properties
        public Guid LineItemID
        {
            get 
            {
                return m_gLineItemID;
            }
            set 
            {
                m_gLineItemID = value;
            }
        }
        public Guid LineItemMasterID
        {
            get 
            {
                return m_gLineItemMasterID;
            }
            set 
            {
                m_gLineItemMasterID = value;
            }
        }
        public Guid QuoteID
        {
            get 
            {
                return m_gQuoteID;
            }
            set 
            {
                m_gQuoteID = value;
            }
        }
        public Guid ClientID
        {
            get 
            {
                return m_gClientID;
            }
            set 
            {
                m_gClientID = value;
            }
        }
        public Int32 LineItemNumber
        {
            get 
            {
                return m_iLineItemNumber;
            }
            set 
            {
                m_iLineItemNumber = value;
            }
        }
        public Int32 LineItemMasterNumber
        {
            get 
            {
                return m_iLineItemMasterNumber;
            }
            set 
            {
                m_iLineItemMasterNumber = value;
            }
        }
        public Int32 QuoteNumber
        {
            get 
            {
                return m_iQuoteNumber;
            }
            set 
            {
                m_iQuoteNumber = value;
            }
        }
        public Int32 SalesOrderNumber
        {
            get 
            {
                return m_iSalesOrderNumber;
            }
            set 
            {
                m_iSalesOrderNumber = value;
            }
        }
        public Int32 WorkOrderNumber
        {
            get 
            {
                return m_iWorkOrderNumber;
            }
            set 
            {
                m_iWorkOrderNumber = value;
            }
        }
        public String UOM
        {
            get 
            {
                return m_sUOM;    
            }
            set 
            {
                m_sUOM = value;
            }
        }
        public Int32 LIQuantity
        {
            get 
            {
                return m_iLIQuantity;
            }
            set 
            {
                m_iLIQuantity = value;
            }
        }
        public Int32 Quantity
        {
            get 
            {
                return m_iQuantity;
            }
            set 
            {
                m_iQuantity = value;
            }
        }
        public String Description
        {
            get 
            {
                return m_sDescription;
            }
            set 
            {
                m_sDescription = value;
            }
        }
        /// <summary>
        /// GenerateXML writes values of zero or below as an empty element and LoadSerialization
        /// reads that back as -1, so 0 does not survive a round trip.
        /// </summary>
        public Int32 ShipmentNumber
        {
            get 
            {
                return m_iShipmentNumber;
            }
            set 
            {
                m_iShipmentNumber = value;
            }
        }
        /// <summary>
        /// Serialized with ToShortDateString, so the time of day is dropped. DateTime.MinValue
        /// means not set and is written as an empty element.
        /// </summary>
        public DateTime ShipDate
        {
            get 
            {
                return m_dtShipDate;
            }
            set 
            {
                m_dtShipDate = value;
            }
        }
        public String ProductCode
        {
            get 
            {
                return m_sProductCode;
            }
            set 
            {
                m_sProductCode = value;
            }
        }
        public String PurchaseOrderNumber
        {
            get 
            {
                return m_sPurchaseOrderNumber;
            }
            set 
            {
                m_sPurchaseOrderNumber = value;
            }
        }
        public ScheduledStatus ManufacturingStatus
        {
            get 
            {
                return m_eManufacturingStatus;
            }
            set 
            {
                m_eManufacturingStatus = value;
            }
        }
        public DateTime StartByDate
        {
            get 
            {
                return m_dtStartByDate;
            }
            set 
            {
                m_dtStartByDate = value;
            }
        }
        public String CategoryCode
        {
            get 
            {
                return m_sCategoryCode;
            }
            set 
            {
                m_sCategoryCode = value;
            }
        }
        public ConfiguratorTypes ConfiguratorType
        {
            get 
            {
                return m_eConfiguratorType;
            }
            set 
            {
                m_eConfiguratorType = value;
            }
        }
        public Boolean RushOrder
        {
            get 
            {
                return m_bRushOrder;
            }
            set 
            {
                m_bRushOrder = value;
            }
        }
        public Guid ShippingMethodID
        {
            get 
            {
                return m_gShippingMethodID;
            }
            set 
            {
                m_gShippingMethodID = value;
            }
        }
        public String ShippingMethodName
        {
            get 
            {
                return m_sShippingMethodName;
            }
            set 
            {
                m_sShippingMethodName = value;
            }
        }
        public Guid ShippingZoneID
        {
            get 
            {
                return m_gShippingZoneID;
            }
            set 
            {
                m_gShippingZoneID = value;
            }
        }
        public String ShippingZoneName
        {
            get 
            {
                return m_sShippingZoneName;
            }
            set 
            {
                m_sShippingZoneName = value;
            }
        }
        public String QuoteName
        {
            get 
            {
                return m_sQuoteName;
            }
            set 
            {
                m_sQuoteName = value;
            }
        }
        public DateTime OrderDate
        {
            get 
            {
                return m_dtOrderDate;
            }
            set 
            {
                m_dtOrderDate = value;
            }
        }
        public String ClientName
        {
            get 
            {
                return m_sClientName;
            }
            set 
            {
                m_sClientName = value;
            }
        }
        public string ClientIntegrationID
        {
            get 
            {
                return m_sClientIntegrationID;
            }
            set 
            {
                m_sClientIntegrationID = value;
            }
        }
        /// <summary>
        /// Copied by the constructors and CloneMe but neither written by GenerateXML nor read by
        /// LoadSerialization, so a component rebuilt from XML keeps whatever value it had before
        /// loading.
        /// </summary>
        public string QuoteHeaderXML
        {
            get 
            {
                return m_sQuoteHeaderXML;
            }
            set 
            {
                m_sQuoteHeaderXML = value;
            }
        }
        /// <summary>
        /// Setting this stores the reference without copying it, so the caller and this component
        /// share the same collection.
        /// </summary>
        public ComponentCollection Components
        {
            get 
            {
                return m_oComponents;
            }
            set 
            {
                m_oComponents = value;
            }
        }
        #endregion

        #region Xml Renderings

        /// <summary>
        /// Generates XML that represents the Component without
        /// the xml of its components
        /// </summary>
        /// <returns></returns>
        public string GenerateXML()
        {
            // Passes false, so nested components are left out. GetSerialization goes through here
            // and therefore never includes them either.
            return GenerateXML(false);
        }

        /// <summary>
        /// Generates XML that represents the Component
        /// </summary>
        /// <param name="WithComponentCollection">
        /// True - include components
        /// False - Don't include components
        /// </param>
        /// <returns></returns>
        public string GenerateXML(Boolean WithComponentCollection)
        {
            StringBuilder buf = new StringBuilder();
            // Output collects in buf, which is read only after the using block has flushed and
            // closed the writer.
            using (XmlWriter xml = XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                xml.WriteStartElement("Component");
                // The current culture name is recorded because the ToShortDateString calls below
                // format dates in that culture. LoadSerialization reads this attribute to parse
                // them with the same culture, so a day-first date is not misread as month-first on
                // a machine with another culture.
                xml.WriteAttributeString("CultureInfo", System.Globalization.CultureInfo.CurrentCulture.Name);

                // Guids and integers are always written, including the -1 and Guid.Empty defaults.
                // LoadSerialization parses these elements without an empty check, so they must
                // never be left empty.
                xml.WriteStartElement("LineItemID");
                xml.WriteString(this.LineItemID.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("LineItemMasterID");
                xml.WriteString(this.LineItemMasterID.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("QuoteID");
                xml.WriteString(this.QuoteID.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("ClientID");
                xml.WriteString(this.ClientID.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("LineItemNumber");
                xml.WriteString(this.LineItemNumber.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("LineItemMasterNumber");
                xml.WriteString(this.LineItemMasterNumber.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("QuoteNumber");
                xml.WriteString(this.QuoteNumber.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("SalesOrderNumber");
                xml.WriteString(this.SalesOrderNumber.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("WorkOrderNumber");
                xml.WriteString(this.WorkOrderNumber.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("UOM");
                // A null string writes an empty element, which LoadSerialization reads back as an
                // empty string, not null.
                xml.WriteString(this.UOM);
                xml.WriteEndElement();

                xml.WriteStartElement("LIQuantity");
                xml.WriteString(this.LIQuantity.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("Quantity");
                xml.WriteString(this.Quantity.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("Description");
                xml.WriteString(this.Description);
                xml.WriteEndElement();

                xml.WriteStartElement("ShipmentNumber");
                // Only positive numbers are written: 7 is written as the text 7, while 0 or -1
                // leave the element empty, and LoadSerialization turns empty into -1.
                if (this.ShipmentNumber > 0)
                    xml.WriteString(this.ShipmentNumber.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("ShipDate");
                // DateTime.MinValue is the not-set marker and produces an empty element. Any other
                // date is written as a short date in the current culture, without the time.
                if (this.ShipDate != DateTime.MinValue)
                    xml.WriteString(this.ShipDate.ToShortDateString());
                xml.WriteEndElement();

                xml.WriteStartElement("ProductCode");
                xml.WriteString(this.ProductCode);
                xml.WriteEndElement();

                xml.WriteStartElement("PurchaseOrderNumber");
                xml.WriteString(this.PurchaseOrderNumber);
                xml.WriteEndElement();

                xml.WriteStartElement("ManufacturingStatus");
                // Enums are written by member name, which Enum.Parse in LoadSerialization turns
                // back into the value, so renaming a member stops saved XML from loading.
                xml.WriteString(this.ManufacturingStatus.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("StartByDate");
                if (this.StartByDate != DateTime.MinValue)
                    xml.WriteString(this.StartByDate.ToShortDateString());
                xml.WriteEndElement();

                xml.WriteStartElement("CategoryCode");
                xml.WriteString(this.CategoryCode);
                xml.WriteEndElement();

                xml.WriteStartElement("ConfiguratorType");
                xml.WriteString(this.ConfiguratorType.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("RushOrder");
                // Written as the words Yes or No, the only two texts LoadSerialization recognises.
                if (RushOrder)
                    xml.WriteString("Yes");
                else
                    xml.WriteString("No");
                xml.WriteEndElement();

                xml.WriteStartElement("ShippingMethodID");
                // Guid.Empty is written as an empty element and mapped back to Guid.Empty on load.
                // The four identity Guids above have no such empty case.
                if (ShippingMethodID != Guid.Empty)
                    xml.WriteString(ShippingMethodID.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("ShippingMethodName");
                xml.WriteString(ShippingMethodName);
                xml.WriteEndElement();

                xml.WriteStartElement("ShippingZoneID");
                if (ShippingZoneID != Guid.Empty)
                    xml.WriteString(ShippingZoneID.ToString());
                xml.WriteEndElement();

                xml.WriteStartElement("ShippingZoneName");
                xml.WriteString(ShippingZoneName);
                xml.WriteEndElement();

                xml.WriteStartElement("QuoteName");
                xml.WriteString(QuoteName);
                xml.WriteEndElement();

                xml.WriteStartElement("OrderDate");
                if (OrderDate != DateTime.MinValue)
                    xml.WriteString(OrderDate.ToShortDateString());
                xml.WriteEndElement();

                xml.WriteStartElement("ClientName");
                xml.WriteString(ClientName);
                xml.WriteEndElement();

                xml.WriteStartElement("ClientIntegrationID");
                xml.WriteString(ClientIntegrationID);
                xml.WriteEndElement();

                // The nested collection is written only when requested and present. Its
                // serialization already has its own Components root, so the result is
                // ComponentCollection wrapping Components wrapping one Component per child, which
                // is the layout LoadSerialization expects.
                if (WithComponentCollection && m_oComponents != null)
                {
                    xml.WriteStartElement("ComponentCollection");
                    // WriteRaw inserts the child XML as-is, without escaping or checking it.
                    xml.WriteRaw(m_oComponents.GetSerialization());
                    xml.WriteEndElement();
                }

                xml.WriteEndElement();

                xml.Flush();
                xml.Close();
            }

            return buf.ToString();

        }

        /// <summary>
        /// Returns the XML without the nested collection, because GenerateXML() passes false.
        /// ComponentCollection.GetSerialization relies on this, so children of children are not
        /// written by that path.
        /// </summary>
        public string GetSerialization()
        {
            return GenerateXML();
        }

        /// <summary>
        /// Fills this instance from a Component element in the layout GenerateXML writes. It
        /// returns String.Empty on success or the exception text on any failure, and never throws.
        /// Properties set before a failure keep their new values, while later ones keep their old
        /// values. Every element except ComponentCollection must be present, because a missing one
        /// leaves node null and the next InnerText throws.
        /// </summary>
        public string LoadSerialization(XmlNode Node)
        {
            try
            {
                XmlNode node;
                // Invariant culture is used for dates when the element has no CultureInfo
                // attribute.
                IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;


                if (Node.Attributes != null)
                {
                    node = Node.Attributes.GetNamedItem("CultureInfo");
                    if (node != null)
                        culture = new System.Globalization.CultureInfo(node.Value, true);
                }


                node = Node.SelectSingleNode("LineItemID");
                // new Guid throws on empty or malformed text, which ends the load through the
                // catch below.
                LineItemID = new Guid(node.InnerText);

                node = Node.SelectSingleNode("LineItemMasterID");
                LineItemMasterID = new Guid(node.InnerText);

                node = Node.SelectSingleNode("QuoteID");
                QuoteID = new Guid(node.InnerText);

                node = Node.SelectSingleNode("ClientID");
                ClientID = new Guid(node.InnerText);

                node = Node.SelectSingleNode("LineItemNumber");
                // Int32.Parse uses the current culture, not the saved one. The values were written
                // by Int32.ToString, so plain digits with an optional leading minus, such as -1,
                // parse back.
                LineItemNumber = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("LineItemMasterNumber");
                LineItemMasterNumber = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("QuoteNumber");
                QuoteNumber = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("SalesOrderNumber");
                SalesOrderNumber = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("WorkOrderNumber");
                WorkOrderNumber = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("UOM");
                UOM = node.InnerText;

                node = Node.SelectSingleNode("LIQuantity");
                LIQuantity = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("Quantity");
                Quantity = Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("Description");
                Description = node.InnerText;

                node = Node.SelectSingleNode("ShipmentNumber");
                // An empty element, which is written for a non-positive number, becomes -1.
                ShipmentNumber = node.InnerText.Length == 0 ? -1 : Int32.Parse(node.InnerText);

                node = Node.SelectSingleNode("ShipDate");
                // Parsed with the culture taken from the CultureInfo attribute. The restored value
                // has a midnight time because only the short date was saved.
                this.ShipDate = node.InnerText.Length == 0 ? DateTime.MinValue : DateTime.Parse(node.InnerText, culture);

                node = Node.SelectSingleNode("ProductCode");
                ProductCode = node.InnerText;

                node = Node.SelectSingleNode("PurchaseOrderNumber");
                PurchaseOrderNumber = node.InnerText;

                node = Node.SelectSingleNode("ManufacturingStatus");
                // Enum.Parse is case-sensitive here and throws on a name the enum does not define.
                ManufacturingStatus = (ScheduledStatus)Enum.Parse(typeof(ScheduledStatus), node.InnerText);

                node = Node.SelectSingleNode("StartByDate");
                StartByDate = node.InnerText.Length == 0 ? DateTime.MinValue : DateTime.Parse(node.InnerText, culture);

                node = Node.SelectSingleNode("CategoryCode");
                CategoryCode = node.InnerText;

                node = Node.SelectSingleNode("ConfiguratorType");
                ConfiguratorType = (ConfiguratorTypes)Enum.Parse(typeof(ConfiguratorTypes), node.InnerText);

                node = Node.SelectSingleNode("RushOrder");
                // Any text other than Yes or No leaves RushOrder at its current value rather than
                // failing.
                if (node.InnerText.Equals("Yes"))
                    RushOrder = true;
                else if (node.InnerText.Equals("No"))
                    RushOrder = false;

                node = Node.SelectSingleNode("ShippingMethodID");
                // Empty text means no shipping method and restores Guid.Empty.
                ShippingMethodID = node.InnerText.Length == 0 ? Guid.Empty : new Guid(node.InnerText);

                node = Node.SelectSingleNode("ShippingMethodName");
                ShippingMethodName = node.InnerText;

                node = Node.SelectSingleNode("ShippingZoneID");
                ShippingZoneID = node.InnerText.Length == 0 ? Guid.Empty : new Guid(node.InnerText);

                node = Node.SelectSingleNode("ShippingZoneName");
                ShippingZoneName = node.InnerText;

                node = Node.SelectSingleNode("QuoteName");
                QuoteName = node.InnerText;

                node = Node.SelectSingleNode("OrderDate");
                OrderDate = node.InnerText.Length == 0 ? DateTime.MinValue : DateTime.Parse(node.InnerText, culture);

                node = Node.SelectSingleNode("ClientName");
                ClientName = node.InnerText;

                node = Node.SelectSingleNode("ClientIntegrationID");
                ClientIntegrationID = node.InnerText;

                // ComponentCollection is optional. When present, a new collection replaces any
                // existing one and reads its Components child. The error text that collection
                // returns is not checked here, so a failure inside it does not make this method
                // report one.
                node = Node.SelectSingleNode("ComponentCollection");
                if (node != null)
                {
                    Components = new ComponentCollection();
                    Components.LoadSerialization(node);
                }
            
            }
            catch (Exception ex)
            {
                // Any exception, including one caused by a missing element, is turned into its
                // text for the caller to inspect.
                return ex.ToString();
            }

            return String.Empty;
        }
        #endregion
    }
}
