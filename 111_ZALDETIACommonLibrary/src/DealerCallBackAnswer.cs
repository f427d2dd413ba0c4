using System;
using System.Text;
using System.Xml;
using System.IO;
using System.Globalization;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A dealer's answer to the call-back prompt and its click counts. It has an XML form that
    /// omits default values and a versioned binary form.
    /// </summary>
    public class DealerCallBackAnswer : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary stream and checked on load. Changing the field layout needs
        /// a new value here, or older data will be read in the wrong order.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        private int m_iDealerVendorID;
        private bool m_bAllowFENMEROCallBack;
        private DateTime m_dAllowFENMEROCallBackLastDate;
        private int m_iNumYesClicks;
        private int m_iNumNoClicks;

        /// <summary>
        /// Gets or sets the dealer vendor ID
        /// </summary>
        public int DealerVendorID
        {
            get { return m_iDealerVendorID; }
            set { m_iDealerVendorID = value; }
        }

        /// <summary>
        /// Gets or sets the allow FENMERO call back indicator
        /// </summary>
        public bool AllowFENMEROCallBack
        {
            get { return m_bAllowFENMEROCallBack; }
            set { m_bAllowFENMEROCallBack = value; }
        }

        /// <summary>
        /// Gets or sets the allow FENMERO call back date
        /// </summary>
        public DateTime AllowFENMEROCallBackLastDate
        {
            get { return m_dAllowFENMEROCallBackLastDate; }
            set { m_dAllowFENMEROCallBackLastDate = value; }
        }

        /// <summary>
        /// Gets or sets the num of yes clicks to call back
        /// </summary>
        public int NumYesClicks
        {
            get { return m_iNumYesClicks; }
            set { m_iNumYesClicks = value; }
        }

        /// <summary>
        /// Gets or sets the num of no clicks to call back
        /// </summary>
        public int NumNoClicks
        {
            get { return m_iNumNoClicks; }
            set { m_iNumNoClicks = value; }
        }

        /// <summary>
        /// Gets the xml serialization
        /// </summary>
        /// <returns>XML serialization</returns>
        public string GetSerialization()
        {
            StringBuilder xmlBuilder = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(xmlBuilder, XmlSettingHelper.GetSettings());
            IFormatProvider culture = CultureInfo.InvariantCulture;

            xml.WriteStartElement("DealerCallBackAnswer");

            // Zero, false and DateTime.MinValue are omitted from the XML. Loading into a fresh
            // instance gives the same defaults back, but loading into a used instance keeps the
            // old values for any missing element.
            if (this.DealerVendorID != 0)
            {
                xml.WriteStartElement("DealerVendorID");
                xml.WriteString(this.DealerVendorID.ToString());
                xml.WriteEndElement();
            }
            if (this.AllowFENMEROCallBack)
            {
                xml.WriteStartElement("AllowFENMEROCallBack");
                xml.WriteString(this.AllowFENMEROCallBack.ToString());
                xml.WriteEndElement();
            }
            if (this.AllowFENMEROCallBackLastDate != DateTime.MinValue)
            {
                xml.WriteStartElement("AllowFENMEROCallBackLastDate");
                // A fixed pattern in the invariant culture drops the milliseconds and
                // DateTimeKind. It must match the ParseExact pattern in LoadSerialization.
                xml.WriteString(this.AllowFENMEROCallBackLastDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                xml.WriteEndElement();
            }
            if (this.NumYesClicks != 0)
            {
                xml.WriteStartElement("NumYesClicks");
                xml.WriteString(this.NumYesClicks.ToString());
                xml.WriteEndElement();
            }
            if (this.NumNoClicks != 0)
            {
                xml.WriteStartElement("NumNoClicks");
                xml.WriteString(this.NumNoClicks.ToString());
                xml.WriteEndElement();
            }

            xml.WriteEndElement();
            xml.Flush();
            xml.Close();
            return xmlBuilder.ToString();
        }
        /// <summary>
        /// Uses a string containing valid xml to reset the values of the properties of this instance.
        /// </summary>
        /// <param name="serialization">Xml string containing the serialization to use.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDrawing = new XmlDocument();
            xmlDrawing.LoadXml(serialization);
            this.LoadSerialization((XmlNode)xmlDrawing.DocumentElement);
        }
        /// <summary>
        /// Uses an XmlNode to reset the values of the properties of this
        /// instance to the values contained within the node.
        /// </summary>
        /// <param name="node">XmlNode containing the serialization to use.</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode currentNode;
            IFormatProvider culture = CultureInfo.InvariantCulture;

            currentNode = node.SelectSingleNode("DealerVendorID");
            if (currentNode != null)
            {
                // A present but unparsable value sets the field to 0, because TryParse writes its
                // out argument even on failure.
                int.TryParse(currentNode.InnerText, out this.m_iDealerVendorID);
            }
            currentNode = node.SelectSingleNode("AllowFENMEROCallBack");
            if (currentNode != null)
            {
                bool.TryParse(currentNode.InnerText, out this.m_bAllowFENMEROCallBack);
            }
            currentNode = node.SelectSingleNode("AllowFENMEROCallBackLastDate");
            if (currentNode != null)
            {
                // Unlike the other fields, a malformed date throws a FormatException rather than
                // falling back to a default.
                this.m_dAllowFENMEROCallBackLastDate = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd HH:mm:ss", culture);
            }
            currentNode = node.SelectSingleNode("NumYesClicks");
            if (currentNode != null)
            {
                int.TryParse(currentNode.InnerText, out this.m_iNumYesClicks);
            }
            currentNode = node.SelectSingleNode("NumNoClicks");
            if (currentNode != null)
            {
                int.TryParse(currentNode.InnerText, out this.m_iNumNoClicks);
            }
        }
        /// <summary>
        /// Implementation of base abstract method to produce an array of
        /// binary bytes serializing the properties of this object instance.
        /// </summary>
        /// <param name="writer">SerializationWriter instance to use</param>
        /// <param name="CalledFromParent">Indicates if this is a partial or complete serialization</param>
        /// <returns>Array of byte containing the serialization</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The write order must match the read order in LoadBinarySerialization exactly.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.DealerVendorID);
            writer.Write(this.AllowFENMEROCallBack);
            writer.Write(this.AllowFENMEROCallBackLastDate);
            writer.WriteOptimized(this.NumYesClicks);
            writer.WriteOptimized(this.NumNoClicks);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        /// <summary>
        /// Implemention of base abstract method to load the properties of this
        /// object instance with values from the provided reader.
        /// </summary>
        /// <param name="reader">SerializationReader instance to use.</param>
        /// <param name="CalledFromParent">Indicates if this is a partial or complete serialization</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Data with any other version is rejected outright. No older layout is read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.DealerVendorID = reader.ReadOptimizedInt32();
            this.AllowFENMEROCallBack = reader.ReadBoolean();
            this.AllowFENMEROCallBackLastDate = reader.ReadDateTime();
            this.NumYesClicks = reader.ReadOptimizedInt32();
            this.NumNoClicks = reader.ReadOptimizedInt32();

            // The reader is closed only on a standalone load. A parent that passes its own reader
            // keeps it open to read the next objects.
            if (!CalledFromParent) reader.Close();
        }
    }
}
