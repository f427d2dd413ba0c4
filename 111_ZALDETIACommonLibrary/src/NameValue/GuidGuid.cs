/*
 * Holds a pair of GUIDs as a remotable object and turns them into a small XML fragment and back.
 * GetSerialization() wraps the writer overload, which emits a guidguid element with guid1 and
 * guid2 children holding each GUID as text. LoadSerialization(string) parses the text and passes
 * the root element to the node overload, which reads those two children back.
 */
using System;
using System.Xml;
using System.Text;
using System.Runtime.Remoting;


namespace ZALDETIA.CommonLibrary.NameValue
{
	public class GuidGuid : MarshalByRefObject  
	{
		private const int SerializationVersion = 1;
		private Guid gID1;
		private Guid gID2;

		public override object InitializeLifetimeService() 
		{
			// A null lease tells .NET Remoting never to expire this object while its application
			// domain runs.
			return null;
		}

		public Guid Guid1
		{
			get{return gID1;}
			set{gID1 = value;}
		}
		public Guid Guid2
		{
			get{return gID2;}
			set{gID2 = value;}
		}

		#region xml serialization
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
			myXmlTextWriter.WriteStartElement("guidguid");
			myXmlTextWriter.WriteStartElement("guid1");
			myXmlTextWriter.WriteString(gID1.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("guid2");
			myXmlTextWriter.WriteString(gID2.ToString());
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
			// If a guid1 or guid2 child is missing, n is null and the read throws. Text that is
			// not a GUID makes the Guid constructor throw.
			XmlNode n = node.SelectSingleNode("guid1");
			Guid1 = new Guid(n.InnerText);
			n = node.SelectSingleNode("guid2");
			Guid2 = new Guid(n.InnerText);
		}
		#endregion
	}
}
