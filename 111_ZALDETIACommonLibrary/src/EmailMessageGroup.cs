/*
 * A list of EmailMessageList batches. It serializes as an EmailMessageGroup element that contains
 * each batch's own XML, and it loads back by turning every child of the root into a new batch.
 */
using System.Xml;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
	public class EmailMessageGroup : ZALDETIAArrayList
	{
		#region Const Declarations

		private const int SerializationVersion = 1;
		#endregion

		#region Class Overrides
		/// <summary>
		/// Reading an index casts the stored item, so any item other than an EmailMessageList fails
		/// with an InvalidCastException.
		/// </summary>
		public new EmailMessageList this[int indexin]
		{
			get { return (EmailMessageList)base[indexin]; }
			set { base[indexin] = value; }
		}
		#endregion

		#region Serialization
		public string GetSerialization()
		{
			StringBuilder oSB = new StringBuilder();
			XmlWriter oXmlWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
			
			oXmlWriter.WriteStartElement("EmailMessageGroup");
			foreach(EmailMessageList emailMessageList in this)
			{
				// WriteRaw copies each batch's XML text in unchanged, without escaping.
				oXmlWriter.WriteRaw(emailMessageList.GetSerialization());
			}	
			oXmlWriter.WriteEndElement();
			
			oXmlWriter.Flush();
			oXmlWriter.Close();
			return oSB.ToString();
		}
		
		public void LoadSerialization(string sXML)
		{
			XmlDocument oXmlDoc = new XmlDocument();
			oXmlDoc.LoadXml(sXML);
			foreach(XmlNode oNode in oXmlDoc.DocumentElement.ChildNodes)
			{
				EmailMessageList emList = new EmailMessageList();
				emList.LoadSerialization(oNode);
				this.Add(emList);
			}
		}
		#endregion
	}
}
