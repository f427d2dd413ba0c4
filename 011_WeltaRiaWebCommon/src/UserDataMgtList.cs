/*
 * Converts a list of UserDataMgt items to and from XML text wrapped in a UserDataMgtList element,
 * leaves per-item work to UserDataMgt, and gives its binary serialization base a version and child
 * type.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
	public class UserDataMgtList : WELLERIAWebServicesCommonBinarySerializationList<UserDataMgt>
	{
		private const Int16 m_iBinarySerializeVersion = 1;

		public string GetSerialization()
		{
			StringBuilder strBdr = new StringBuilder();

			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(strBdr, settings);

			writer.WriteStartElement("UserDataMgtList");

			UserDataMgt mgt = new UserDataMgt();
			// The items' XML is written raw, without escaping, between the wrapper start and end
			// tags.
			writer.WriteRaw(mgt.GetSerialization(this));

			writer.WriteEndElement();
			writer.Flush();
			writer.Close();

			return strBdr.ToString();
		}


		public void LoadSerialization( string sXML)
		{ 
			XmlDocument xDoc=new XmlDocument();
			xDoc.LoadXml(sXML);

			XmlNode xNode=xDoc.DocumentElement;

			UserDataMgt xUDM=new UserDataMgt();
			// Only the root's inner XML is parsed, whatever the root is named; parsed items are
			// appended after any the list already holds.
			foreach(UserDataMgt oUDM in xUDM.LoadSerialization(xNode.InnerXml))
			{
				this.Add(oUDM);
			}

		}

		#region Override Members

		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}
		protected override Type ChildObjectType
		{
			get { return typeof(UserDataMgt); }
		}

		#endregion
	}
}
