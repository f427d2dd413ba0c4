/*
 * Holds CustomLineTypes items in an untyped ArrayList and converts the whole set to and from one
 * XML string whose root element is CustomLineTypeList, with each item's own XML nested as a child.
 */
using System.Collections;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	public class CustomLineTypeList : ArrayList
	{
		public CustomLineTypes this[int indexin]
		{
			// The cast throws if something other than CustomLineTypes was put in through the
			// inherited Add(object).
			get{return (CustomLineTypes)base[indexin];}
			set{base[indexin] = (object)value;}
		}

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

			xw.WriteStartElement("CustomLineTypeList");
			foreach(CustomLineTypes arL in this)
				xw.WriteRaw(arL.GetSerialization());
			xw.WriteEndElement();
			xw.Flush();
			xw.Close();

			return sb.ToString();
		}

        public void LoadSerialization(string sXML)
        {
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);
			// Appends to the existing items without clearing them; each child node of the root
			// becomes one item.
			foreach(XmlNode node in doc.DocumentElement.ChildNodes)
			{
				CustomLineTypes arTerm = new CustomLineTypes();
				arTerm.LoadSerialization(node);
				base.Add(arTerm);
			}
        }
	}
}
