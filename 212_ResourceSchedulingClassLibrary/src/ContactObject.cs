/*
 * Extends a scheduling-library contact with a contact type and a list of dates on which the
 * contact is unavailable, and converts it to and from XML and a binary stream. The XML form holds
 * ID, the three names, the type and the dates, but not Email; the binary form also carries Email.
 * The binary overloads funnel into the two-argument versions. They pass CalledFromParent as true
 * when the caller supplies the writer or reader, and false when one is created here. XML loading
 * appends dates to the existing list, whereas binary loading replaces the list.
 */
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace ResourceSchedulingClassLibrary
{
    public class ContactObject : MindFusion.Scheduling.Contact, ZALDETIA.CommonLibrary.IWTSBinarySerialization
    {
        /// <summary>
        /// Starts as an empty list. The property hands out this same list object, so callers who
        /// change it change the contact.
        /// </summary>
        private List<DateTime> m_alUnavailableDates = new List<DateTime>();
        private ContactType m_eContactType;
        /// <summary>
        /// Written first in the binary form and checked on load; a mismatch throws.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Default constructor
        /// </summary>
        public ContactObject() : base()
        {
        }

        #region Properties
        /// <summary>
        /// The getter returns the live list rather than a copy. Assigning null makes
        /// GetSerialization throw when it loops over the dates.
        /// </summary>
        public List<DateTime> UnavailableDates
        {
            get { return m_alUnavailableDates; }
            set { m_alUnavailableDates = value; }
        }

        public ContactType ContactType
        {
            get { return m_eContactType; }
            set { m_eContactType = value; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Returns an XML serializaed object
        /// </summary>
        /// <returns>serialized string of object</returns>
        public string GetSerialization()
        {
            // Every element is written on each call, even when its value is empty, unlike
            // AppointmentSearchFilter, which leaves unset criteria out.
            StringBuilder sbAppointmentObject = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(sbAppointmentObject, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            xmlWriter.WriteStartElement("ContactObject");
            xmlWriter.WriteStartElement("ID");
            xmlWriter.WriteString(Id.ToString());
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("Name");
            xmlWriter.WriteString(Name);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("FirstName");
            xmlWriter.WriteString(FirstName);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("LastName");
            xmlWriter.WriteString(LastName);
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("ContactType");
            // The contact type is stored as its integer value.
            xmlWriter.WriteString(Convert.ToInt32(m_eContactType).ToString());
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("UnavailableDates");
            foreach (DateTime dt in m_alUnavailableDates)
            {
                xmlWriter.WriteStartElement("UnavailableDate");
                // Each date is written as a separate child element in invariant-culture form,
                // which keeps whole seconds only.
                xmlWriter.WriteString(dt.ToString(CultureInfo.InvariantCulture));
                xmlWriter.WriteEndElement();
            }
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();

            return sbAppointmentObject.ToString();
        }

        /// <summary>
        /// Loads xml serialized object to object
        /// </summary>
        /// <param name="serialization">serialized object</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads xml serialized object to object
        /// </summary>
        /// <param name="node">reference to serialized data</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode parsedNode = node.SelectSingleNode("ID");
            if (parsedNode != null)
                Id = parsedNode.InnerText;

            parsedNode = node.SelectSingleNode("Name");
            if (parsedNode != null)
                Name = parsedNode.InnerText;

            parsedNode = node.SelectSingleNode("FirstName");
            if (parsedNode != null)
                FirstName = parsedNode.InnerText;

            parsedNode = node.SelectSingleNode("LastName");
            if (parsedNode != null)
                LastName = parsedNode.InnerText;

            int iResult = 0;
            parsedNode = node.SelectSingleNode("ContactType");
            // TryParse means non-numeric ContactType text is ignored and the current type is kept,
            // whereas a bad date further down throws.
            if (parsedNode != null)
                if (int.TryParse(parsedNode.InnerText, out iResult))
                    m_eContactType = (ResourceSchedulingClassLibrary.ContactType)iResult;

            parsedNode = node.SelectSingleNode("UnavailableDates");
            if (parsedNode != null)
            {
                // Parsed dates are added to the existing list without clearing it first, so
                // loading the same XML twice onto one contact doubles every date.
                // Convert.ToDateTime throws FormatException on bad text.
                XmlNodeList nodeList = parsedNode.SelectNodes("UnavailableDate");
                foreach (XmlNode childNode in nodeList)
                {
                    DateTime dt = Convert.ToDateTime(childNode.InnerText, CultureInfo.InvariantCulture);
                    m_alUnavailableDates.Add(dt);
                }
            }
        }
        #endregion

        #region WeltaRia.WebCommon.IBinarySerialization
        /// <summary>
        /// Builds a binary serialized object
        /// </summary>
        /// <returns>binary serialized object</returns>
        public virtual byte[] GetBinarySerialization()
        {
            // Creates a fresh writer owned by this call, so CalledFromParent is false.
            return GetBinarySerialization(new SerializationWriter(), false);
        }

        /// <summary>
        /// Builds a binary serialized object
        /// </summary>
        /// <param name="writer">binary serialized writer object</param>
        /// <returns>binary serialized object</returns>
        public virtual byte[] GetBinarySerialization(SerializationWriter writer)
        {
            // Uses a writer supplied by an enclosing object, so CalledFromParent is true.
            return GetBinarySerialization(writer, true);
        }

        /// <summary>
        /// Builds a binary serialized object
        /// </summary>
        /// <param name="writer">binary serialized writer object</param>
        /// <param name="CalledFromParent">indicates if it was called from parent object</param>
        /// <returns>binary serialized object</returns>
        public virtual byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // LoadBinarySerialization reads the fields in this same order, so any change must be
            // made in both methods.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Id);
            writer.Write(Name);
            writer.Write(FirstName);
            writer.Write(LastName);
            // Email is carried only in the binary form; the XML methods neither write nor read it.
            writer.Write(Email);
            writer.WriteOptimized((int)m_eContactType);
            writer.Write(m_alUnavailableDates);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads binary serialized object into object
        /// </summary>
        /// <param name="reader">reference to parent serialized reader</param>
        public virtual void LoadBinarySerialization(SerializationReader reader)
        {
            // Uses a reader supplied by an enclosing object, so the reader is not closed
            // afterwards.
            LoadBinarySerialization(reader, true);
        }

        /// <summary>
        /// Loads binary serialized object into object
        /// </summary>
        /// <param name="data">reference to serialized data</param>
        public virtual void LoadBinarySerialization(byte[] data)
        {
            // Wraps the bytes in a reader owned by this call, so the reader is closed when loading
            // finishes.
            LoadBinarySerialization(new SerializationReader(data), false);
        }

        /// <summary>
        /// Loads binary serialized object into object
        /// </summary>
        /// <param name="reader">reference to serialized reader</param>
        /// <param name="CalledFromParent">indicates if it was called from parent object</param>
        public virtual void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            Id = reader.ReadString();
            Name = reader.ReadString();
            FirstName = reader.ReadString();
            LastName = reader.ReadString();
            Email = reader.ReadString();
            m_eContactType = (ResourceSchedulingClassLibrary.ContactType)reader.ReadOptimizedInt32();
            // Replaces the list object rather than filling the old one, so a list obtained earlier
            // from UnavailableDates no longer reflects this contact.
            m_alUnavailableDates = reader.ReadList<DateTime>();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
}
