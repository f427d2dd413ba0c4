/*
 * Models a packaging entry with a name, a price and a unit of measure, and round-trips it through
 * XML. GenerateXML writes a Packaging element with Name and Price children and, when set, a UOM
 * child. PackagingCollection.GenerateXML embeds each item's output inside a PackagingList element
 * that carries a Count attribute. Reading works by child position rather than by element name, and
 * the collection adds one item for each child of the root.
 */
namespace ZALDETIA.SchedulerNET
{
	using System;
	using System.Collections.Generic;
	using System.Text;
	using System.Xml;
	using System.Data.SqlClient;
	using System.Globalization;
	using ZALDETIA.CommonLibrary;
																										
	/// <summary>
	/// Summary description for PackagingForInvoicing.
	/// </summary>
	public class PackagingForInvoicing
	{
		// members
		private string m_sName;
		private double m_fPrice;
		private string m_sUOM;

		#region Construction

		public PackagingForInvoicing()
		{
			m_sName = null;
			m_fPrice = 0.0;
			m_sUOM = null;
		}

		#endregion

		#region Properties

		public string Name
		{
			get 
			{
				return m_sName;
			}
			set
			{
				m_sName = value;
			}
		}

		public double Price
		{
			get 
			{
				return m_fPrice;
			}
			set
			{
				m_fPrice = value;
			}
		}

		public string UOM
		{ 
			get
			{
				return m_sUOM;
			}
			set 
			{
				m_sUOM = value;
			}
		}
        #endregion

        #region string overrides

        public override string ToString()
		{
			return m_sName;
		}

		#endregion
	
		#region Serialization

		public string GenerateXML()
		{
			StringBuilder oSB = new StringBuilder();
			// The writer fills oSB, which holds the complete text only after the Flush and Close
			// below.
			XmlWriter oXMLW = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
			oXMLW.WriteStartElement("Packaging");
			oXMLW.WriteStartElement("Name");
			oXMLW.WriteString(this.Name);
			oXMLW.WriteEndElement();
			oXMLW.WriteStartElement("Price");
			// Price is written with the invariant culture and no CultureInfo attribute, so a reader
			// falls back to the invariant format.
			oXMLW.WriteString(this.Price.ToString(CultureInfo.InvariantCulture));
			oXMLW.WriteEndElement();
			// UOM is written only when set, so a null UOM stays null after a round trip.
			if(this.UOM != null)
			{
				oXMLW.WriteStartElement("UOM");
				oXMLW.WriteString(this.UOM);
				oXMLW.WriteEndElement();
			}
			oXMLW.WriteEndElement();
			oXMLW.Flush();
			oXMLW.Close();
			return oSB.ToString();
		}

		public void LoadSerialization(XmlNode packaging)
		{
			if(packaging != null)
			{
				if(packaging.ChildNodes != null)
				{
					XmlNode attrNode;
					IFormatProvider provider = CultureInfo.InvariantCulture;
				
					if(packaging.Attributes != null)
					{
						attrNode = packaging.Attributes.GetNamedItem("CultureInfo");
						if(attrNode != null)
						{
							// A CultureInfo attribute replaces the invariant culture for parsing
							// Price; passing true lets user overrides of that culture apply.
							provider = new CultureInfo(attrNode.Value, true);
						}
					}
				
					string name = null;
					double price = 0.0;
					string uom = null;
					bool bPricePresent = false;

					// Children are read by position (name, price, UOM); XmlNodeList returns null
					// past the end, so an element with no children loads nothing and a missing
					// third child leaves uom null.
					XmlNode nameNode = packaging.ChildNodes[0];
					if(nameNode != null)
					{
						name = nameNode.InnerText;

						XmlNode priceNode = packaging.ChildNodes[1];
						if(priceNode != null)
						{
							// An unparseable price is swallowed and leaves bPricePresent false,
							// which cancels the whole assignment below.
							try
							{
								price = Convert.ToDouble(priceNode.InnerText, provider);
								bPricePresent = true;
							}
							catch {}
						}

						XmlNode uomNode = packaging.ChildNodes[2];
						if(uomNode != null)
						{
							uom = uomNode.InnerText;
						}
					}

					// Name, price and UOM are assigned together only when the name is non-blank
					// and the price parsed; otherwise the object keeps its earlier values, which
					// are null and 0.0 on a new instance.
					if(name != null && name.Trim() != string.Empty)
					{
						if(bPricePresent)
						{
							this.Name = name;
							this.Price = price;
							this.UOM = uom;
						}
					} 
				}
			}
		}

		#endregion
	}

	public class PackagingCollection : List<PackagingForInvoicing>
	{
		public string GenerateXML()
		{
			StringBuilder oSB = new StringBuilder();
			XmlWriter oXMLW = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
			oXMLW.WriteStartElement("PackagingList");
			// Count is written as information only; LoadSerialization below iterates the child
			// nodes and never reads the attribute.
			oXMLW.WriteAttributeString("Count", this.Count.ToString());
			for(int i = 0; i < this.Count; i++)
			{
				// Each item's writer output is embedded verbatim, so whatever that writer emits
				// becomes part of this document unchecked.
				oXMLW.WriteRaw(this[i].GenerateXML());
			}
			oXMLW.WriteEndElement();
			oXMLW.Flush();
			oXMLW.Close();
			return oSB.ToString();
		}
		
		public void LoadSerialization(string xml)
		{
			XmlDocument doc = new XmlDocument();
			// Malformed XML throws here, before any item is added; existing entries are kept and
			// new ones are appended.
			doc.LoadXml(xml);
			XmlElement root = doc.DocumentElement;
			if(root != null)
			{
				if(root.ChildNodes != null)
				{
					for(int i = 0; i < root.ChildNodes.Count; i++)
					{
						// Every child becomes an entry, and a child that fails to load is still
						// added with a null name and a zero price.
						XmlNode child = root.ChildNodes[i];
						PackagingForInvoicing pckg = new PackagingForInvoicing();
						pckg.LoadSerialization(child);
						this.Add(pckg);
					}
				}
			}
		}
		
	}

}
