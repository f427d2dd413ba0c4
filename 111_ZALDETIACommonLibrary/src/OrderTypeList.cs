/*
 * A binary-serializable list of OrderType that also reads and writes an OrderTypeList XML
 * document, each child element holding one OrderType's XML.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	public class OrderTypeList : WELLERIABinarySerializationList<OrderType>
	{
	    private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// Looks items up by their ID, not by position; returns the first match or null, and offers
		/// no setter.
		/// </summary>
		public OrderType this[int id] 
		{
			get
			{
				foreach(OrderType o in this)
					if(o.ID == id)
						return o;
				return null;
			}
		}

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

			xw.WriteStartElement("OrderTypeList");
			foreach(OrderType o in this)
				xw.WriteRaw(o.GetSerialization());
			xw.WriteEndElement();
			xw.Flush();
			xw.Close();

			return sb.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);
			XmlElement xn = doc.DocumentElement;
			// Clearing first makes a load replace the current contents instead of appending to
			// them.
			this.Clear();
			foreach(XmlNode node in xn.ChildNodes)
			{
				OrderType o = new OrderType();
				o.LoadSerialization(node);
				this.Add(o);
			}
		}
		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}
		protected override Type ChildObjectType
		{
			get { return typeof(OrderType); }
		}
	}
}
