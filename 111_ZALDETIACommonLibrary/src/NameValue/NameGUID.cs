/*
 * Carries a name, a GUID, a FOB value and an integer quantity, and persists them in two ways. The
 * XML form keeps each value in the first attribute of its own child element, and loading reads
 * that attribute by position, not by name. The binary form writes a version number first and then
 * the fields in a fixed order, which LoadBinarySerialization must follow exactly.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using System.IO;



namespace ZALDETIA.CommonLibrary.NameValue
{
	public class NameGUID : WELLERIABinarySerialization
	{
		#region Class level variables
		private FOB eFOB;
		#endregion

		#region Default Constructor
		public NameGUID()
		{
			// Each field starts at an empty or zero value, so ToString on a new instance returns
			// an empty string rather than null.
			gID = Guid.Empty;
			sName = string.Empty;
			eFOB = FOB.NONE;
			m_QuantityValue = 0;
		}
		#endregion

		#region Class level binary serialization variables
		//DO NOT DELETE THIS CONSTANT either.
		private const int m_iBinarySerializeVersion = 1;		// if this is ever changed it's likely i should change the binary serialize/deserialize code
		//DO NOT DELETE THIS CONSTANT or you'll be hosed and fucked as hell because the serializations will no longer work.
		#endregion

		private const int SerializationVersion = 1;
		private Guid gID;
		private string sName;


		#region Public Properties
		public string Name
		{
			get { return sName; }
			set { sName = value; }
		}

		private int m_QuantityValue;
		public int QuantityValue
		{
			get { return m_QuantityValue; }
			set { m_QuantityValue = value; }
		}

		public Guid ID
		{
			get { return gID; }
			set { gID = value; }
		}

		public FOB FOB
		{
			get { return eFOB; }
			set { eFOB = value; }
		}

		public override string ToString()
		{
			return Name;
		}
		#endregion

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
			myXmlTextWriter.WriteStartElement("clsnameguid");
			myXmlTextWriter.WriteStartElement("name");
			myXmlTextWriter.WriteAttributeString("Value", sName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("guid");
			myXmlTextWriter.WriteAttributeString("Value", gID.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("fob");
			// The FOB enum is stored as its integer value, so a member whose value is 2 is written
			// as Value="2", and loading casts that integer back.
			myXmlTextWriter.WriteAttributeString("Value", ((int)this.FOB).ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("quantityvalue");
			// This attribute is named QuantityValue rather than Value. Loading still finds it
			// because GetAttrValue reads the first attribute by index.
			myXmlTextWriter.WriteAttributeString("QuantityValue", QuantityValue.ToString());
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
			XmlNode n = node.SelectSingleNode("name");
			// Each of the four elements must exist and carry at least one attribute, or the lookup
			// throws. A throw partway leaves the fields read before it already changed.
			sName = GetAttrValue(n, 0);
			n = node.SelectSingleNode("guid");
			// new Guid throws FormatException for text that is not a GUID.
			gID = new Guid(GetAttrValue(n, 0));
			n = node.SelectSingleNode("fob");
			this.FOB = (FOB)Convert.ToInt32(GetAttrValue(n, 0));
			n = node.SelectSingleNode("quantityvalue");
			QuantityValue = Convert.ToInt32(GetAttrValue(n, 0));
		}

		/// <summary>
		/// Count is a zero-based attribute index, not a count. Every call in this class passes 0.
		/// </summary>
		private string GetAttrValue(XmlNode node, int Count)
		{
			return node.Attributes.Item(Count).Value;
		}
		//END XML Serialization:

		#region Binary Serialization Implementation
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version goes first so that data written with a different layout is rejected
			// before any field is read.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			// Field order here is FOB, ID, Name, QuantityValue and must match
			// LoadBinarySerialization. Reordering either side misreads every later field.
			writer.WriteOptimized( System.Convert.ToInt32(this.FOB) );
			writer.Write(ID);
			writer.Write(Name);
			writer.Write(QuantityValue);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			//Read in the version and check against the constant.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.FOB = (FOB) reader.ReadOptimizedInt32(); 
			ID = reader.ReadGuid();
			Name = reader.ReadString();
			QuantityValue = reader.ReadInt32();

			// Only a top-level call (CalledFromParent false) closes the reader. A nested call
			// leaves it open for the caller.
			if (!CalledFromParent)
				reader.Close();
		}
		#endregion
	}
}
