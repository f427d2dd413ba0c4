/*
 * Serializes a list of CustomCodeInfo records under one CustomCodeInfoList element, and rebuilds
 * them from such XML as one record per child of the root.
 */
using System.Collections.Generic;
using System.Xml;
namespace ZALDETIA.AutoloaderLib
{
	public class CustomCodeInfoList : System.Collections.Generic.List<CustomCodeInfo>
	{
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("CustomCodeInfoList");
			foreach (CustomCodeInfo Ti in this)
			{
				Ti.GetSerialization(oWriter);
			}
			oWriter.WriteEndElement();
		}
		/// <summary>
		/// Appends to whatever the list already holds rather than clearing it first.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument oXMLdoc = new XmlDocument();
			oXMLdoc.LoadXml(sXML);
			foreach (XmlNode oParentNode in oXMLdoc.DocumentElement.ChildNodes)
			{
				CustomCodeInfo oData = new CustomCodeInfo();
				oData.LoadSerialization(oParentNode);
				Add(oData);
			}
		}
	}
}
