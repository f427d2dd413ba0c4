using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;
using System.IO;




namespace ZALDETIA.CommonLibrary.NameValue
{
	/// <summary>
	/// Description: Basic Name, ID object.
	/// </summary>
	public class NameID : WELLERIABinarySerialization  
	{			
		#region Class level binary serialization variables
		//DO NOT DELETE THIS CONSTANT either.
		const short m_iBinarySerializeVersion = 1;		// if this is ever changed it's likel i should change the binary serialize/deserialize code
		//DO NOT DELETE THIS CONSTANT or you'll be hosed and fucked as hell because the serializations will no longer work.
		#endregion

		public int ID 
		{
			get;
			set;
		}
		public string Name 
		{
			get;
			set;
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
			// Writes the name and the id each as the only attribute of its own child element,
			// because the loader reads attribute 0 by position.
			myXmlTextWriter.WriteStartElement("nameid");
			myXmlTextWriter.WriteStartElement("name");
			myXmlTextWriter.WriteAttributeString("Value", Name);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("id");
			myXmlTextWriter.WriteAttributeString("Value", ID.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteEndElement();

		}
		/// <summary>
		/// Expects the nameid element as the document root. An id that int.Parse cannot read
		/// throws.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}
		public void LoadSerialization(XmlNode node)
		{
			XmlNode n = node.SelectSingleNode("name");
			// Takes attribute 0 by position, so a missing name or id element ends in a null
			// reference.
			Name = GetAttrValue(n, 0);
			n = node.SelectSingleNode("id");
			ID = int.Parse(GetAttrValue(n, 0));
		}
		
		private string GetAttrValue(XmlNode node, int Count)
		{
			return node.Attributes.Item(Count).Value;
		}
		
		//END XML Serialization:

		#region Binary Serialization Implementation
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version is written first. Readers compare it before touching any field, so the
			// field order after it must match LoadBinarySerialization exactly.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(ID);
			writer.Write(Name);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			//Read in the version and check against the constant.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			// Reads ID then Name, the order GetBinarySerialization writes them.
			ID = reader.ReadInt32();
			Name = reader.ReadString();
			
			// A parent serializer still owns the shared reader, so only a standalone load closes
			// it.
			if (!CalledFromParent)
				reader.Close();
		}
		#endregion

		#region ToString
		public override string ToString()
		{
			return Name;
		}
		#endregion
	}
}
