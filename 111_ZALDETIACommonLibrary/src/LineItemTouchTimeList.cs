/*
 * Holds a collection of LineItemTouchTime entries and can copy it deeply. It converts the whole
 * collection to and from XML, storing each entry as its own fragment under one list root.
 */
using System;
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Xml;



namespace ZALDETIA.CommonLibrary
	{
public class LineItemTouchTimeList : WELLERIABinarySerializationList<LineItemTouchTime>
	{
	#region Properties

	protected override System.Type ChildObjectType
		{
		get { return typeof(LineItemTouchTime); }
		}

	protected override short BinarySerializeVersion
		{
		get { return m_iBinarySerializeVersion; }
		}

	private const short m_iBinarySerializeVersion = 1;
	#endregion

	/// <summary>
	/// Each entry is cloned, so changing an entry in the copy leaves this list's entries untouched.
	/// </summary>
	public LineItemTouchTimeList Clone()
		{
		LineItemTouchTimeList liLineItems = new LineItemTouchTimeList();
		foreach (LineItemTouchTime ltt in this)
			liLineItems.Add(ltt.Clone());

		return liLineItems;
		}


	public string GetSerialization()
		{
		var sb = new System.Text.StringBuilder();
		var settings = new XmlWriterSettings();
		settings.Indent = true;
		settings.OmitXmlDeclaration = true;

		var xml = XmlWriter.Create(sb, settings);
		xml.WriteStartElement("LineitemTouchTimeList");

		// WriteRaw inserts each entry's XML text without escaping it, so the fragments become
		// nested elements under the list root.
		foreach (LineItemTouchTime ltt in this)
			xml.WriteRaw(ltt.GetSerialization());

		// End our XML section.
		xml.WriteEndElement();

		xml.Flush();
		xml.Close();

		return sb.ToString();
		}

	public void LoadSerialization(string sXML)
		{
		// Parse the XML information.
		var xml = new XmlDocument();
		xml.LoadXml(sXML);

		// Entries are appended to what the list already holds; nothing is cleared first, so
		// loading the same XML twice yields duplicate entries.
		foreach (XmlNode xmlChild in xml.DocumentElement.ChildNodes)
			{
			LineItemTouchTime ltt = new LineItemTouchTime();
			ltt.LoadSerialization(xmlChild);
			Add(ltt);
			}
		}
	}
}
