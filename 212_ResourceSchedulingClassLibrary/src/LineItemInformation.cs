/*
 * Holds one quote line item and converts it to and from two formats: an XML fragment rooted at
 * LineItemInformation, and a versioned binary record written through SerializationWriter and read
 * through SerializationReader. GetSerialization and the XmlNode overload of LoadSerialization are
 * matched by element name. GetBinarySerialization and LoadBinarySerialization are matched only by
 * the order in which they write and read. Any field added to one side must therefore be added to
 * the other in the same position. QuoteInformation nests these fragments and records inside its
 * own output and reads them back through the same methods.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace ResourceSchedulingClassLibrary
{
    public class LineItemInformation : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in every binary record. LoadBinarySerialization throws when the stored
        /// value differs, so a change to the binary layout needs a new number, and records written
        /// with the old number then no longer load.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public LineItemInformation()
        {
        }

        public decimal Quantity { get; set; }
        public string LineItemNumber { get; set; }
        public Guid LineItemID { get; set; }
        public string Description { get; set; }
        public AppointmentType? ServiceType { get; set; }
        public Int32 UserContext { get; set; }
        public string ProductCode { get; set; }
        public bool ProductCodeLocked { get; set; }
        /// <summary>
        /// Neither serialization writes Installable, DealerPrice, PlannedInstallerID,
        /// PlannedInstallerName or LineItemInstallLineModificationList. An instance loaded from XML
        /// or binary keeps whatever these held before the load, which on a new instance is null,
        /// zero or Guid.Empty.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.Installable Installable { get; set; }
        public decimal DealerPrice { get; set; }
        public Guid PlannedInstallerID { get; set; }
        public String PlannedInstallerName { get; set; }
        public List<LineItemInstallLineModification> LineItemInstallLineModificationList { get; set; }
        public string LineNotes { get; set; }
        public ScheduledStatus ManufacturingStatus { get; set; }
        public double Weight { get; set; }
        public string GetSerialization()
        {
            StringBuilder sbXmlString = new StringBuilder();
            // Each call builds a standalone string, and QuoteInformation inserts it unchanged
            // inside its LineItems element.
            XmlWriter xwXML = XmlWriter.Create (sbXmlString, XmlSettingHelper.GetSettings ());
            xwXML.WriteStartElement ("LineItemInformation");

            xwXML.WriteStartElement("LineItemID");
            xwXML.WriteString(LineItemID.ToString());
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("LineItemNumber");
            xwXML.WriteString(LineItemNumber);
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("Quantity");
            // The invariant culture fixes the decimal point, so 2.5 is written as "2.5" even under
            // a culture that uses a comma. The loader parses it with the same culture.
            xwXML.WriteString(Quantity.ToString(CultureInfo.InvariantCulture));
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("Description");
            xwXML.WriteString(Description);
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("ServiceType");
            // A null ServiceType is written as the integer of AppointmentType.AdHoc, so the XML
            // form cannot carry null and reloads as AdHoc. The binary form keeps null through its
            // presence flag.
            xwXML.WriteString((Convert.ToInt32(ServiceType ?? AppointmentType.AdHoc)).ToString());
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("UserContext");
            xwXML.WriteString(UserContext.ToString());
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("ProductCode");
            xwXML.WriteString(ProductCode);
            xwXML.WriteEndElement();

            xwXML.WriteStartElement("ProductCodeLocked");
            // bool.ToString writes "True" or "False", which Convert.ToBoolean in the loader reads
            // back.
            xwXML.WriteString(ProductCodeLocked.ToString());
            xwXML.WriteEndElement();

            // LineNotes is left out when it is null or empty. The loader then never assigns the
            // property, so on a fresh instance it stays null.
            if (!string.IsNullOrEmpty(LineNotes))
            {
                xwXML.WriteStartElement("LineNotes");
                xwXML.WriteString(LineNotes);
                xwXML.WriteEndElement();
            }
            xwXML.WriteStartElement("ManufacturingStatus");
            xwXML.WriteString((Convert.ToInt32(ManufacturingStatus)).ToString());
            xwXML.WriteEndElement();

            // Weight is stored under the element name ProductWeight, and the loader looks for that
            // same name.
            xwXML.WriteStartElement("ProductWeight");
            xwXML.WriteString(Weight.ToString(CultureInfo.InvariantCulture));
            xwXML.WriteEndElement();

            xwXML.WriteEndElement();
            xwXML.Flush();
            xwXML.Close();
            return sbXmlString.ToString();
        }

        /// <summary>
        /// Parses the whole string before handing its root element to the node overload, so
        /// malformed XML throws before any property is set.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Looks up each child element by name, and a missing element leaves its property unchanged
        /// rather than reset. A malformed value throws from the Guid constructor or a Convert call
        /// partway through, with earlier properties already assigned. Enums are cast from integers
        /// without a range check, so "99" loads as an undefined ScheduledStatus.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode xmlMember = node.SelectSingleNode("LineItemID");
            if (xmlMember != null)
            {
                LineItemID = new Guid(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("LineItemNumber");
            if (xmlMember != null)
            {
                LineItemNumber = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("Quantity");
            if (xmlMember != null)
            {
                Quantity = Convert.ToDecimal(xmlMember.InnerText, CultureInfo.InvariantCulture);
            }
            xmlMember = node.SelectSingleNode("Description");
            if (xmlMember != null)
            {
                Description = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ServiceType");
            if (xmlMember != null)
            {
                ServiceType = (AppointmentType) Convert.ToInt32 (xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("UserContext");
            if (xmlMember != null)
            {
                UserContext = Convert.ToInt32(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("ProductCode");
            if (xmlMember != null)
            {
                ProductCode = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ProductCodeLocked");
            if (xmlMember != null)
            {
                ProductCodeLocked = Convert.ToBoolean( xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("LineNotes");
            if (xmlMember != null)
            {
                LineNotes = xmlMember.InnerText;
            }
            xmlMember = node.SelectSingleNode("ManufacturingStatus");
            if (xmlMember != null)
            {
                ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(xmlMember.InnerText);
            }
            xmlMember = node.SelectSingleNode("ProductWeight");
            if (xmlMember != null)
            {
                Weight = Convert.ToDouble(xmlMember.InnerText, CultureInfo.InvariantCulture);
            }
        }

        /// <summary>
        /// Writes the fields in a fixed sequence that LoadBinarySerialization reads back one for
        /// one. The nullable ServiceType is written as a boolean flag, followed by its integer only
        /// when the flag is true.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(LineItemID);
            writer.Write(LineItemNumber);
            writer.WriteOptimized(Quantity);
            writer.Write(Description);
            if(ServiceType != null)
            {
                writer.Write(true);
                writer.WriteOptimized((int)ServiceType.Value);
            }
            else
            {
                writer.Write(false);
            }
            writer.WriteOptimized(UserContext);
            writer.Write(ProductCode);
            writer.Write(ProductCodeLocked);
            writer.Write(LineNotes);
            writer.WriteOptimized((int)ManufacturingStatus);
            writer.Write(Weight);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Must read in exactly the order GetBinarySerialization writes. A version other than
        /// m_iBinarySerializeVersion throws before any field is assigned.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 iSerializeVersion = reader.ReadOptimizedInt16();
            if (iSerializeVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            LineItemID = reader.ReadOptimizedGuid();
            LineItemNumber = reader.ReadString();
            Quantity = reader.ReadOptimizedDecimal();
            Description = reader.ReadString();
            // When the flag is false, ServiceType is not assigned and keeps its current value,
            // which is null on a fresh instance.
            if(reader.ReadBoolean ())
            {
                ServiceType = (AppointmentType)reader.ReadOptimizedInt32();
            }
            UserContext = reader.ReadOptimizedInt32();
            ProductCode = reader.ReadString();
            ProductCodeLocked = reader.ReadBoolean();
            LineNotes = reader.ReadString();
            ManufacturingStatus = (ScheduledStatus)reader.ReadOptimizedInt32();
            Weight = reader.ReadDouble();
            // Only a call with CalledFromParent false closes the reader, leaving it open for a
            // caller that reads further records from the same stream.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}
