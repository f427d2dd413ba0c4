/*
 * Holds TouchTimePricing rows and converts the whole collection to and from one XML document. Each
 * row is stored as its own fragment under a TouchTimePricingList root. It also reports its element
 * type and format version to the base list.
 */
using System;
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Xml;



namespace ZALDETIA.CommonLibrary
	{
public class TouchTimePricingList : WELLERIABinarySerializationList<TouchTimePricing>
	{
	#region Properties

	protected override System.Type ChildObjectType
		{
		get { return typeof(TouchTimePricing); }
		}

	protected override short BinarySerializeVersion
		{
		get { return m_iBinarySerializeVersion; }
		}

	private const short m_iBinarySerializeVersion = 1;

	public string GetSerialization()
		{
		var sb = new System.Text.StringBuilder();
		var settings = new XmlWriterSettings();
		settings.Indent = true;
		settings.OmitXmlDeclaration = true;

		var xml = XmlWriter.Create(sb, settings);
		xml.WriteStartElement("TouchTimePricingList");

		// WriteRaw copies each row's XML text unescaped, so the rows appear as nested elements.
		foreach (TouchTimePricing ttp in this)
			xml.WriteRaw(ttp.GetSerialization());

		// End our XML section.
		xml.WriteEndElement();

		xml.Flush();
		xml.Close();

		return sb.ToString();
		}

	public void LoadSerialization(string sXML)
		{
		// Parse the XML information.
		XmlDocument xml = new XmlDocument();
		xml.LoadXml(sXML);

		// Each child element becomes a new row appended to the list; existing rows are kept, so
		// loading twice duplicates them.
		foreach (XmlNode xmlChild in xml.DocumentElement.ChildNodes)
			{
			TouchTimePricing ttp = new TouchTimePricing();
			ttp.LoadSerialization(xmlChild);
			Add(ttp);
			}
		}

	#endregion
	}
}
