/*
 * Holds one user's identity, credentials and client contact details, and converts them to and from
 * a UserInfo XML element. GetSerialization writes only the fields that differ from their defaults.
 * LoadSerialization reads the elements present by name into the existing object and leaves the
 * rest untouched. UserInfoList drives both methods for each entry.
 */
using System;

using System.Globalization;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public class UserInfo
	{
		private Guid m_gUserID;
		public Guid UserID
		{
			get { return m_gUserID; }
			set { m_gUserID = value; }
		}
		private string m_sUserName;
		public string UserName
		{
			get { return m_sUserName; }
			set { m_sUserName = value; }
		}
		private string m_sPassword;
		public string Password
		{
			get { return m_sPassword; }
			set { m_sPassword = value; }
		}
		private int m_iNumberClients;
		public int NumberClients
		{
			get { return m_iNumberClients; }
			set { m_iNumberClients = value; }
		}
		private string m_sClientName;
		public string ClientName
		{
			get { return m_sClientName; }
			set { m_sClientName = value; }
		}
		private string m_sClientCity;
		public string ClientCity
		{
			get { return m_sClientCity; }
			set { m_sClientCity = value; }
		}
		private string m_sClientState;
		public string ClientState
		{
			get { return m_sClientState; }
			set { m_sClientState = value; }
		}
		private string m_sClientPhone;
		public string ClientPhone
		{
			get { return m_sClientPhone; }
			set { m_sClientPhone = value; }
		}

		/// <summary>
		/// Every field starts at its default (Guid.Empty, an empty string or zero), and these are
		/// exactly the values GetSerialization omits.
		/// </summary>
		public UserInfo()
		{
			this.UserID = Guid.Empty;
			this.UserName = String.Empty;
			this.Password = String.Empty;
			this.NumberClients = 0;
			this.ClientName = String.Empty;
			this.ClientCity = String.Empty;
			this.ClientState = String.Empty;
			// The backing field is assigned directly; since the property only wraps it, this has
			// the same effect as setting ClientPhone.
			this.m_sClientPhone = String.Empty;
		}

		/// <summary>
		/// Copies every field into a new object. All are value types or immutable strings, so the
		/// copy is fully independent of the original.
		/// </summary>
		public UserInfo Clone()
		{
			UserInfo oInfo = new UserInfo();
			oInfo.UserID = this.UserID;
			oInfo.UserName = this.UserName;
			oInfo.Password = this.Password;
			oInfo.NumberClients = this.NumberClients;
			oInfo.ClientName = this.ClientName;
			oInfo.ClientCity = this.ClientCity;
			oInfo.ClientState = this.ClientState;
			oInfo.m_sClientPhone = this.m_sClientPhone;
			return oInfo;
		}

		public void GetSerialization(System.Xml.XmlWriter oWriter)
		{
			//Begin Element: UserInfo
			oWriter.WriteStartElement(@"UserInfo");

			// Begin Element: m_gUserID
			if (this.UserID != Guid.Empty)
			{
				oWriter.WriteStartElement(@"UserID");
				// Guid.ToString writes the 32 hex digits in hyphenated groups, which the Guid
				// constructor in LoadSerialization parses back.
				oWriter.WriteString(this.UserID.ToString());
				oWriter.WriteEndElement();
			}
			// End Element: m_gUserID

			// Begin Element: m_sUserName
			if (this.UserName != String.Empty)
			{
				oWriter.WriteStartElement(@"UserName");
				oWriter.WriteString(this.UserName);
				oWriter.WriteEndElement();
			}
			// End Element: m_sUserName

			// Begin Element: m_sPassword
			if (this.Password != String.Empty)
			{
				oWriter.WriteStartElement(@"Password");
				oWriter.WriteString(this.Password);
				oWriter.WriteEndElement();
			}
			// End Element: m_sPassword

			// Begin Element: m_iNumberClients
			if (this.NumberClients > 0)
			{
				// Only a positive NumberClients is written. Zero or a negative value is left out
				// and reads back as the receiver's current value.
				oWriter.WriteStartElement(@"NumberClients");
				oWriter.WriteString(this.NumberClients.ToString(CultureInfo.InvariantCulture));
				oWriter.WriteEndElement();
			}
			// End Element: m_iNumberClients

			// Begin Element: m_sClientName
			if (this.ClientName != String.Empty)
			{
				oWriter.WriteStartElement(@"ClientName");
				oWriter.WriteString(this.ClientName);
				oWriter.WriteEndElement();
			}
			// End Element: m_sClientName

			// Begin Element: m_sClientCity
			if (this.ClientCity != String.Empty)
			{
				oWriter.WriteStartElement(@"ClientCity");
				oWriter.WriteString(this.ClientCity);
				oWriter.WriteEndElement();
			}
			// End Element: m_sClientCity

			// Begin Element: m_sClientState
			if (this.ClientState != String.Empty)
			{
				oWriter.WriteStartElement(@"ClientState");
				oWriter.WriteString(this.ClientState);
				oWriter.WriteEndElement();
			}
			// End Element: m_sClientState

			// Begin Element: m_sClientPhone
			if (this.ClientPhone != String.Empty)
			{
				// A null ClientPhone also passes the check above and is written as an empty
				// element, which reloads as an empty string.
				oWriter.WriteStartElement(@"ClientPhone");
				oWriter.WriteString(this.ClientPhone);
				oWriter.WriteEndElement();
			}
			// End Element: m_sClientPhone

			//End Element: UserInfo
			oWriter.WriteEndElement();
		}
		public void LoadSerialization(string serialization)
		{
			System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
			oDoc.LoadXml(serialization);
			this.LoadSerialization(oDoc.DocumentElement);
		}
		/// <summary>
		/// Looks up each field among the direct children of node, so order does not matter and
		/// unknown elements are ignored. A missing element keeps the current value.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode node)
		{
			System.Xml.XmlNode oNode;

			oNode = node.SelectSingleNode("UserID");
			if (oNode != null)
			{
				// Text that is not a valid Guid throws FormatException here, before any other
				// field has been changed.
				this.UserID = new Guid(oNode.InnerText);
			}

			oNode = node.SelectSingleNode("UserName");
			if (oNode != null)
			{
				this.UserName = oNode.InnerText;
			}

			oNode = node.SelectSingleNode("Password");
			if (oNode != null)
			{
				this.Password = oNode.InnerText;
			}

			oNode = node.SelectSingleNode("NumberClients");
			if (oNode != null)
			{
				// Convert.ToInt32 with the invariant culture throws FormatException on non-numeric
				// text and OverflowException beyond the Int32 range, after UserID, UserName and
				// Password are already set.
				this.NumberClients = System.Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
			}

			oNode = node.SelectSingleNode("ClientName");
			if (oNode != null)
			{
				this.ClientName = oNode.InnerText;
			}

			oNode = node.SelectSingleNode("ClientCity");
			if (oNode != null)
			{
				this.ClientCity = oNode.InnerText;
			}

			oNode = node.SelectSingleNode("ClientState");
			if (oNode != null)
			{
				this.ClientState = oNode.InnerText;
			}

			oNode = node.SelectSingleNode("ClientPhone");
			if (oNode != null)
			{
				this.ClientPhone = oNode.InnerText;
			}
		}
	}
}
