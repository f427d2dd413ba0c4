/*
 * A list of EmailMessage objects that refuses to hold a message lacking recipients, a sender or a
 * subject, and that round-trips its messages through an EmailMessages XML element.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
	public class EmailMessageList : ZALDETIAArrayList
	{
		#region Const Declarations

		private const int SerializationVersion = 1;
		#endregion

		#region Class Overrides
		public new EmailMessage this[int indexin]
		{
			get { return (EmailMessage)base[indexin]; }
			set { base[indexin] = value; }
		}

		/// <summary>
		/// Casting to EmailMessage means a non-message argument throws InvalidCastException.
		/// ValidMessage throws on the first failed check instead of returning false, so a rejected
		/// message surfaces as an exception.
		/// </summary>
		public override int Add(object obj)
		{
			int iIndex = -1;
			if(ValidMessage((EmailMessage)obj))
				iIndex = base.Add(obj);
			return iIndex;
		}

		private bool ValidMessage(EmailMessage emailMessage)
		{
			bool bValid = true;
			if(emailMessage.To.Count == 0)
			{
				bValid = false;
                throw new Exception("ERROR - No Recipients have been added to this message");
			}
			// A null From or Subject throws a NullReferenceException from Trim rather than the
			// message-specific exception.
			if(emailMessage.From.Trim().Length == 0)
			{
				bValid = false;
				throw new Exception("ERROR - No message body has been set");
			}
			if(emailMessage.Subject.Trim().Length == 0)
			{
				bValid = false;
				throw new Exception("ERROR - No subject has been set");
			}
			return bValid;
		}
		#endregion

		#region Serialization
		public string GetSerialization()
		{
            System.Text.StringBuilder oSB = new System.Text.StringBuilder();
            System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
			
			oXmlWriter.WriteStartElement("EmailMessages");
			foreach(EmailMessage oEmailMessage in this)
			{
				oXmlWriter.WriteRaw(oEmailMessage.GetSerialization());
			}	
			oXmlWriter.WriteEndElement();
			
			oXmlWriter.Flush();
			oXmlWriter.Close();
			return oSB.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
			oXmlDoc.LoadXml(serialization);
			LoadSerialization(oXmlDoc.DocumentElement);
		}

		public void LoadSerialization(System.Xml.XmlNode datanode)
		{
			foreach(System.Xml.XmlNode oNode in datanode.ChildNodes)
			{
				EmailMessage oEmailMessage = new EmailMessage();
				oEmailMessage.LoadSerialization(oNode);
				// Loaded messages pass through the validating Add, so one invalid message stops
				// the load with the earlier ones already added.
				this.Add(oEmailMessage);
			}
		}
		#endregion
	}
}
