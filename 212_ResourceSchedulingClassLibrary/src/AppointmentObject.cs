/*
 * Extends the scheduling library's Appointment with business data: type, status, confirmation,
 * completion, cancellation, creator and a linked service. It round-trips all of this through an
 * XML form and a versioned binary form. Setting Type, Status or ConfirmationDate through their
 * properties asks AppointmentStyle.GetStyle to recompute the shared Style from the current values.
 * Both loaders write Status and Type straight to their fields and rebuild Style once, after all
 * three values are in place. The binary writer and reader must list the fields in the same order
 * and with the same encodings.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Xml;
using MindFusion.Scheduling;
using ZALDETIA.CommonLibrary;

namespace ResourceSchedulingClassLibrary
{
    public class AppointmentObject : Appointment, IWTSBinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;	//if the serialize version ever changes, we can increment this value and additional work can be handled when the serialized is loaded.
        private DateTime m_dtConfirmationDate;
        /// <summary>
        /// Assigning these two fields directly, as the loaders do, leaves Style untouched; only the
        /// property setters rebuild it.
        /// </summary>
        private AppointmentType m_eType;
        private AppointmentStatus m_eStatus;
        private ServiceInformation m_oService;

        #region Public interface
        public Guid ConfirmedByUserID
        {
            get;
            set;
        }

        /// <summary>
        /// Affects the style only while Status is Confirmed. DateTime.MinValue means "not
        /// confirmed" both to the style rule and to the XML writer, which then leaves the element
        /// out.
        /// </summary>
        public DateTime ConfirmationDate
        {
            get { return m_dtConfirmationDate; }
            set
            {
                m_dtConfirmationDate = value;
                Style = AppointmentStyle.GetStyle(this);
            }
        }
        public ServiceInformation Service
        {
            get { return m_oService; }
            set { m_oService = value; }
        }
        public AppointmentType Type
        {
            get { return m_eType; }
            set
            {
                m_eType = value;
                Style = AppointmentStyle.GetStyle(this);
            }
        }

        public AppointmentStatus Status
        {
            get
            {
                return m_eStatus;
            }
            set
            {
                m_eStatus = value;
                Style = AppointmentStyle.GetStyle(this);
            }
        }

        /// <summary>
        /// Returns string.Empty when there is no service or no quote. Otherwise it joins the ship
        /// name and up to three address lines with Environment.NewLine, skipping null or empty
        /// parts. A "City, State  Zip" line (two spaces before the zip) is added only when all
        /// three are non-empty. Example: name "A", address1 "B", city "C", state "D" and an empty
        /// zip give "A" + NewLine + "B". An empty name with a non-empty address starts the result
        /// with a line break.
        /// </summary>
        public string ShippingLocation
        {
            get
            {
                QuoteInformation oQuote = null;
                if (Service != null)
                    oQuote = Service.Quote;
                if (oQuote != null)
                {
                    string sTemp = string.Empty;
                    if(!string.IsNullOrEmpty(oQuote.ShipName))
                    {
                        sTemp += oQuote.ShipName;
                    }
                    if (!string.IsNullOrEmpty(oQuote.ShipAddress1))
                    {
                        sTemp += Environment.NewLine + oQuote.ShipAddress1;
                    }
                    if (!string.IsNullOrEmpty(oQuote.ShipAddress2))
                    {
                        sTemp += Environment.NewLine + oQuote.ShipAddress2;
                    }
                    if (!string.IsNullOrEmpty(oQuote.ShipAddress3))
                    {
                        sTemp += Environment.NewLine + oQuote.ShipAddress3;
                    }
                    if (!string.IsNullOrEmpty(oQuote.ShipCity))
                    {
                        if (!string.IsNullOrEmpty(oQuote.ShipState))
                        {
                            if (!string.IsNullOrEmpty(oQuote.ShipZip))
                            {
                                sTemp += Environment.NewLine + oQuote.ShipCity + ", " + oQuote.ShipState + "  " + oQuote.ShipZip;
                            }
                        }
                    }
                    return sTemp;
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// Client name and ship phone go on separate lines, with the same empty handling as
        /// ShippingLocation; an empty name with a phone yields a leading break.
        /// </summary>
        public string ContactInfo
        {
            get
            {
                QuoteInformation oQuote = null;
                if (Service != null)
                    oQuote = Service.Quote;
                if (oQuote != null)
                {
                    string sTemp = string.Empty;
                    if(!string.IsNullOrEmpty(oQuote.ClientName))
                    {
                        sTemp += oQuote.ClientName;
                    }
                    if (!string.IsNullOrEmpty(oQuote.ShipPhone))
                    {
                        sTemp += Environment.NewLine + oQuote.ShipPhone;
                    }
                    return sTemp;
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        public CancellationInformation CancellationInformation
        {
            get;
            set;
        }

        public Guid CompletedByUserID
        {
            get;
            set;
        }

        public int QuoteWFTaskID
        {
            get;
            set;
        }

        public DateTime CompletionDate
        {
            get;
            set;
        }

        public DateTime CreationDate
        {
            get;
            set;
        }

        public Guid CreatedByUserID
        {
            get;
            set;
        }
        /// <summary>
        /// QuoteWFTaskID starts at -1, the value the XML writer treats as unset. The dates and
        /// CreatedByUserID keep MinValue and Guid.Empty, which the writer also omits.
        /// </summary>
        public AppointmentObject():base()
        {
            CancellationInformation = null;
            m_oService = null;
            CompletedByUserID = Guid.Empty;
            ConfirmedByUserID = Guid.Empty;
            QuoteWFTaskID = -1;
        }
        #endregion

        #region Actual implementations for the Serialization
        /// <summary>
        /// Writes one AppointmentObject element: fixed children first, then optional ones. Start
        /// and end times use the invariant general format, which holds whole seconds only, so
        /// fractions of a second are not restored on load. Status and Type are written as integers.
        /// Service, each contact and the cancellation data are embedded as raw XML produced by
        /// their own GetSerialization.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("AppointmentObject");

            writer.WriteStartElement("ID");
            writer.WriteString(this.Id);
            writer.WriteEndElement();

            writer.WriteStartElement("Subject");
            writer.WriteString(this.Subject);
            writer.WriteEndElement();

            writer.WriteStartElement("Details");
            writer.WriteString(this.Details);
            writer.WriteEndElement();

            writer.WriteStartElement("StartTime");
            writer.WriteString(this.StartTime.ToString(System.Globalization.CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("EndTime");
            writer.WriteString(this.EndTime.ToString(System.Globalization.CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("Status");
            writer.WriteString(Convert.ToInt32(this.m_eStatus).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Type");
            writer.WriteString(Convert.ToInt32(this.m_eType).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ConfirmedByUserID");
            writer.WriteString(ConfirmedByUserID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("CompletedByUserID");
            writer.WriteString(CompletedByUserID.ToString());
            writer.WriteEndElement();

            // WriteRaw inserts the nested text without checking it, so the whole result loads only
            // if that text is well-formed XML.
            if (this.Service != null)
                writer.WriteRaw(Service.GetSerialization());

            writer.WriteStartElement("Contacts");
            foreach (ContactObject contact in this.Contacts)
            {
                writer.WriteRaw(contact.GetSerialization());
            }
            writer.WriteEndElement();

            if (this.CancellationInformation != null)
            {
                writer.WriteRaw(this.CancellationInformation.GetSerialization());
            }

            // Each of the following elements is omitted at its default (-1, DateTime.MinValue,
            // Guid.Empty). LoadSerialization then leaves the matching property unchanged.
            if (QuoteWFTaskID > -1)
            {
                writer.WriteStartElement("QuoteWFTaskID");
                writer.WriteString(QuoteWFTaskID.ToString());
                writer.WriteEndElement();
            }

            if (this.CompletionDate != DateTime.MinValue)
            {
                writer.WriteStartElement("CompletionDate");
                writer.WriteString(this.CompletionDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (this.ConfirmationDate != DateTime.MinValue)
            {
                writer.WriteStartElement("ConfirmationDate");
                writer.WriteString(this.ConfirmationDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }
            if (this.CreationDate != DateTime.MinValue)
            {
                writer.WriteStartElement("CreationDate");
                writer.WriteString(this.CreationDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }
            if(this.CreatedByUserID != Guid.Empty)
            {
                writer.WriteStartElement("CreatedByUserID");
                writer.WriteString(this.CreatedByUserID.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            
            // The writer is closed before the builder is read, so the closing tags are in the
            // returned text.
            writer.Flush();
            writer.Close();
            return builder.ToString();
        }

        /// <summary>
        /// Parses the string and passes its root element to the node overload; malformed XML throws
        /// from LoadXml.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(serialization);
            this.LoadSerialization(document.DocumentElement);
        }
        /// <summary>
        /// Each element is looked up by name directly under node and applied only if present, so
        /// missing elements keep the current values. Malformed Guid, number or date text throws.
        /// Contacts are added to the existing collection without clearing it first.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode temp;
            temp = node.SelectSingleNode("ID");
            if (temp != null)
                this.Id = temp.InnerText;

            temp = node.SelectSingleNode("Subject");
            if (temp != null)
                this.Subject = temp.InnerText;

            temp = node.SelectSingleNode("Details");
            if (temp != null)
                this.Details = temp.InnerText;

            temp = node.SelectSingleNode("StartTime");
            if (temp != null)
                this.StartTime = Convert.ToDateTime(temp.InnerText, System.Globalization.CultureInfo.InvariantCulture);

            temp = node.SelectSingleNode("EndTime");
            if (temp != null)
                this.EndTime = Convert.ToDateTime(temp.InnerText, System.Globalization.CultureInfo.InvariantCulture);

            temp = node.SelectSingleNode("Status");
            // Status and type go to the fields directly, so Style is not rebuilt here; the
            // ConfirmationDate block further down rebuilds it, whether or not that element
            // exists.
            if (temp != null)
                this.m_eStatus = (AppointmentStatus)Convert.ToInt32(temp.InnerText);

            temp = node.SelectSingleNode("Type");
            if (temp != null)
                this.m_eType = (AppointmentType)Convert.ToInt32(temp.InnerText);

            temp = node.SelectSingleNode("CompletedByUserID");
            if (temp != null)
                this.CompletedByUserID = new Guid(temp.InnerText);

            temp = node.SelectSingleNode("ConfirmedByUserID");
            if (temp != null)
                this.ConfirmedByUserID = new Guid(temp.InnerText);

            temp = node.SelectSingleNode("ServiceInformation");
            if (temp != null)
            {
                ServiceInformation oServiceInformation = new ServiceInformation();
                oServiceInformation.LoadSerialization(temp);
                this.m_oService = oServiceInformation;
            }

            temp = node.SelectSingleNode("Contacts");
            if (temp != null)
            {
                foreach (XmlNode oXmlContact in temp.SelectNodes("ContactObject"))
                {
                    ContactObject oContact = new ContactObject();
                    oContact.LoadSerialization(oXmlContact);
                    this.Contacts.Add(oContact);
                }
            }

            // This name matches the root element written by
            // CancellationInformation.GetSerialization.
            temp = node.SelectSingleNode("CancellationInfo");
            if (temp != null)
            {
                CancellationInformation oCancellation = new CancellationInformation();
                oCancellation.LoadSerialization(temp);
                this.CancellationInformation = oCancellation;
            }
            temp = node.SelectSingleNode("QuoteWFTaskID");
            if (temp != null)
                this.QuoteWFTaskID = Convert.ToInt32(temp.InnerText);

            temp = node.SelectSingleNode("CompletionDate");
            if (temp != null)
                this.CompletionDate = Convert.ToDateTime(temp.InnerText, System.Globalization.CultureInfo.InvariantCulture);

            temp = node.SelectSingleNode("ConfirmationDate");
            if (temp != null)
                this.ConfirmationDate = Convert.ToDateTime(temp.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            else
                Style = AppointmentStyle.GetStyle(this);

            temp = node.SelectSingleNode("CreationDate");
            if (temp != null)
                this.CreationDate = Convert.ToDateTime(temp.InnerText, System.Globalization.CultureInfo.InvariantCulture);

            temp = node.SelectSingleNode("CreatedByUserID");
            if(temp!=null)
                this.CreatedByUserID = new Guid(temp.InnerText);
        }

        #region IWTSBinarySerialization Members

        /// <summary>
        /// The parameterless overload creates a fresh writer and passes CalledFromParent false. The
        /// writer overload passes true, for when this object is written into a stream owned by a
        /// parent. Both reach the three-argument method, which forwards the flag to
        /// SerializationWriter.ReturnData.
        /// </summary>
        public virtual byte[] GetBinarySerialization()
        {
            return GetBinarySerialization(new WeltaRia.WebCommon.SerializationWriter(), false);
        }

        public virtual byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer)
        {
            return GetBinarySerialization(writer, true);
        }

        public virtual byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // Order: version, id, subject, details, start, end, status, type, completed-by,
            // confirmed-by, cancellation flag and data, service flag and data, contact count and
            // contacts, task id, three dates, created-by. LoadBinarySerialization reads in exactly
            // this order, so adding, removing or moving a field here needs the same change there
            // and a new version value.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.Id);

            writer.Write(this.Subject);

            writer.Write(this.Details);

            writer.Write(this.StartTime);

            writer.Write(this.EndTime);

            writer.WriteOptimized((int)this.m_eStatus);

            writer.WriteOptimized((int)this.m_eType);

            writer.WriteOptimized(this.CompletedByUserID);

            writer.WriteOptimized(this.ConfirmedByUserID);

            // A boolean comes before each optional child, so the reader knows whether child data
            // follows; a null child writes only false.
            if (this.CancellationInformation != null)
            {
                writer.Write(true);
                this.CancellationInformation.GetBinarySerialization(writer);
            }
            else
            {
                writer.Write(false);
            }

            if (this.Service != null)
            {
                writer.Write(true);
                this.Service.GetBinarySerialization(writer);
            }
            else
            {
                writer.Write(false);
            }


            writer.WriteOptimized(this.Contacts.Count);

            // Each entry is written through a fresh ContactObject that carries only Id, FirstName,
            // LastName, Name and Email. This lets plain Contact entries be written, but other data
            // held by the original entries does not reach the stream.
            foreach (Contact Contact in this.Contacts)
            {
                ContactObject contact = new ContactObject();
                contact.Id = Contact.Id;
                contact.FirstName = Contact.FirstName;
                contact.LastName = Contact.LastName;
                contact.Name = Contact.Name;
                contact.Email = Contact.Email;
                contact.GetBinarySerialization(writer);
            }

            writer.WriteOptimized(this.QuoteWFTaskID);
            writer.Write(this.CompletionDate);
            writer.Write(this.ConfirmationDate);
            writer.Write(this.CreationDate);
            writer.WriteOptimized(this.CreatedByUserID);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Throws on a version mismatch before changing any field. Loaded contacts are appended to
        /// the existing collection.
        /// </summary>
        public virtual void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            this.Id = reader.ReadString();

            this.Subject = reader.ReadString();

            this.Details = reader.ReadString();

            this.StartTime = reader.ReadDateTime();

            this.EndTime = reader.ReadDateTime();

            // Status and Type go straight to their fields. ConfirmationDate is set through its
            // property further down, which rebuilds Style after all three are loaded.
            this.m_eStatus = (AppointmentStatus)reader.ReadOptimizedInt32();

            this.m_eType = (AppointmentType)reader.ReadOptimizedInt32();

            this.CompletedByUserID = reader.ReadOptimizedGuid();
            this.ConfirmedByUserID = reader.ReadOptimizedGuid();

            if (reader.ReadBoolean())
            {
                CancellationInformation = new CancellationInformation();
                this.CancellationInformation.LoadBinarySerialization(reader);
            }

            if (reader.ReadBoolean())
            {
                this.m_oService = new ServiceInformation();
                this.m_oService.LoadBinarySerialization(reader);
            }

            int ContactCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < ContactCount; i++)
            {
                ContactObject oContact = (ContactObject)Activator.CreateInstance(typeof(ContactObject));
                oContact.LoadBinarySerialization(reader);
                this.Contacts.Add(oContact);
            }

            this.QuoteWFTaskID = reader.ReadOptimizedInt32();
            this.CompletionDate = reader.ReadDateTime();
            this.ConfirmationDate = reader.ReadDateTime();
            this.CreationDate = reader.ReadDateTime();
            this.CreatedByUserID = reader.ReadOptimizedGuid();
        }

        public virtual void LoadBinarySerialization(Byte[] data)
        {
            this.LoadBinarySerialization(new WeltaRia.WebCommon.SerializationReader(data));
        }
        #endregion
        #endregion
    }
}
