using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
	public class UserInfo
	{
		/// <summary>
		/// Accessor for the UserID property.
		/// </summary>
		private Guid m_gUserID;
		public Guid UserID
		{
			get
			{
				return m_gUserID;
			}
			set
			{
				m_gUserID = value;
			}
		}

		/// <summary>
		/// Accessor for the UserName property.
		/// </summary>
		private string m_sUserName;
		public string UserName
		{
			get
			{
				return m_sUserName;
			}
			set
			{
				m_sUserName = value;
			}
		}

		/// <summary>
		/// Accessor for the Password property.
		/// </summary>
		private string m_sPassword;
		public string Password
		{
			get
			{
				return m_sPassword;
			}
			set
			{
				m_sPassword = value;
			}
		}

		/// <summary>
		/// Accessor for the number of clients this user has access to.
		/// </summary>
		private int m_iNumberClients;
		public int NumberClients
		{
			get
			{
				return m_iNumberClients;
			}
			set
			{
				m_iNumberClients = value;
			}
		}

		/// <summary>
		/// Accessor for the ClientName property
		/// </summary>
		private string m_sClientName;
		public string ClientName
		{
			get
			{
				return m_sClientName;
			}
			set
			{
				m_sClientName = value;
			}
		}

		/// <summary>
		/// Accessor for the ClientCity property.
		/// </summary>
		private string m_sClientCity;
		public string ClientCity
		{
			get
			{
				return m_sClientCity;
			}
			set
			{
				m_sClientCity = value;
			}
		}

		/// <summary>
		/// Accessor for the ClientState property.
		/// </summary>
		private string m_sClientState;
		public string ClientState
		{
			get
			{
				return m_sClientState;
			}
			set
			{
				m_sClientState = value;
			}
		}

		/// <summary>
		/// Accessor for the ClientPhone property
		/// </summary>
		private string m_sClientPhone;
		public string ClientPhone
		{
			get
			{
				return m_sClientPhone;
			}
			set
			{
				m_sClientPhone = value;
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public UserInfo()
		{
			UserID = Guid.Empty;
			UserName = string.Empty;
			Password = string.Empty;
			NumberClients = 0;
			ClientName = string.Empty;
			ClientCity = string.Empty;
			ClientState = string.Empty;
			m_sClientPhone = string.Empty;
		}


		/// <summary>
		/// Serializes this object into XML format.
		/// </summary>
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("UserInfo");
			if (UserID != Guid.Empty)
			{
				oWriter.WriteStartElement("UserID");
				oWriter.WriteString(this.UserID.ToString());
				oWriter.WriteEndElement();
			}

			if (UserName != string.Empty)
			{
				oWriter.WriteStartElement("UserName");
				oWriter.WriteString(this.UserName);
				oWriter.WriteEndElement();
			}

			if (Password != string.Empty)
			{
				oWriter.WriteStartElement("Password");
				oWriter.WriteString(this.Password);
				oWriter.WriteEndElement();
			}

			if (NumberClients > 0)
			{
				oWriter.WriteStartElement("NumberClients");
				oWriter.WriteString(this.NumberClients.ToString(CultureInfo.InvariantCulture));
				oWriter.WriteEndElement();
			}

			if (ClientName != string.Empty)
			{
				oWriter.WriteStartElement("ClientName");
				oWriter.WriteString(this.ClientName);
				oWriter.WriteEndElement();
			}

			if (ClientCity != string.Empty)
			{
				oWriter.WriteStartElement("ClientCity");
				oWriter.WriteString(this.ClientCity);
				oWriter.WriteEndElement();
			}

			if (ClientState != string.Empty)
			{
				oWriter.WriteStartElement("ClientState");
				oWriter.WriteString(this.ClientState);
				oWriter.WriteEndElement();
			}

			if (ClientPhone != string.Empty)
			{
				oWriter.WriteStartElement("ClientPhone");
				oWriter.WriteString(this.ClientPhone);
				oWriter.WriteEndElement();
			}

			oWriter.WriteEndElement();
		}

		/// <summary>
		/// This message loads data into this item from an XmlNode object. This is the received
		/// message from Serialize.  Upon completion, all the properties of this object should be
		/// re-populated with whatever values Serialize originally put in the XML
		/// </summary>
		/// <param name="node">The XmlNode object to decode.</param>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode xUserID = node.SelectSingleNode("UserID");
			if (xUserID != null)
			{
				this.UserID = new Guid(xUserID.InnerText);
			}

			XmlNode xUserName = node.SelectSingleNode("UserName");
			if (xUserName != null)
			{
				this.UserName = xUserName.InnerText;
			}

			XmlNode xPassword = node.SelectSingleNode("Password");
			if (xPassword != null)
			{
				this.Password = xPassword.InnerText;
			}

			XmlNode xNumberClients = node.SelectSingleNode("NumberClients");
			if (xNumberClients != null)
			{
				this.NumberClients = Convert.ToInt32(xNumberClients.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xClientName = node.SelectSingleNode("ClientName");
			if (xClientName != null)
			{
				this.ClientName = xClientName.InnerText;
			}

			XmlNode xClientCity = node.SelectSingleNode("ClientCity");
			if (xClientCity != null)
			{
				this.ClientCity = xClientCity.InnerText;
			}

			XmlNode xClientState = node.SelectSingleNode("ClientState");
			if (xClientState != null)
			{
				this.ClientState = xClientState.InnerText;
			}

			XmlNode xClientPhone = node.SelectSingleNode("ClientPhone");
			if (xClientPhone != null)
			{
				this.ClientPhone = xClientPhone.InnerText;
			}
		}
	}

	public class UserInfoList : List<UserInfo>
	{
		public void WriteFile(string Path)
		{
            //Get the serialization of the entire object
            string s = GetSerialization();

            //Encrypted with the backup encryption scheme
            //because a user could conceivably lose their
            //login information if they lost this file.
            BaseCampEncryption oEncrypt = new BaseCampEncryption();
            byte[] data = oEncrypt.Encrypt(s);

            //Create the new file.
            BinaryWriter bw = new BinaryWriter(File.Open(Path, FileMode.Create));
            bw.Write(data);
            bw.Close();
            BaseCampSharedFunctions.SetFileSecurity(Path);

		}

		public void LoadFromFile(string Path)
		{
			if (File.Exists(Path))
			{
				//Load the entire UserInfoList object from a file.
				BinaryReader br = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
				byte[] data = br.ReadBytes((int)br.BaseStream.Length);
				br.Close();

                //Encrypted with the backup encryption scheme 
                //because a user could conceivably lose their
                //login information if they lost this file.
                BaseCampEncryption oDecrypt = new BaseCampEncryption();
                byte[] outdata = oDecrypt.Decrypt(data);
                
                LoadSerialization(Encoding.UTF8.GetString(outdata));
			}
		}

		public string GetSerialization()
		{
            //Settings for formatting the XML nicely.
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;

            //The string builder that XmlWriter will output to.
            StringBuilder sb = new StringBuilder();

            //The actual XML writer, sends output to sb.
            XmlWriter writer = XmlWriter.Create(sb, settings);
            writer.WriteStartElement("UserInfoList");

            foreach (UserInfo ui in this)
            {
            	ui.GetSerialization(writer);
            }
            
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("UserInfoList");
			foreach (UserInfo ui in this)
			{
				ui.GetSerialization(oWriter);
			}
			
			oWriter.WriteEndElement();

		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument oDoc = new XmlDocument();

			oDoc.LoadXml(sXML);
			//Loop over all the user elements.
			foreach (XmlNode n in oDoc.DocumentElement.ChildNodes)
			{
				UserInfo ui = new UserInfo();
				ui.LoadSerialization(n);
				this.Add(ui);
			}

		}
	}
}
