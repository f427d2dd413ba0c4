/*
 * Describes a responsibility code: an ID, code, description, validity date range and an
 * order-management flag. It produces a display string, an XML element named ResponsibilityCode,
 * and a versioned binary form through the serialization base class. The binary form writes the
 * fields in a different order from the XML, so a change to either writer must be matched in its
 * own reader.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	public class ResponsibilityCode : WELLERIABinarySerialization
	{
        private int m_iID;
        private string m_sCode;
        private string m_sDescription;
        private DateTime m_dtStartDate;
        private DateTime m_dtEndDate;
        private bool m_AllowOnOrderMgmt;
        /// <summary>
        /// Written first in the binary form; LoadBinarySerialization throws if the stored version
        /// differs.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Order here is flag, end date, start date, ID, code, description, and
            // LoadBinarySerialization reads in that same order; ID uses the plain fixed-size
            // Write, so it is read back with ReadInt32.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(m_AllowOnOrderMgmt);
            writer.Write(m_dtEndDate);
            writer.Write(m_dtStartDate);
            writer.Write(m_iID);
            writer.Write(m_sCode);
            writer.Write(m_sDescription);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Read with ReadOptimizedInt16 to match WriteOptimized on a short, then widened to int
            // for the comparison.
            int iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion) 
            { 
                throw new Exception(SerializationReader.GetVersionMismatchMessage()); 
            }
            this.m_AllowOnOrderMgmt = reader.ReadBoolean();
            this.m_dtEndDate = reader.ReadDateTime();
            this.m_dtStartDate = reader.ReadDateTime();
            this.m_iID = reader.ReadInt32();
            this.m_sCode = reader.ReadString();
            this.m_sDescription = reader.ReadString();
            // The reader is closed only for a top-level load, when CalledFromParent is false.
            if (!CalledFromParent) { reader.Close(); }
        }

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }
        public string Code
        {
            get { return m_sCode; }
            set { m_sCode = value; }
        }
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }
        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }
        public DateTime EndDate
        {
            get { return m_dtEndDate; }
            set { m_dtEndDate = value; }
        }
        public bool AllowOnOrderMgmt
        {
            get { return m_AllowOnOrderMgmt; }
            set { m_AllowOnOrderMgmt = value; }
        }

		public override string ToString()
		{
			// Example: Code R1 with Description Freight gives "R1 - Freight"; a null or empty
			// description gives just the code, and the description is not trimmed.
			string name = this.m_sCode;
			if(this.m_sDescription != null && this.m_sDescription.Length > 0)
				name += " - " + this.m_sDescription;
			return name;
		}

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());	
			
			xw.WriteStartElement("ResponsibilityCode");
		
			xw.WriteStartElement("ID");
			xw.WriteString(this.ID.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("Code");
			// Code and Description are written through ToString, so both must be non-null before
			// serializing.
			xw.WriteString(this.Code.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("Description");
			xw.WriteString(this.Description.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("StartDate");
			// Dates use yyyy-MM-dd with the invariant culture, so the time of day is dropped and a
			// loaded date has a midnight time.
			xw.WriteString(this.StartDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)); 
			xw.WriteEndElement();

			xw.WriteStartElement("EndDate");
			xw.WriteString(this.EndDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)); 
			xw.WriteEndElement();	

			xw.WriteStartElement("AllowOnOrderMgmt");
			xw.WriteString(this.AllowOnOrderMgmt.ToString()); 
			xw.WriteEndElement();
	
			xw.WriteEndElement();
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			this.LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			// An optional CultureInfo child sets the culture for parsing the dates;
			// GetSerialization never writes one.
			System.IFormatProvider ci = System.Globalization.CultureInfo.InvariantCulture;
			XmlNode tmp = node.SelectSingleNode("CultureInfo");
			if (tmp != null)
			{
				ci = new System.Globalization.CultureInfo(tmp.InnerText, true);
			}

			// All elements other than CultureInfo are required: a missing one makes
			// SelectSingleNode return null and the InnerText access throw.
			tmp = node.SelectSingleNode("ID");
			this.m_iID = int.Parse(tmp.InnerText);

			tmp = node.SelectSingleNode("Code");
			this.m_sCode = tmp.InnerText;

			tmp = node.SelectSingleNode("Description");
			this.m_sDescription = tmp.InnerText;

			tmp = node.SelectSingleNode("StartDate");
			this.m_dtStartDate = System.DateTime.ParseExact(tmp.InnerText, "yyyy-MM-dd", ci);

			tmp = node.SelectSingleNode("EndDate");
			this.m_dtEndDate = System.DateTime.ParseExact(tmp.InnerText, "yyyy-MM-dd", ci);

			tmp = node.SelectSingleNode("AllowOnOrderMgmt");
			this.m_AllowOnOrderMgmt = System.Convert.ToBoolean(tmp.InnerText);
		}
	}
}
