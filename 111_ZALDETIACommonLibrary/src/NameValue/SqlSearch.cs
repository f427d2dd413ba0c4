using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;
using System.IO;




namespace ZALDETIA.CommonLibrary.NameValue
{
	/// <summary>
	/// Allows a SQL filter to be displayed in the collapsible column panel and Search Panel
	/// </summary>
	public class SqlSearch : WELLERIABinarySerialization, ICloneable
	{
		#region Class level binary serialization variables
		//DO NOT DELETE THIS CONSTANT either.
		const short m_iBinarySerializeVersion = 1;		// if this is ever changed it's likel i should change the binary serialize/deserialize code
		//DO NOT DELETE THIS CONSTANT or you'll be hosed and fucked as hell because the serializations will no longer work.
		#endregion

		private string sDisplayName;
		public string DisplayName 
		{
			get {return sDisplayName;}
			set {sDisplayName = value;}
		}

		private string sFieldName;
		public string FieldName 
		{
			get {return sFieldName;}
			set {sFieldName = value;}
		}

		private string sSearch;
		public string Search 
		{
			get {return sSearch;}
			set {sSearch = value;}
		}

		private Type tFieldType;
		public Type FieldType
		{
			get {return tFieldType;}
			set {tFieldType = value;}
		}
		
		//BEGIN XML Serialization:
		public string GetSerialization()
		{
			StringBuilder myStringBuilder = new StringBuilder();
			XmlWriter myWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings());

			GetSerialization(myWriter);
			myWriter.Flush();
			myWriter.Close();

			return myStringBuilder.ToString();
		}
		public void GetSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("SqlSearch");
			myXmlTextWriter.WriteStartElement("DisplayName");
			myXmlTextWriter.WriteString(DisplayName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("FieldName");
			myXmlTextWriter.WriteString(FieldName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("FieldType");
			// Stores the Type's full name without its assembly. On load, Type.GetType finds only
			// types in the calling assembly or mscorlib, and otherwise gives null. A null
			// FieldType on save throws here.
			myXmlTextWriter.WriteString(FieldType.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Search");
			myXmlTextWriter.WriteString(Search);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteEndElement();
		}
		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}
		public void LoadSerialization(XmlNode node)
		{
			XmlNode n = node.SelectSingleNode("DisplayName");
			DisplayName = n.InnerText;
			n = node.SelectSingleNode("FieldName");
			FieldName = n.InnerText;
			n = node.SelectSingleNode("FieldType");
			// Type.GetType returns null rather than throwing when the name does not resolve, so
			// FieldType can come back null.
			FieldType = System.Type.GetType(n.InnerText);
			n = node.SelectSingleNode("Search");
			Search = n.InnerText;
		}
		//END XML Serialization:

		#region Binary Serialization Implementation
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// Field order after the version is DisplayName, FieldName, type name, Search.
			// LoadBinarySerialization reads back in this same order.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(DisplayName);
			writer.Write(FieldName);
			writer.Write(FieldType.ToString());
			writer.Write(Search);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			//Read in the version and check against the constant.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			DisplayName = reader.ReadString();
			FieldName = reader.ReadString();
			// Resolves the type from its name, with the same null outcome as the XML load when the
			// type cannot be found.
			FieldType = System.Type.GetType(reader.ReadString());
			Search = reader.ReadString();

			if (!CalledFromParent)
				reader.Close();
		}
		#endregion

		public object Clone()
		{
			// A shallow copy: strings and the Type reference are shared, which is harmless since
			// neither is mutated here.
			SqlSearch sqlSearch = new SqlSearch();
			sqlSearch.DisplayName = this.DisplayName;
			sqlSearch.FieldName = this.FieldName;
			sqlSearch.FieldType = this.FieldType;
			sqlSearch.Search = this.Search;
			
			return sqlSearch;
		}
	}
}
