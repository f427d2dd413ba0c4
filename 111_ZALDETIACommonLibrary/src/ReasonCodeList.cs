/*
 * A binary-serializable list of ReasonCode that also reads and writes a ReasonCodeList XML
 * document, nesting each code's XML as one child element. Loading takes either the XML text or an
 * already parsed node, and both overloads append to the current contents without clearing them.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;
namespace ZALDETIA.CommonLibrary
{
	public class ReasonCodeList : WELLERIABinarySerializationList<ReasonCode>
	{
		private const short m_iBinarySerializeVersion = 1;

		public ReasonCode this[int indexin] 
		{
			get{return (ReasonCode)base[indexin];}
			set{base[indexin] = value;}
		}

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

			xw.WriteStartElement("ReasonCodeList");
			foreach(ReasonCode RC in this)
				xw.WriteRaw(RC.GetSerialization());
			xw.WriteEndElement();
			xw.Flush();
			xw.Close();

			return sb.ToString();
		}
		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);
			foreach(XmlNode node in doc.DocumentElement.ChildNodes)
			{
				ReasonCode RC = new ReasonCode();
				RC.LoadSerialization(node);
				this.Add(RC);
			}
		}
		/// <summary>
		/// Takes the element whose children are the codes, not a document or that element's parent,
		/// since each child node is read as one ReasonCode.
		/// </summary>
		public void LoadSerialization(XmlNode rootNode)
		{
			foreach(XmlNode node in rootNode.ChildNodes)
			{
				ReasonCode RC = new ReasonCode();
				RC.LoadSerialization(node);
				this.Add(RC);
			}
		}
		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}
		protected override Type ChildObjectType
		{
			get { return typeof(ReasonCode); }
		}
	}
}
