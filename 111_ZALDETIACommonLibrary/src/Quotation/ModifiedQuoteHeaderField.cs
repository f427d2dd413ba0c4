/*
 * Holds two tax values and a list of AffectedLIMs GUIDs and round-trips them through XML.
 * GetSerialization writes a ModifiedQuoteHeaderField root holding Tax1, Tax2 and an AffectedLIMs
 * element with one ID child per GUID, and LoadSerialization reads that same shape back into the
 * properties.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public class ModifiedQuoteHeaderField
	{
		public ModifiedQuoteHeaderField()
		{
			this.AffectedLIMs = new List<Guid>();
		}

		public double Tax1 { get; set; }
		public double Tax2 { get; set; }
		public List<Guid> AffectedLIMs { get; set; }

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			// Invariant culture keeps the decimal point a dot, so a Tax1 of 0.075 is written as
			// "0.075" and parses back to the same value on any machine culture.
			IFormatProvider fmt = CultureInfo.InvariantCulture;

			xmlTextWriter.WriteStartElement("ModifiedQuoteHeaderField");
			xmlTextWriter.WriteElementString("Tax1", this.Tax1.ToString(fmt));
			xmlTextWriter.WriteElementString("Tax2", this.Tax2.ToString(fmt));

			xmlTextWriter.WriteStartElement("AffectedLIMs");
			foreach (Guid g in this.AffectedLIMs)
			{
				xmlTextWriter.WriteElementString("ID", g.ToString());
			}
			xmlTextWriter.WriteEndElement();

			xmlTextWriter.WriteEndElement();

			xmlTextWriter.Flush();
			xmlTextWriter.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string serializedData)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serializedData);

			IFormatProvider fmt = CultureInfo.InvariantCulture;

			XmlElement rootNode = doc.DocumentElement;
			XmlNode node = null;

			node = rootNode.SelectSingleNode("Tax1");
			// A missing Tax1 or Tax2 element leaves the current value in place.
			if (node != null)
			{
				this.Tax1 = double.Parse(node.InnerText, fmt);
			}

			node = rootNode.SelectSingleNode("Tax2");
			if (node != null)
			{
				this.Tax2 = double.Parse(node.InnerText, fmt);
			}

			// The list is replaced before reading, so a document without AffectedLIMs yields an
			// empty list rather than keeping earlier IDs.
			this.AffectedLIMs = new List<Guid>();
			node = rootNode.SelectSingleNode("AffectedLIMs");
			if (node != null)
			{
				foreach (XmlNode childNode in node.ChildNodes)
				{
					// Each child's text must be a GUID string; any other text makes the Guid
					// constructor throw and stops the load partway.
					this.AffectedLIMs.Add(new Guid(childNode.InnerText));
				}
			}

		}



	}
}
