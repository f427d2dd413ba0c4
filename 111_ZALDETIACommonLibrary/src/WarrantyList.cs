/*
 * Holds Warranty objects and converts the collection to and from XML, nesting each warranty's
 * fragment under a WarrantyList root. It also reports its format version and element type to the
 * base list.
 */
using System;
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Xml;


namespace ZALDETIA.CommonLibrary
	{
	public class WarrantyList : WELLERIABinarySerializationList<Warranty>
		{
		private const short m_iBinarySerializeVersion = 1;


		public string GetSerialization()
			{
			var sb = new System.Text.StringBuilder();

			var settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;

			var xml = XmlWriter.Create(sb, settings);
			xml.WriteStartElement("WarrantyList");

			// WriteRaw inserts each warranty's XML text unescaped, so it nests as child elements.
			foreach (Warranty warrantyItem in this)
				xml.WriteRaw(warrantyItem.GetSerialization());

			// End our XML section.
			xml.WriteEndElement();

			xml.Flush();
			xml.Close();

			return sb.ToString();
			}

		public void LoadSerialization(string sXML)
			{
			// Null or empty input leaves the list unchanged.
			if (string.IsNullOrEmpty(sXML))
				return;

			// Parse the XML information.
			var xml = new XmlDocument();
			xml.LoadXml(sXML);

			// Each child element becomes a new Warranty appended to the list; existing items are
			// not cleared.
			foreach (XmlNode xmlChild in xml.DocumentElement.ChildNodes)
				{
				Warranty newItem = new Warranty();
				newItem.LoadSerialization(xmlChild);
				this.Add(newItem);
				}
			}


		protected override short BinarySerializeVersion
			{
			get { return m_iBinarySerializeVersion; }
			}

		protected override System.Type ChildObjectType
			{
			get { return typeof(Warranty); }
			}
		}
	}
