/*
 * Records one timed custom-code operation, with a duration and up to five free-text values, and
 * converts it to and from an XML element. GetSerialization writes a CustomCodeInfo element holding
 * only the fields that differ from their defaults. LoadSerialization reads them back by child
 * name, so a field left at its default keeps whatever value the receiving object already had.
 * CustomCodeInfoList calls both methods for each item.
 */
using System;

using System.Globalization;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public class CustomCodeInfo
	{
		private string m_sOperation;
		public string Operation
		{
			get { return m_sOperation; }
			set { m_sOperation = value; }
		}
		private double m_dDuration;
		public double Duration
		{
			get { return m_dDuration; }
			set { m_dDuration = value; }
		}
		private string m_sAdditionalInfo01;
		public string AdditionalInfo01
		{
			get { return m_sAdditionalInfo01; }
			set { m_sAdditionalInfo01 = value; }
		}
        private string m_sAdditionalInfo02;
        public string AdditionalInfo02
        {
            get { return m_sAdditionalInfo02; }
            set { m_sAdditionalInfo02 = value; }
        }
        private string m_sAdditionalInfo03;
        public string AdditionalInfo03
        {
            get { return m_sAdditionalInfo03; }
            set { m_sAdditionalInfo03 = value; }
        }
        private string m_sAdditionalInfo04;
        public string AdditionalInfo04
        {
            get { return m_sAdditionalInfo04; }
            set { m_sAdditionalInfo04 = value; }
        }
        private string m_sAdditionalInfo05;
        public string AdditionalInfo05
        {
            get { return m_sAdditionalInfo05; }
            set { m_sAdditionalInfo05 = value; }
        }

		/// <summary>
		/// Empty strings and zero are the defaults that GetSerialization treats as absent and
		/// leaves out of the XML.
		/// </summary>
		public CustomCodeInfo()
		{
			this.Operation = String.Empty;
			this.Duration = 0;
			this.AdditionalInfo01 = String.Empty;
            this.AdditionalInfo02 = String.Empty;
            this.AdditionalInfo03 = String.Empty;
            this.AdditionalInfo04 = String.Empty;
            this.AdditionalInfo05 = String.Empty;
		}

		/// <summary>
		/// Copies all seven fields into a new object. Strings are immutable, so changing a property
		/// on the copy never alters the original.
		/// </summary>
		public CustomCodeInfo Clone()
		{
			CustomCodeInfo oInfo = new CustomCodeInfo();
			oInfo.Operation = this.Operation;
			oInfo.Duration = this.Duration;
			oInfo.AdditionalInfo01 = this.AdditionalInfo01;
            oInfo.AdditionalInfo02 = this.AdditionalInfo02;
            oInfo.AdditionalInfo03 = this.AdditionalInfo03;
            oInfo.AdditionalInfo04 = this.AdditionalInfo04;
            oInfo.AdditionalInfo05 = this.AdditionalInfo05;
			return oInfo;
		}

		public void GetSerialization(System.Xml.XmlWriter oWriter)
		{
			//Begin Element: CustomCodeInfo
			oWriter.WriteStartElement(@"CustomCodeInfo");

			// Begin Element: m_sOperation
			if (this.Operation != String.Empty)
			{
				// A null Operation also passes the check above, and WriteString then produces an
				// empty element, which loads back as an empty string.
				oWriter.WriteStartElement(@"Operation");
				oWriter.WriteString(this.Operation);
				oWriter.WriteEndElement();
			}
			// End Element: m_sOperation

			// Begin Element: m_dDuration
			if (this.Duration > 0)
			{
				// Only a positive Duration is written. Zero or a negative value is omitted and
				// reads back as the receiver's current Duration, which is 0 for a new object.
				oWriter.WriteStartElement(@"Duration");
				oWriter.WriteString(this.Duration.ToString(CultureInfo.InvariantCulture));
				oWriter.WriteEndElement();
			}
			// End Element: m_dDuration

			// Begin Element: m_sAdditionalInfo01
			if (this.AdditionalInfo01 != String.Empty)
			{
				oWriter.WriteStartElement(@"AdditionalInfo01");
				oWriter.WriteString(this.AdditionalInfo01);
				oWriter.WriteEndElement();
			}
            // End Element: m_sAdditionalInfo01

            // Begin Element: m_sAdditionalInfo02
            if (this.AdditionalInfo02 != String.Empty)
            {
                oWriter.WriteStartElement(@"AdditionalInfo02");
                oWriter.WriteString(this.AdditionalInfo02);
                oWriter.WriteEndElement();
            }
            // End Element: m_sAdditionalInfo02

            // Begin Element: m_sAdditionalInfo03
            if (this.AdditionalInfo03 != String.Empty)
            {
                oWriter.WriteStartElement(@"AdditionalInfo03");
                oWriter.WriteString(this.AdditionalInfo03);
                oWriter.WriteEndElement();
            }
            // End Element: m_sAdditionalInfo03

            // Begin Element: m_sAdditionalInfo04
            if (this.AdditionalInfo04 != String.Empty)
            {
                oWriter.WriteStartElement(@"AdditionalInfo04");
                oWriter.WriteString(this.AdditionalInfo04);
                oWriter.WriteEndElement();
            }
            // End Element: m_sAdditionalInfo04

            // Begin Element: m_sAdditionalInfo05
            if (this.AdditionalInfo05 != String.Empty)
            {
                oWriter.WriteStartElement(@"AdditionalInfo05");
                oWriter.WriteString(this.AdditionalInfo05);
                oWriter.WriteEndElement();
            }
			// End Element: m_sAdditionalInfo05

			//End Element: CustomCodeInfo
			oWriter.WriteEndElement();
		}
		/// <summary>
		/// Parses the string as a whole document and reads from its root element, whatever that
		/// element is named; malformed XML throws before any field changes.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
			oDoc.LoadXml(serialization);
			this.LoadSerialization(oDoc.DocumentElement);
		}
		/// <summary>
		/// Looks up each field among the direct children of node by name, so element order does not
		/// matter and unknown elements are ignored. A field whose element is missing keeps its
		/// current value.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode node)
		{
			System.Xml.XmlNode oNode;

			oNode = node.SelectSingleNode("Operation");
			if (oNode != null)
			{
				this.Operation = oNode.InnerText;
			}

			oNode = node.SelectSingleNode("Duration");
			if (oNode != null)
			{
				this.Duration = System.Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
			}

			oNode = node.SelectSingleNode("AdditionalInfo01");
			if (oNode != null)
			{
				this.AdditionalInfo01 = oNode.InnerText;
			}

            oNode = node.SelectSingleNode("AdditionalInfo02");
            if (oNode != null)
            {
                this.AdditionalInfo02 = oNode.InnerText;
            }

            oNode = node.SelectSingleNode("AdditionalInfo03");
            if (oNode != null)
            {
                this.AdditionalInfo03 = oNode.InnerText;
            }

            oNode = node.SelectSingleNode("AdditionalInfo04");
            if (oNode != null)
            {
                this.AdditionalInfo04 = oNode.InnerText;
            }

            oNode = node.SelectSingleNode("AdditionalInfo05");
            if (oNode != null)
            {
                this.AdditionalInfo05 = oNode.InnerText;
            }

		}
	}
}
