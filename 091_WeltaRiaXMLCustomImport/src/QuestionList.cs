/*
 * A typed ArrayList of Question objects that writes them inside a Questions element and loads them
 * back, one Question per child of the root element.
 */
using System.Collections;
using System.Xml;

namespace WeltaRia.XMLCustomImport
{
	/// <summary>
	/// Summary description for QuestionList.
	/// </summary>
	public class QuestionList:ArrayList
	{
		public Question this[int indexin]
		{
			get { return (Question)base[indexin]; }
			set { base[indexin] = value; }
		}

		public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("Questions");
			for(int i=0;i<this.Count;i++)
			{
				this[i].GetSerialization(ref myXmlTextWriter);
			}
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// The list is not cleared first, so loading the same XML twice leaves two copies of each
		/// question.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(sXML);

			XmlElement myNode = myDoc.DocumentElement;

			foreach(XmlNode node in myNode.ChildNodes)
			{
				Question question = new Question();
				question.LoadSerialization(node);
				((ArrayList)this).Add(question);
			}
		}
	}
}
