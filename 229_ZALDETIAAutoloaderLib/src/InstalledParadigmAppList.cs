/*
 * Writes each InstalledParadigmApp in order under one InstalledParadigmAppList element. It
 * rebuilds the list from such XML by reading every child of the document root as one app.
 */
using System.Collections.Generic;
using System.Xml;
namespace ZALDETIA.AutoloaderLib 
{
	public class InstalledParadigmAppList : System.Collections.Generic.List<InstalledParadigmApp>
	{
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("InstalledParadigmAppList");
			foreach (InstalledParadigmApp oApp in this)
			{
				oApp.GetSerialization(oWriter);
			}
			oWriter.WriteEndElement();
		}
		/// <summary>
		/// Adds to the existing entries rather than replacing them.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument oXMLdoc = new XmlDocument();
			oXMLdoc.LoadXml(sXML);
			foreach (XmlNode oParentNode in oXMLdoc.DocumentElement.ChildNodes)
			{
				InstalledParadigmApp oData = new InstalledParadigmApp();
				oData.LoadSerialization(oParentNode);
				Add(oData);
			}
		}
	}
}
