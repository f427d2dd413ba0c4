/*
 * A binary-serializable list of ResponsibilityCode that also reads and writes a
 * ResponsibilityCodeList XML document, with each code's XML nested as one child element. The two
 * overridden properties tell the serialization base class the format version and the child type to
 * create when loading.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	public class ResponsibilityCodeList : WELLERIABinarySerializationList<ResponsibilityCode>
	{
        private const short m_iBinarySerializeVersion = 1;

		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}

		protected override Type ChildObjectType
		{
			get { return typeof(ResponsibilityCode); }
		}

        public ResponsibilityCode this[int indexin]
        {
            // Positional access typed as ResponsibilityCode, by list index rather than by ID.
            get { return (ResponsibilityCode)base[indexin]; }
            set { base[indexin] = value; }
        }

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

			xw.WriteStartElement("ResponsibilityCodeList");
			foreach(ResponsibilityCode RC in this)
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
			// Appends to the existing items rather than replacing them; the node overload below
			// does the same for an element that is already parsed.
			foreach(XmlNode node in doc.DocumentElement.ChildNodes)
			{
				ResponsibilityCode rc = new ResponsibilityCode();
				rc.LoadSerialization(node);
				this.Add(rc);
			}
		}
		public void LoadSerialization(XmlNode rootNode)
		{
			foreach(XmlNode node in rootNode.ChildNodes)
			{
				ResponsibilityCode rc = new ResponsibilityCode();
				rc.LoadSerialization(node);
				this.Add(rc);
			}
		}
	}
}
