/*
 * Keeps a list of GuidGuid items. Serializing writes a GuidGuidList root holding each item's
 * guidguid element in list order. Loading builds one GuidGuid from each child of the root and
 * appends it.
 */
using System.Xml;
using System.Collections;
using System.Text;
using System.Runtime.Remoting;


namespace ZALDETIA.CommonLibrary.NameValue
{
	public class GuidGuidList : ZALDETIAArrayList  
	{
		private const int SerializationVersion = 1;

		public GuidGuidList()
		{
		}
		public GuidGuidList( int capacity ) : base(capacity)
		{
		}
		public GuidGuidList( ICollection collection ) : base(collection)
		{
		}
		public new GuidGuid this[int indexin]
		{
			// If the slot holds an object that is not a GuidGuid, this cast throws
			// InvalidCastException.
			get{return (GuidGuid) base[indexin];}
			set{base[indexin] = value;}
		}


		#region xml Serialization
		public string GetSerialization()
		{
			StringBuilder myStringBuilder = new StringBuilder();
			XmlWriter myWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings());

			myWriter.WriteStartElement("GuidGuidList");
			foreach(GuidGuid n in this)
			{
				n.GetSerialization(myWriter);
			}
			myWriter.WriteEndElement();
			myWriter.Flush();
			myWriter.Close();

			return myStringBuilder.ToString();
		}
		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			// Items are appended to what the list already holds, without clearing it first. Each
			// child node of the root is read as one item.
			foreach (XmlNode node in doc.DocumentElement.ChildNodes)
			{
				GuidGuid currentIn = new GuidGuid();
				currentIn.LoadSerialization(node);
				this.Add(currentIn);
			}
		}
		#endregion
	}
}
