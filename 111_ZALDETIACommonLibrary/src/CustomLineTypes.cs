/*
 * Carries an ID, a name and an allow-negative flag, and round-trips them through an XML fragment
 * with a CustomLineType root and ID, Name and AllowNegative child elements. The string overload of
 * LoadSerialization parses the text and passes the root element to the node overload, which
 * assigns the fields.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;
namespace ZALDETIA.CommonLibrary
{
	public class CustomLineTypes
	{
        public int m_iID;
		public string m_sName;
		public bool m_AllowNegative;
		public int ID
		{
			get{return m_iID ;}
			set{m_iID = value;}
		}
		public string Name
		{
            get {return m_sName ;}
			set{m_sName = value;}
            
		}
		public bool AllowNegative
		{
			get{return m_AllowNegative ;}
			set{m_AllowNegative = value;}
		}

		public override string ToString()
		{
			return this.Name;
		}

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

			xw.WriteStartElement("CustomLineType");

			xw.WriteStartElement("ID");
			xw.WriteString(ID.ToString());
			xw.WriteEndElement();	

			xw.WriteStartElement("Name");
			xw.WriteString(Name);
			xw.WriteEndElement();

			xw.WriteStartElement("AllowNegative");
			xw.WriteString(AllowNegative.ToString());
			xw.WriteEndElement();

			xw.WriteEndElement();
			xw.Flush();
			xw.Close();

			return sb.ToString();
		}

		public void LoadSerialization(string serializedData)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serializedData);
			XmlNode node = doc.DocumentElement;
			this.LoadSerialization(node);
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			// All three child elements must be present, because a missing one makes
			// SelectSingleNode return null and the InnerText access throw; Boolean.Parse accepts
			// the True/False text that GetSerialization writes.
			ID = Int32.Parse(rootNode.SelectSingleNode("ID").InnerText);
			Name = rootNode.SelectSingleNode("Name").InnerText;
			AllowNegative = Boolean.Parse(rootNode.SelectSingleNode("AllowNegative").InnerText);
		}

	}
}
