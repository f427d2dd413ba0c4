/*
 * Defines a list of Point items that serialises to and from XML. The output is a Points root
 * element with a Version attribute. Each point's own XML is written raw inside that root, and
 * loading turns each child element back into a Point.
 */
using System.Collections;
using System.Xml;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class PointList : ZALDETIAArrayList 
	{
		// Serialization Version History
		// 1 - Original

		// Current XML Version
		private const int SerializationVersion = 1;

		public PointList() { }

		public PointList(int capacity) : base(capacity) { }

		public PointList(ICollection collection) : base(collection) { }

		public new Point this[int indexin]
		{
			get
			{
				return ((Point)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}

		/// <summary>
		/// Each point's XML is written raw, without escaping, so it must already be well-formed.
		/// Flush and Close run before the builder is read so that all output reaches it.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xmlw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			xmlw.WriteStartElement("Points");
			xmlw.WriteAttributeString("Version", SerializationVersion.ToString());
			foreach(Point oPoint in this)
				xmlw.WriteRaw(oPoint.GetSerialization());
			xmlw.WriteEndElement();
			xmlw.Flush();
			xmlw.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Appends the loaded points after any already in the list, without clearing it first.
		/// Every child node of the root becomes one Point.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);
			Point oPoint;
			foreach(XmlNode node in doc.DocumentElement.ChildNodes)
			{
				oPoint = new Point();
				oPoint.LoadSerialization(node.OuterXml);
				this.Add( oPoint );
			}
		}
	}
}
