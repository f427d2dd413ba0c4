/*
 * Holds one question: a Guid, a backend name, a free-text value, a required flag that defaults to
 * true, and its AnswerList. GetSerialization writes a Question element with ID, BackendName and
 * Required as CDATA, followed by the Answers block. LoadSerialization(XmlNode) reads those same
 * children back.
 */
using System;
using System.Xml;

namespace WeltaRia.XMLCustomImport
{
	/// <summary>
	/// Summary description for Question.
	/// </summary>
	public class Question
	{
		private Guid gID;
		private string sBackendName = String.Empty;
		private string sFreeTextValue = String.Empty;
		private AnswerList alAnswerList;
		private bool bRequired = true;

		public Question()
		{
			this.gID = Guid.NewGuid();
			this.alAnswerList = new AnswerList();
		}

		public Guid ID
		{
			get { return this.gID; }
			set { this.gID = value; }
		}

		public string FreeTextValue
		{
			get { return this.sFreeTextValue; }
			set { this.sFreeTextValue = value; }
		}

		public string BackendName
		{
			get { return this.sBackendName; }
			set { this.sBackendName = value; }
		}

		public WeltaRia.XMLCustomImport.AnswerList AnswerList
		{
			get { return this.alAnswerList; }
			set { this.alAnswerList = value; }
		}

		public bool Required
		{
			get { return this.bRequired; }
			set { this.bRequired = value; }
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(serialization);
		}

		public void LoadSerialization(XmlNode node)
		{
			XmlNode myNode = node.SelectSingleNode("ID");
			if(myNode != null)
			{
				// A malformed ID is ignored, and the Guid generated in the constructor is kept.
				try
				{
					this.gID = new Guid(myNode.InnerText);
				}
				catch
				{}
			}
			myNode = node.SelectSingleNode("BackendName");
			// BackendName has no null check, so a Question element without it throws
			// NullReferenceException.
			this.sBackendName = myNode.InnerText;
			myNode = node.SelectSingleNode("Required");
			if(myNode != null)
			{
				try
				{
					// Convert.ToBoolean accepts True or False in any case. Any other text is
					// swallowed, and Required keeps its prior value, which is true by default.
					this.bRequired = System.Convert.ToBoolean(myNode.InnerText);
				}
				catch
				{}
			}
			myNode = node.SelectSingleNode("Answers");
			if(myNode != null)
			{
				// Answers are appended to the existing AnswerList, which starts empty on a new
				// Question.
				this.AnswerList.LoadSerialization(myNode.OuterXml);
			}
		}

		public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("Question");
			myXmlTextWriter.WriteStartElement("ID");
			myXmlTextWriter.WriteCData(this.ID.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("BackendName");
			myXmlTextWriter.WriteCData(this.BackendName.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Required");
			myXmlTextWriter.WriteCData(this.Required.ToString());
			myXmlTextWriter.WriteEndElement();
			this.AnswerList.GetSerialization(ref myXmlTextWriter);
			myXmlTextWriter.WriteEndElement();
		}
	}
}
