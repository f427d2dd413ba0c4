/*
 * Represents the link between a client, a client ship ID, a shipping calendar and a shipping
 * branch, with its own association ID and three change flags, and moves it through XML and binary
 * forms. On the XML side each association is written as a Record element, several are grouped
 * under a Records root, and the readers rebuild instances field by field, with missing optional
 * elements falling back to Guid.Empty or false. On the binary side a version number is written
 * first, then the five Guids and three flags in a fixed order that the reader must consume in the
 * same order after checking that version.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using WeltaRia.WebCommon;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
    public class ClientShippingCalendarAssociation : WELLERIABinarySerialization
    {
        #region Fields
        private Guid m_gAssociationID;
        private Guid m_gClientID;
        private Guid m_gClientShipID;
        private Guid m_gShippingCalendarID;
        private Guid m_gShippingBranchID;

        /// <summary>
        /// Written first in the binary form; LoadBinarySerialization throws when the stored number
        /// differs, so both sides must agree on it whenever the binary field list changes.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 2;
        #endregion

        #region Properties
        /// <summary>
        /// ClientID, ClientShipID and ID have no setters; only the constructors and the XML and
        /// binary loaders assign them.
        /// </summary>
        public Guid ClientID
        {
            get { return m_gClientID; }
        }

        public Guid ClientShipID
        {
            get { return m_gClientShipID; }
        }

        public Guid ShippingCalendarID
        {
            get { return m_gShippingCalendarID; }
            set { m_gShippingCalendarID = value; }
        }

        public Guid ShippingBranchID
        {
            get { return m_gShippingBranchID; }
            set { m_gShippingBranchID = value; }
        }

        public Guid ID
        {
            get { return m_gAssociationID; }
        }

        public bool WasDeleted { get; set; }

        public bool WasAltered { get; set; }

        public bool IsNew { get; set; }

        /// <summary>
        /// The hash joins the string forms of the calendar and branch Guids and hashes that text,
        /// so associations for the same calendar and branch hash alike whatever their client, ID or
        /// flags.
        /// </summary>
        public override int GetHashCode()
        {
            return (ShippingCalendarID.ToString() + ShippingBranchID.ToString()).GetHashCode();
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Gives the new association a freshly generated ID; the three flags start false.
        /// </summary>
        public ClientShippingCalendarAssociation(Guid gClientID, Guid gShippingCalendarID, Guid gShippingBranchID, Guid gClientShipID)
            : this(Guid.NewGuid(), gClientID, gShippingCalendarID, gShippingBranchID, gClientShipID)
        {
        }
        public ClientShippingCalendarAssociation(Guid associationID, Guid clientID, Guid shippingCalendarID, Guid shippingBranchID, Guid clientShipID)
        {
            m_gClientID = clientID;
            m_gClientShipID = clientShipID;
            m_gShippingCalendarID = shippingCalendarID;
            m_gShippingBranchID = shippingBranchID;
            m_gAssociationID = associationID;
        }
        
        #region Serialization

        /// <summary>
        /// Leaves every Guid as Guid.Empty and every flag false; the loaders create instances this
        /// way and then fill the fields.
        /// </summary>
        public ClientShippingCalendarAssociation() {}
        #endregion
        #endregion

        #region XML Serialization Methods
        /// <summary>
        /// ClientID goes out as an attribute of Record and the rest as child elements: Guids as
        /// their string form, and flags as bool.ToString() text such as True, which Boolean.Parse
        /// accepts on the way back.
        /// </summary>
        public void GetXMLSerialization(XmlWriter xmlWriter)
        {

            xmlWriter.WriteStartElement("Record");
                xmlWriter.WriteStartAttribute("ClientID");
                    xmlWriter.WriteValue(this.ClientID.ToString());
                xmlWriter.WriteEndAttribute();
                xmlWriter.WriteStartElement("ID");
                    xmlWriter.WriteValue(m_gAssociationID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShippingCalendarID");
                    xmlWriter.WriteValue(ShippingCalendarID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShippingBranchID");
                    xmlWriter.WriteValue(ShippingBranchID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ClientShipID");
                    xmlWriter.WriteValue(ClientShipID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("WasAltered");
                    xmlWriter.WriteValue(WasAltered.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("WasDeleted");
                    xmlWriter.WriteValue(WasDeleted.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("IsNew");
                    xmlWriter.WriteValue(IsNew.ToString());
                xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
        }

        /// <summary>
        /// Wraps every association in one Records element and returns the text. clientID and
        /// clientShipID are used only when the sequence is empty.
        /// </summary>
        public static string GetXMLSerializationForMultiple(IEnumerable<ClientShippingCalendarAssociation> associations, Guid clientID, Guid clientShipID)
        {
            System.Text.StringBuilder sb =
                       new System.Text.StringBuilder();
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            XmlWriter writer = XmlWriter.Create(sb, settings);
            writer.WriteStartElement("Records");

            foreach (ClientShippingCalendarAssociation association in associations)
            {
                association.GetXMLSerialization(writer);
            }
            // The sequence is enumerated a second time here. With no associations, a single Record
            // holding only the ClientID attribute and a ClientShipID element is written; read back
            // through LoadXmlSerializationForMultiple it yields one association with Guid.Empty
            // ID, calendar and branch, not an empty list.
            if (associations.Any() == false)
            {
                //Write up a record node with the client ID not related to any facility
                writer.WriteStartElement("Record");
                    writer.WriteStartAttribute("ClientID");
                        writer.WriteValue(clientID.ToString());
                    writer.WriteEndAttribute();
                writer.WriteStartElement("ClientShipID");
                    writer.WriteValue(clientShipID.ToString());
                writer.WriteEndElement();
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
            // Close flushes the writer into sb, so the text is read only after it.
            writer.Close();
            return sb.ToString();
        }


        /// <summary>
        /// Looks for a Record child directly under rootNode; for an XmlDocument that means the
        /// document element itself must be Record. A null node or no match leaves the instance
        /// unchanged.
        /// </summary>
        public void LoadXmlSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                XmlNode recordNode = rootNode.SelectSingleNode("Record");
                this.LoadXmlSerializationForRecordNode(recordNode);
            }
        }

        /// <summary>
        /// The ClientID attribute and the ClientShipID element are required and must hold Guid
        /// text; ID, calendar and branch default to Guid.Empty and the flags to false when their
        /// elements are missing. Example: the placeholder Record from
        /// GetXMLSerializationForMultiple loads with only ClientID and ClientShipID set.
        /// </summary>
        public void LoadXmlSerializationForRecordNode(XmlNode recordNode)
        {
            if (recordNode != null)
            {
                m_gClientID = new Guid(recordNode.Attributes["ClientID"].Value);
                m_gAssociationID = recordNode.SelectSingleNode("ID") != null ? new Guid(recordNode.SelectSingleNode("ID").FirstChild.Value) : Guid.Empty;
                m_gShippingCalendarID = recordNode.SelectSingleNode("ShippingCalendarID") != null ? new Guid(recordNode.SelectSingleNode("ShippingCalendarID").FirstChild.Value) : Guid.Empty;
                m_gShippingBranchID = recordNode.SelectSingleNode("ShippingBranchID") != null ? new Guid(recordNode.SelectSingleNode("ShippingBranchID").FirstChild.Value) : Guid.Empty;
                m_gClientShipID = new Guid(recordNode.SelectSingleNode("ClientShipID").FirstChild.Value);
                WasAltered = recordNode.SelectSingleNode("WasAltered") != null ? Boolean.Parse(recordNode.SelectSingleNode("WasAltered").FirstChild.Value) : false;
                WasDeleted = recordNode.SelectSingleNode("WasDeleted") != null ? Boolean.Parse(recordNode.SelectSingleNode("WasDeleted").FirstChild.Value) : false;
                IsNew = recordNode.SelectSingleNode("IsNew") != null ? Boolean.Parse(recordNode.SelectSingleNode("IsNew").FirstChild.Value) : false;
            }
        }


        /// <summary>
        /// Requires a Records document element and loads each Record child into a new instance, in
        /// document order.
        /// </summary>
        public static List<ClientShippingCalendarAssociation> LoadXmlSerializationForMultiple(String xml)
        {
            List<ClientShippingCalendarAssociation> associations = new List<ClientShippingCalendarAssociation>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNode parentNode = doc.SelectSingleNode("Records");

            foreach (XmlNode childNode in parentNode.SelectNodes("Record"))
            {
                ClientShippingCalendarAssociation association = new ClientShippingCalendarAssociation();
                association.LoadXmlSerializationForRecordNode(childNode);
                associations.Add(association);
            }

            return associations;
        }

        /// <summary>
        /// Null or empty text leaves the instance unchanged; otherwise the whole parsed document
        /// goes to the XmlNode overload.
        /// </summary>
        public void LoadXmlSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);
                LoadXmlSerialization(doc);
            }
        }
        #endregion

        #region Optimized Serialization
        /// <summary>
        /// Order here must match LoadBinarySerialization: version, ClientID, ID, calendar, branch,
        /// ClientShipID, then WasAltered, WasDeleted, IsNew.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_gClientID);
            writer.WriteOptimized(m_gAssociationID);
            writer.WriteOptimized(m_gShippingCalendarID);
            writer.WriteOptimized(m_gShippingBranchID);
            writer.WriteOptimized(m_gClientShipID);
            writer.Write(WasAltered);
            writer.Write(WasDeleted);
            writer.Write(IsNew);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Throws before reading any field when the stored version is not 2. The reader is closed
        /// only when this object is read on its own; with CalledFromParent true it stays open for
        /// the caller.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");
            m_gClientID = reader.ReadOptimizedGuid();
            m_gAssociationID = reader.ReadOptimizedGuid();
            m_gShippingCalendarID = reader.ReadOptimizedGuid();
            m_gShippingBranchID = reader.ReadOptimizedGuid();
            m_gClientShipID = reader.ReadOptimizedGuid();
            WasAltered = reader.ReadBoolean();
            WasDeleted = reader.ReadBoolean();
            IsNew = reader.ReadBoolean();
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
}
