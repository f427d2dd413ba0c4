/*
 * Holds one outgoing e-mail (sender, subject, body, priority, message type and recipient
 * addresses) and converts it to and from a small XML document. As a MarshalByRefObject it can be
 * passed by reference across remoting boundaries. GetSerialization and LoadSerialization use the
 * same lowercase element names, and the enum values travel in their integer form.
 */
using System;
using System.Xml;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
	public class EmailMessage : MarshalByRefObject
	{
		#region Const Declarations

		private const int SerializationVersion = 1;
		#endregion

		#region Private Declarations

		private ZALDETIAArrayList alTo = null;
		private string sFrom = null;
		private EmailPriority eEmailPriority;
		private string sMessage = null;
		private string sSubject = null;
		private EmailMessageType eEmailMessageType;
		#endregion

		#region Constructor
		/// <summary>
		/// A new message starts with an empty recipient list, Normal priority and the OnOrder type;
		/// the string fields stay null until they are set.
		/// </summary>
		public EmailMessage()
		{
			alTo = new ZALDETIAArrayList();
			eEmailPriority = EmailPriority.Normal;
			eEmailMessageType = EmailMessageType.OnOrder;
		}
		#endregion

		#region Public Properties
		public string From
		{
			get{ return sFrom; }
			set{ sFrom = value; }
		}

		public EmailPriority MailPriority
		{
			get{ return eEmailPriority; }
			set{ eEmailPriority = value; }
		}

		public string Message
		{
			get{ return sMessage; }
			set{ sMessage = value; }
		}

		public string Subject
		{
			get{ return sSubject; }
			set{ sSubject = value; }
		}

		public EmailMessageType MessageType
		{
			get{ return eEmailMessageType; }
			set{ eEmailMessageType = value; }
		}
		#endregion

		#region Public Methods

		public void AddRecipient(string Recipient)
		{
			alTo.Add(Recipient);
		}
		#endregion

		#region Public Properties
		public ZALDETIAArrayList To
		{
			get{ return alTo; }
		}
		#endregion

		#region Serialization
		public string GetSerialization()
		{
			StringBuilder oSB = new StringBuilder();
			XmlWriter oXmlWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

			// An unset From, Message or Subject is written as an empty element, so it reads back
			// as an empty string rather than null.
			oXmlWriter.WriteStartElement("EMailMessage");

			oXmlWriter.WriteStartElement("from");
			oXmlWriter.WriteString(sFrom);
			oXmlWriter.WriteEndElement();

			oXmlWriter.WriteStartElement("message");
			oXmlWriter.WriteString(sMessage);
			oXmlWriter.WriteEndElement();

			oXmlWriter.WriteStartElement("subject");
			oXmlWriter.WriteString(sSubject);
			oXmlWriter.WriteEndElement();

			oXmlWriter.WriteStartElement("emailmessagetype");
			// Enums are written as numbers. For example, a value whose underlying integer is 2
			// becomes the text 2, and LoadSerialization casts the parsed number back to the enum.
			oXmlWriter.WriteString(Convert.ToInt32(eEmailMessageType).ToString());
			oXmlWriter.WriteEndElement();

			oXmlWriter.WriteStartElement("emailpriority");
			oXmlWriter.WriteString(Convert.ToInt32(eEmailPriority).ToString());
			oXmlWriter.WriteEndElement();

			oXmlWriter.WriteStartElement("recipients");
			foreach(string sTo in alTo)
			{
				oXmlWriter.WriteStartElement("recipient");
				oXmlWriter.WriteString(sTo);
				oXmlWriter.WriteEndElement();
			}
			oXmlWriter.WriteEndElement();

			oXmlWriter.WriteEndElement();

			oXmlWriter.Flush();
			oXmlWriter.Close();
			return oSB.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument oXmlDoc = new XmlDocument();
			oXmlDoc.LoadXml(serialization);
			LoadSerialization(oXmlDoc.DocumentElement);
		}

		/// <summary>
		/// Each element is looked up by name directly under the given node, and the root element's
		/// own name is not checked. If an element is missing, the lookup is null and the next
		/// InnerText access throws.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode oXmlNode = node.SelectSingleNode("from");
			sFrom = oXmlNode.InnerText;

			oXmlNode = node.SelectSingleNode("message");
			sMessage = oXmlNode.InnerText;

			oXmlNode = node.SelectSingleNode("subject");
			sSubject = oXmlNode.InnerText;

			oXmlNode = node.SelectSingleNode("emailmessagetype");
			eEmailMessageType = (EmailMessageType)Int32.Parse(oXmlNode.InnerText);

			oXmlNode = node.SelectSingleNode("emailpriority");
			eEmailPriority = (EmailPriority)Int32.Parse(oXmlNode.InnerText);

			oXmlNode = node.SelectSingleNode("recipients");
			// Recipients are appended to the existing list without clearing it first, so loading
			// into a message that already has recipients keeps the old ones.
			foreach(XmlNode recipient in oXmlNode.ChildNodes)
			{
				alTo.Add(recipient.InnerText);
			}
		}
		#endregion
	}
}
