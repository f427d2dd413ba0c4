/*
 * Holds a quote's header, shipping details, two statuses and its list of LineItemInformation
 * records, and converts the whole tree to and from XML and a versioned binary record. Both formats
 * nest the line items. The XML writer places each item's own fragment inside a LineItems element,
 * and the binary writer writes an item count followed by each item's record into the same writer.
 * Loading follows the same path in reverse, creating one LineItemInformation per stored item and
 * appending it to LineItems. CreateCenterPointQuotation maps part of the header onto a
 * clsQuotation.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace ResourceSchedulingClassLibrary
{
    public class QuoteInformation : WELLERIABinarySerialization
    {
        public QuoteInformation()
        {
            // Serialization relies on this list being non-null. If LineItems is set to null,
            // GetSerialization and GetBinarySerialization throw NullReferenceException, and both
            // loaders throw as soon as they try to add an item.
            LineItems = new List<LineItemInformation>();
        }

        private Guid m_QuoteID;
        private string m_sQuoteNumber;
        private List<LineItemInformation> m_alLineItems;
        private Guid m_ClientID;
        private string m_sClientName;
        private string m_sShipAddress1;
        private string m_sShipAddress2;
        private string m_sShipAddress3;
        private string m_sShipCity;
        private string m_sShipState;
        private string m_sShipZip;
        private string m_sShipPhone;
        private string m_sShipName;
        private QuoteStatus m_eQuoteStatus;
        private ScheduledStatus m_eManufacturingStatus;
        /// <summary>
        /// Written first in each binary record and checked on load. It is separate from
        /// LineItemInformation's own version, which each nested item record also carries.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Copies only QuoteID, ClientID, QuoteNumber, QuoteNotes and QuoteStatus. ClientName, the
        /// shipping fields, ManufacturingStatus and LineItems are not set on the returned
        /// clsQuotation.
        /// </summary>
        public clsQuotation CreateCenterPointQuotation()
        {
            clsQuotation cpQuote = new clsQuotation
            {
                QuotationID = QuoteID,
                ClientID = ClientID,
                QuoteNumber = QuoteNumber,
                Notes = QuoteNotes,
                Status = QuoteStatus
            };

            return cpQuote;
        }

        public ZALDETIA.CommonLibrary.Quotation.QuoteStatus QuoteStatus
        {
            get { return m_eQuoteStatus; }
            set { m_eQuoteStatus = value; }
        }

        public string ShipName
        {
            get { return m_sShipName; }
            set { m_sShipName = value; }
        }

        public string ShipPhone
        {
            get { return m_sShipPhone; }
            set { m_sShipPhone = value; }
        }

        public string ShipZip
        {
            get { return m_sShipZip; }
            set { m_sShipZip = value; }
        }

        public string ShipState
        {
            get { return m_sShipState; }
            set { m_sShipState = value; }
        }

        public string ShipCity
        {
            get { return m_sShipCity; }
            set { m_sShipCity = value; }
        }

        public string ShipAddress3
        {
            get { return m_sShipAddress3; }
            set { m_sShipAddress3 = value; }
        }
        
        public string ShipAddress2
        {
            get { return m_sShipAddress2; }
            set { m_sShipAddress2 = value; }
        }

        public string ShipAddress1
        {
            get { return m_sShipAddress1; }
            set { m_sShipAddress1 = value; }
        }

        public string ClientName
        {
            get {return m_sClientName;}
            set {m_sClientName = value; }
        }

        public Guid ClientID
        {
            get { return m_ClientID; }
            set { m_ClientID = value; }
        }

        public List<LineItemInformation> LineItems
        {
            get { return m_alLineItems; }
            set { m_alLineItems = value; }
        }

        public string QuoteNumber
        {
            get { return m_sQuoteNumber; }
            set { m_sQuoteNumber = value; }
        }

        public Guid QuoteID
        {
            get { return m_QuoteID; }
            set { m_QuoteID = value; }
        }
        /// <summary>
        /// Unlike the other members, QuoteNotes has no m_ backing field, so both serializers read
        /// and write it through the property.
        /// </summary>
        public string QuoteNotes { get; set; }
        public ScheduledStatus ManufacturingStatus
        {
            get { return m_eManufacturingStatus; }
            set { m_eManufacturingStatus = value; }
        }
        /// <summary>
        /// Elements are written in a fixed order, but the loader finds them by name rather than by
        /// position. String fields are written even when null: WriteString writes no text, so the
        /// element is empty and reloads as an empty string rather than null.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXmlString = new StringBuilder();
            XmlWriter xwXML = XmlWriter.Create (sbXmlString, XmlSettingHelper.GetSettings ());
            xwXML.WriteStartElement("QuoteInformation");
                xwXML.WriteStartElement("QuoteID");
                    xwXML.WriteString(m_QuoteID.ToString());
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("QuoteNumber");
                    xwXML.WriteString(m_sQuoteNumber);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ClientID");
                    xwXML.WriteString(m_ClientID.ToString());
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ClientName");
                    xwXML.WriteString(m_sClientName);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipName");
                    xwXML.WriteString(m_sShipName);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipAddress1");
                    xwXML.WriteString(m_sShipAddress1);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipAddress2");
                    xwXML.WriteString(m_sShipAddress2);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipAddress3");
                    xwXML.WriteString(m_sShipAddress3);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipCity");
                    xwXML.WriteString(m_sShipCity);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipState");
                    xwXML.WriteString(m_sShipState);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipZip");
                    xwXML.WriteString(m_sShipZip);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ShipPhone");
                    xwXML.WriteString(m_sShipPhone);
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("QuoteStatus");
                    // The enum is stored as its integer value, so renumbering QuoteStatus members
                    // changes what already stored XML and binary data mean.
                    xwXML.WriteString((Convert.ToInt32(m_eQuoteStatus)).ToString ());
                xwXML.WriteEndElement();
                xwXML.WriteStartElement("ManufacturingStatus");
                    xwXML.WriteString((Convert.ToInt32(ManufacturingStatus)).ToString());
                xwXML.WriteEndElement();
                // Left out when null or empty, so an empty note reloads as null on a fresh
                // instance, because the loader then never assigns QuoteNotes.
                if (!string.IsNullOrEmpty(QuoteNotes))
                {
                    xwXML.WriteStartElement("QuoteNotes");
                    xwXML.WriteString(QuoteNotes);
                    xwXML.WriteEndElement();
                }
                xwXML.WriteStartElement("LineItems");
                    // WriteRaw inserts each item's XML without escaping, so the nested
                    // LineItemInformation elements become children of LineItems. With no line
                    // items the element is written empty.
                    foreach (LineItemInformation liLineItem in m_alLineItems)
                    {
                        xwXML.WriteRaw(liLineItem.GetSerialization());
                    }
                xwXML.WriteEndElement();
            xwXML.WriteEndElement();
            xwXML.Flush();
            xwXML.Close();
            return sbXmlString.ToString();
        }

        /// <summary>
        /// Parses the whole string first, so malformed XML throws before any field changes.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Reads each element by name and leaves a field unchanged when its element is missing. A
        /// malformed Guid or integer throws midway, with earlier fields already set. Line items are
        /// appended to the existing LineItems list, so loading into an instance that already has
        /// items keeps those items and adds the loaded ones after them.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xmlMember = node.SelectSingleNode("QuoteID");
            if (xmlMember != null)
            {
                m_QuoteID = new Guid(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("QuoteNumber");
            if (xmlMember != null)
            {
                m_sQuoteNumber = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ClientID");
            if (xmlMember != null)
            {
                m_ClientID = new Guid(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("ClientName");
            if (xmlMember != null)
            {
                m_sClientName = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipName");
            if (xmlMember != null)
            {
                m_sShipName = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipAddress1");
            if (xmlMember != null)
            {
                m_sShipAddress1 = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipAddress2");
            if (xmlMember != null)
            {
                m_sShipAddress2 = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipAddress3");
            if (xmlMember != null)
            {
                m_sShipAddress3 = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipCity");
            if (xmlMember != null)
            {
                m_sShipCity = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipState");
            if (xmlMember != null)
            {
                m_sShipState = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipZip");
            if (xmlMember != null)
            {
                m_sShipZip = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ShipPhone");
            if (xmlMember != null)
            {
                m_sShipPhone = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("QuoteStatus");
            if (xmlMember != null)
            {
                // Cast from the stored integer with no range check, so an unknown value such as 99
                // loads as an undefined QuoteStatus.
                m_eQuoteStatus = (QuoteStatus)Convert.ToInt32(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("ManufacturingStatus");
            if (xmlMember != null)
            {
                ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("QuoteNotes");
            if (xmlMember != null)
            {
                QuoteNotes = xmlMember.InnerText;
            }
            // The descendant path matches LineItemInformation elements at any depth under
            // LineItems. Each match is loaded through LineItemInformation's own node loader, in
            // document order. For example, two item elements add two items to the list in that
            // order.
            foreach (XmlNode lineItemNode in node.SelectNodes("LineItems//LineItemInformation"))
            {
                LineItemInformation liLineItem = new LineItemInformation();
                liLineItem.LoadSerialization(lineItemNode);
                m_alLineItems.Add(liLineItem);
            }
        }

        /// <summary>
        /// This field order defines the binary format. LoadBinarySerialization reads exactly this
        /// sequence, then the item count, then that many line item records. For a quote with three
        /// items, the stream holds the header fields, the integer 3 and three LineItemInformation
        /// records back to back.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_QuoteID);
            writer.Write(m_sQuoteNumber);
            writer.WriteOptimized(m_ClientID);
            writer.Write(m_sClientName);
            writer.Write(m_sShipName);
            writer.Write(m_sShipAddress1);
            writer.Write(m_sShipAddress2);
            writer.Write(m_sShipAddress3);
            writer.Write(m_sShipCity);
            writer.Write(m_sShipState);
            writer.Write(m_sShipZip);
            writer.Write(m_sShipPhone);
            writer.WriteOptimized((int)m_eQuoteStatus);
            writer.WriteOptimized((int)m_eManufacturingStatus);
            writer.Write(QuoteNotes);
            // The count goes before the items because the reader loops on this number to know how
            // many item records follow.
            writer.WriteOptimized(m_alLineItems.Count);
            // Each item writes its record into the same writer, so its bytes sit inline in the
            // quote's stream directly after the count or the previous item.
            foreach (LineItemInformation lineItem in m_alLineItems)
            {
                lineItem.GetBinarySerialization(writer);
            }
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads back the sequence written by GetBinarySerialization, throwing first when the
        /// version differs. Items are appended to LineItems after any already present.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 iSerializeVersion = reader.ReadOptimizedInt16();
            if (iSerializeVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            m_QuoteID = reader.ReadOptimizedGuid();
            m_sQuoteNumber = reader.ReadString();
            m_ClientID = reader.ReadOptimizedGuid();
            m_sClientName = reader.ReadString();
            m_sShipName = reader.ReadString();
            m_sShipAddress1 = reader.ReadString();
            m_sShipAddress2 = reader.ReadString();
            m_sShipAddress3 = reader.ReadString();
            m_sShipCity = reader.ReadString();
            m_sShipState = reader.ReadString();
            m_sShipZip = reader.ReadString();
            m_sShipPhone = reader.ReadString();
            m_eQuoteStatus = (QuoteStatus)reader.ReadOptimizedInt32();
            m_eManufacturingStatus = (ScheduledStatus)reader.ReadOptimizedInt32();
            QuoteNotes = reader.ReadString();
            Int32 iCount = reader.ReadOptimizedInt32();
            for (Int32 i = 0; i < iCount; i++)
            {
                // Creates each item with its parameterless constructor and lets it read its own
                // record from the shared reader. Each item consumes its fields in its own order
                // and leaves the reader positioned at the next item.
                LineItemInformation liLineItem = (LineItemInformation)Activator.CreateInstance(typeof(LineItemInformation));
                liLineItem.LoadBinarySerialization(reader);
                m_alLineItems.Add(liLineItem);
            }
            // Only a call with CalledFromParent false closes the reader. A caller that passes true
            // keeps it open for further reads.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}
