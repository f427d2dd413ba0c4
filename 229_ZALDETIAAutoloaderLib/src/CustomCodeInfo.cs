/*
 * Holds one operation record (a name, a duration and five free-text strings) and turns it into a
 * CustomCodeInfo XML element and back. GetSerialization writes only the fields that differ from
 * the constructor's defaults. LoadSerialization sets only the fields whose child element is
 * present, so an omitted element reads back as its default. The object must be built with the
 * constructor before loading, because the constructor is where every omitted field gets its empty
 * or zero value.
 */
using System;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
	public class CustomCodeInfo
	{
		private string	m_sOperation;
		private double	m_dDuration;
		private string	m_sAdditionalInfo01;
		private string	m_sAdditionalInfo02;
		private string	m_sAdditionalInfo03;
		private string	m_sAdditionalInfo04;
		private string	m_sAdditionalInfo05;
		public string Operation
		{
			get{return m_sOperation;}
			set{m_sOperation = value;}
		}
		public double Duration
		{
			get{return m_dDuration;}
			set{m_dDuration = value;}
		}
		public string AdditionalInfo01
		{
			get{return m_sAdditionalInfo01;}
			set{m_sAdditionalInfo01 = value;}
		}
		public string AdditionalInfo02
		{
			get{return m_sAdditionalInfo02;}
			set{m_sAdditionalInfo02 = value;}
		}
		public string AdditionalInfo03
		{
			get{return m_sAdditionalInfo03;}
			set{m_sAdditionalInfo03 = value;}
		}
		public string AdditionalInfo04
		{
			get{return m_sAdditionalInfo04;}
			set{m_sAdditionalInfo04 = value;}
		}
		public string AdditionalInfo05
		{
			get{return m_sAdditionalInfo05;}
			set{m_sAdditionalInfo05 = value;}
		}
		/// <summary>
		/// Sets every string to string.Empty and Duration to 0.0. These are the same values
		/// GetSerialization treats as nothing to write, so a default value and an omitted element
		/// mean the same thing.
		/// </summary>
		public CustomCodeInfo()
		{
			Operation = string.Empty;
			Duration = 0.0;
			AdditionalInfo01 = string.Empty;
			AdditionalInfo02 = string.Empty;
			AdditionalInfo03 = string.Empty;
			AdditionalInfo04 = string.Empty;
			AdditionalInfo05 = string.Empty;
		}
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("CustomCodeInfo");
			if (Operation != string.Empty)
			{
				oWriter.WriteStartElement("Operation");
				oWriter.WriteString(Operation);
				oWriter.WriteEndElement();
			}
			// Only a positive duration is written, and 0.0 reads back from the constructor. The
			// invariant culture keeps the decimal point a '.', so 1.5 becomes "1.5" under any
			// machine locale, which matches the invariant parse in LoadSerialization.
			if (Duration > 0)
			{
				oWriter.WriteStartElement("Duration");
				oWriter.WriteString((Duration.ToString(CultureInfo.InvariantCulture)));
				oWriter.WriteEndElement();
			}
			if (AdditionalInfo01 != string.Empty)
			{
				oWriter.WriteStartElement("AdditionalInfo01");
				oWriter.WriteString(AdditionalInfo01);
				oWriter.WriteEndElement();
			}
			if (AdditionalInfo02 != string.Empty)
			{
				oWriter.WriteStartElement("AdditionalInfo02");
				oWriter.WriteString(AdditionalInfo02);
				oWriter.WriteEndElement();
			}
			if (AdditionalInfo03 != string.Empty)
			{
				oWriter.WriteStartElement("AdditionalInfo03");
				oWriter.WriteString(AdditionalInfo03);
				oWriter.WriteEndElement();
			}
			if (AdditionalInfo04 != string.Empty)
			{
				oWriter.WriteStartElement("AdditionalInfo04");
				oWriter.WriteString(AdditionalInfo04);
				oWriter.WriteEndElement();
			}
			if (AdditionalInfo05 != string.Empty)
			{
				oWriter.WriteStartElement("AdditionalInfo05");
				oWriter.WriteString(AdditionalInfo05);
				oWriter.WriteEndElement();
			}
			oWriter.WriteEndElement();
		}

		/// <summary>
		/// Expects the CustomCodeInfo element itself. SelectSingleNode looks up each name among its
		/// direct children and takes the first match.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode oNode;
			oNode = node.SelectSingleNode("Operation");
			if (oNode != null)  Operation = (oNode.InnerText);
			oNode = node.SelectSingleNode("Duration");
			// Parsed with the invariant culture to mirror the write. Text that is not a number
			// throws a FormatException, and the fields after this one are not loaded.
			if (oNode != null)  Duration = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
			oNode = node.SelectSingleNode("AdditionalInfo01");
			if (oNode != null)  AdditionalInfo01 = (oNode.InnerText);
			oNode = node.SelectSingleNode("AdditionalInfo02");
			if (oNode != null)  AdditionalInfo02 = (oNode.InnerText);
			oNode = node.SelectSingleNode("AdditionalInfo03");
			if (oNode != null)  AdditionalInfo03 = (oNode.InnerText);
			oNode = node.SelectSingleNode("AdditionalInfo04");
			if (oNode != null)  AdditionalInfo04 = (oNode.InnerText);
			oNode = node.SelectSingleNode("AdditionalInfo05");
			if (oNode != null)  AdditionalInfo05 = (oNode.InnerText);
		}
	}
}
