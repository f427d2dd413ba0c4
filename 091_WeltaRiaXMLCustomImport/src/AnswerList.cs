/*
 * A typed ArrayList of Answer objects that writes them inside an Answers element and rebuilds them
 * from such XML.
 */
using System.Xml;
using System.Collections;

namespace WeltaRia.XMLCustomImport
{
	/// <summary>
	/// Summary description for AnswerList.
	/// </summary>
	public class AnswerList:ArrayList
	{
		public Answer this[int indexin]
		{
			get { return (Answer)base[indexin]; }
			set { base[indexin] = value; }
		}

		public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("Answers");
			for(int i=0;i<this.Count;i++)
			{
				this[i].GetSerialization(ref myXmlTextWriter);
			}
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// The list is not cleared first, so loading appends to existing items. Every child node of
		/// the root is parsed as an Answer.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(sXML);

			XmlElement myNode = myDoc.DocumentElement;

			foreach(XmlNode node in myNode.ChildNodes)
			{
				Answer answer = new Answer();
				answer.LoadSerialization(node);
				Add(answer);
			}
		}
	}
}
