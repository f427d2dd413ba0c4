/*
 * Holds a hash code with its method, checksum and the input it came from, and converts it to and
 * from XML. GetSerialization wraps WriteSerialization in a "StockUnitHashCode" element;
 * LoadSerialization(string) parses text and hands its root element to LoadSerialization(XmlNode),
 * which reads the same four names.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class StockUnitHashCode
	{
		public StockUnitHashMethods HashMethod { get; set; }
		public Int32 Checksum { get; set; }
		public String HashCode { get; set; }
		public string SourceInput { get; set; }

		/// <summary>
		/// Serialize out the class settings using Xml serialization.
		/// Optimized for network.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sbSerialization = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(sbSerialization, XmlSettingHelper.GetSettings());

			WriteSerialization("StockUnitHashCode", myXmlTextWriter);

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();

			return sbSerialization.ToString();
		}// end of GetSerialization()

		public void WriteSerialization(String ElementName, XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement(ElementName);

			// The enum is written as its Int32 value; LoadSerialization casts the number back,
			// with 0 as fallback.
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "HashMethod", (Int32)this.HashMethod);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "HashCode", this.HashCode);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "Checksum", this.Checksum);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "SourceInput", this.SourceInput);

			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(String XML)
		{
			// Null or empty input, or a document without a root element, leaves every property
			// unchanged instead of throwing.
			if (String.IsNullOrEmpty(XML))
				return;

			XmlDocument doc = new XmlDocument();
			// With no resolver, external DTDs and entities referenced by the input are not
			// fetched.
			doc.XmlResolver = null;
			doc.LoadXml(XML);

			if (doc.DocumentElement == null)
				return;

			this.LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			this.HashMethod = (StockUnitHashMethods)XmlUtilities.GetValueAttrValue(rootNode, "HashMethod", 0);
			this.HashCode = XmlUtilities.GetValueAttrValue(rootNode, "HashCode", String.Empty);
			this.Checksum = XmlUtilities.GetValueAttrValue(rootNode, "Checksum", 0);
			// Missing values fall back to 0 or an empty string, so loading never leaves HashCode
			// or SourceInput null from this call.
			this.SourceInput = XmlUtilities.GetValueAttrValue(rootNode, "SourceInput", String.Empty);
		}
	}
}
