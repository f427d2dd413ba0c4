/*
 * Records why, when and by whom an appointment was cancelled. It stores this as XML under a
 * CancellationInfo element or in a versioned binary form. AppointmentObject embeds the XML as raw
 * text, finds it again by that element name, and passes its own writer and reader to the binary
 * form. The XML and binary forms list the fields in different orders, so each writer-reader pair
 * must be kept in step on its own.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Text;
using System.Xml;
using System.IO;

namespace ResourceSchedulingClassLibrary
{
    // added to track the cancellations of an appointment, where it came from, and when it was done, 
    // but more importantly the reason why behind it all. 
    public class CancellationInformation : ZALDETIA.CommonLibrary.WELLERIABinarySerialization
    {
        private int m_iCancellationReasonID;
        private string m_sCancellationReason;
        private string m_sCancellationNotes;
        private Guid m_gUserID;
        private string m_sCancellationUserName;
        private DateTime m_dtCancellationDate;
        private const short m_iBinarySerializeVersion = 1;	//if the serialize version ever changes, we can increment this value and additional work can be handled when the serialization is loaded

        public CancellationInformation()
        {
        }

        public int ReasonID
        {
            get { return m_iCancellationReasonID; }
            set { m_iCancellationReasonID = value; }
        }

        public string Reason
        {
            get { return m_sCancellationReason; }
            set { m_sCancellationReason = value; }
        }

        public string Notes
        {
            get { return m_sCancellationNotes; }
            set { m_sCancellationNotes = value; }
        }

        public Guid UserID
        {
            get { return m_gUserID; }
            set { m_gUserID = value; }
        }

        public string UserName
        {
            get { return m_sCancellationUserName; }
            set { m_sCancellationUserName = value; }
        }
        public DateTime Date
        {
            get { return m_dtCancellationDate; }
            set { m_dtCancellationDate = value; }
        }
        /// <summary>
        /// Every field is written, even at its default. The date uses the invariant general format,
        /// which keeps whole seconds only. The root name must stay CancellationInfo, because
        /// AppointmentObject's loader looks for it.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("CancellationInfo");

            writer.WriteStartElement("ReasonID");
            writer.WriteString(this.m_iCancellationReasonID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Reason");
            writer.WriteString(this.m_sCancellationReason);
            writer.WriteEndElement();

            writer.WriteStartElement("Notes");
            writer.WriteString(this.m_sCancellationNotes);
            writer.WriteEndElement();

            writer.WriteStartElement("Date");
            writer.WriteString(this.m_dtCancellationDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("UserID");
            writer.WriteString(this.m_gUserID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("UserName");
            writer.WriteString(this.m_sCancellationUserName);
            writer.WriteEndElement();

            writer.WriteEndElement();
            
            writer.Flush();
            writer.Close();
            return builder.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(serialization);
            this.LoadSerialization(document.DocumentElement);
        }
        /// <summary>
        /// Missing elements leave fields unchanged. ReasonID uses TryParse, so non-numeric text
        /// sets it to 0 without throwing, while malformed Date or UserID text throws.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode temp = node.SelectSingleNode("ReasonID");
            if (temp != null)
                int.TryParse(temp.InnerText, out this.m_iCancellationReasonID);
            
            temp = node.SelectSingleNode("Reason");
            if (temp != null)
                this.m_sCancellationReason = temp.InnerText;

            temp = node.SelectSingleNode("Notes");
            if (temp != null)
                this.m_sCancellationNotes = temp.InnerText;

            temp = node.SelectSingleNode("Date");
            if (temp != null)
                this.m_dtCancellationDate = Convert.ToDateTime(temp.InnerText, System.Globalization.CultureInfo.InvariantCulture);

            temp = node.SelectSingleNode("UserID");
            if (temp != null)
                this.m_gUserID = new Guid(temp.InnerText);

            temp = node.SelectSingleNode("UserName");
            if (temp != null)
                this.m_sCancellationUserName = temp.InnerText;
        }
        #region Binary Serialization

        /// <summary>
        /// Order: version, reason id, user id, date, reason, user name, notes.
        /// LoadBinarySerialization must read in the same order; a different layout under the same
        /// version value would be misread.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.m_iCancellationReasonID);
            writer.WriteOptimized(this.m_gUserID);

            writer.Write(this.m_dtCancellationDate);

            writer.Write(this.m_sCancellationReason);

            writer.Write(this.m_sCancellationUserName);

            writer.Write(this.m_sCancellationNotes);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Throws before reading any field when the stored version differs.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            this.m_iCancellationReasonID = reader.ReadOptimizedInt32();
            this.m_gUserID = reader.ReadOptimizedGuid();

            this.m_dtCancellationDate = reader.ReadDateTime();

            this.m_sCancellationReason = reader.ReadString();

            this.m_sCancellationUserName = reader.ReadString();

            this.m_sCancellationNotes = reader.ReadString();

            // The reader is closed only when this object was read on its own; when a parent calls
            // this method, its later reads still need the reader open.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
}
