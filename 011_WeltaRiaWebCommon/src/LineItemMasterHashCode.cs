/*
 * LineItemMasterHashCode pairs a line-item master GUID with three hash strings and converts them
 * to and from XML and binary form. The XML form is one LineItemMasterHashCode element whose four
 * children each carry a Value attribute. The binary form is produced and read by overrides of the
 * base class hooks: a version number comes first, then the fields in a fixed order.
 */
using System;
using System.Text;

namespace WeltaRia.WebCommon
{
	public class LineItemMasterHashCode : WELLERIAWebServicesCommonBinarySerialization
	{
		/// <summary>
		/// Written first in the binary form. LoadBinarySerialization throws when the stored value
		/// differs, so changing the field order or set means old binary data no longer loads.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;
		private System.Guid gLineItemMasterID;
		private string sHashCode;
		private string sHashCodeNoLineItemNumbers;
		private string sHashCodeLineNumbers;

		public LineItemMasterHashCode()
		{
		}

		/// <summary>
		/// Sets only the ID and primary hash; the other two hash strings stay null until assigned.
		/// </summary>
		public LineItemMasterHashCode(System.Guid ID, string hashcode)
		{
			gLineItemMasterID = ID;
			sHashCode = hashcode;
		}

		public System.Guid LineItemMasterID
		{
			get 
			{
				return gLineItemMasterID;
			}
			set
			{
				gLineItemMasterID = value;
			}
		}

		public string HashCode
		{
			get 
			{
				return sHashCode;
			}
			set
			{
				sHashCode = value;
			}
		}
		
		public string HashCodeNoLineItemNumbers
		{
			get 
			{
				return sHashCodeNoLineItemNumbers;
			}
			set
			{
				sHashCodeNoLineItemNumbers = value;
			}
		}
			
		public string HashCodeLineNumbers
		{
			get 
			{
				return sHashCodeLineNumbers;
			}
			set
			{
				sHashCodeLineNumbers = value;
			}
		}
		
		public string GetSerialization()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();

			System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			System.Xml.XmlWriter xtw = System.Xml.XmlWriter.Create(sb,settings);

			xtw.WriteStartElement("LineItemMasterHashCode", null);
		        
			xtw.WriteStartElement("LineItemMasterID", null);
			xtw.WriteAttributeString("Value",  this.gLineItemMasterID.ToString());
			xtw.WriteEndElement();
		       
			xtw.WriteStartElement("HashCode", null);
			xtw.WriteAttributeString("Value", this.sHashCode);
			xtw.WriteEndElement();

			xtw.WriteStartElement("HashCodeNoLineItemNumbers", null);
			xtw.WriteAttributeString("Value", this.sHashCodeNoLineItemNumbers);
			xtw.WriteEndElement();

			xtw.WriteStartElement("HashCodeLineNumbers", null);
			xtw.WriteAttributeString("Value", this.sHashCodeLineNumbers);
			xtw.WriteEndElement();
					 
			xtw.WriteEndElement();
			xtw.Flush();
			xtw.Close();


			return sb.ToString();
		}

		public void LoadSerialization(string serialized)
		{
			System.Xml.XmlDocument xdoc = new System.Xml.XmlDocument();
			xdoc.LoadXml(serialized);

			System.Xml.XmlElement myElement = xdoc.DocumentElement; 
			System.Xml.XmlNode n = myElement.SelectSingleNode("LineItemMasterID");
			// The LineItemMasterID and HashCode elements are required, and the ID must parse as a
			// GUID. GetAttrValue reads the first attribute by position.
			LineItemMasterID = new System.Guid(this.GetAttrValue(n, 0));

			n = myElement.SelectSingleNode("HashCode");
			HashCode = this.GetAttrValue(n, 0);

			n = myElement.SelectSingleNode("HashCodeNoLineItemNumbers");
			// These two elements are optional. When one is absent, the property keeps whatever
			// value it already had.
			if(n != null) HashCodeNoLineItemNumbers = this.GetAttrValue(n, 0);
				
			n = myElement.SelectSingleNode("HashCodeLineNumbers");
			if(n != null) HashCodeLineNumbers = this.GetAttrValue(n, 0);
				
			return;
		}

		
		
		private string GetAttrValue(System.Xml.XmlNode node, int Count)
		{
			return node.Attributes.Item(Count).Value;
		}
		//=================================================================================
		//								New Binary Serialization
		//=================================================================================
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
		 
			writer.WriteOptimized(m_iBinarySerializeVersion);

			// The binary order differs from the XML order. LoadBinarySerialization must read the
			// same four values in exactly this order.
			writer.Write(this.HashCode);
			writer.Write(this.HashCodeLineNumbers);
			writer.Write(this.HashCodeNoLineItemNumbers);
			writer.Write(this.LineItemMasterID);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.HashCode = reader.ReadString();
			this.HashCodeLineNumbers = reader.ReadString();
			this.HashCodeNoLineItemNumbers = reader.ReadString();
			this.LineItemMasterID = reader.ReadGuid();

			// When CalledFromParent is true the reader is left open, so the caller that passed it
			// in can go on reading.
			if(!CalledFromParent)
				reader.Close();

		}

	}
}
