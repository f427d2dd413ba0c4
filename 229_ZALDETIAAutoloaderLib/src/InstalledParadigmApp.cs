/*
 * Describes one installed app (name, user, version, a Guid, a list of users and a size in
 * megabytes) and writes it as an InstalledParadigmApp XML element or reads it back. AppName,
 * UserName, Version and SizeMB are always written, while ParadigmGuid and the user list are
 * skipped when empty. Loading leaves any field whose element is missing at the constructor's
 * value, so the constructor must run first. The constructor is also what creates the UserInfoList
 * that the load appends into.
 */
using System;
using System.Xml;
namespace ZALDETIA.AutoloaderLib 
{
	public class InstalledParadigmApp
	{
		private	string		m_sAppName;
		private string		m_sUserName;
		private string		m_sVersion;
		private	Guid		m_gParadigmGuid;
		private UserInfoList m_oUsersInfoList;
        public string AppName
        {
			get
			{
				return m_sAppName;
			}
			set
			{
				m_sAppName = value;
			}
		}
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
		public string Version
		{
			get
			{
				return m_sVersion;
			}
			set
			{
				m_sVersion = value;
			}
		}
		public Guid ParadigmGuid
		{
			get
			{
				return m_gParadigmGuid;
			}
			set
			{
				m_gParadigmGuid = value;
			}
		}
		public UserInfoList UserInfoList
		{
			get
			{
				return m_oUsersInfoList;
			}
			set
			{
				m_oUsersInfoList = value;
			}
		}


        public double SizeMB { get; set; }

        public InstalledParadigmApp()
		{
			AppName = string.Empty;
			UserName = string.Empty;
			Version = string.Empty;
			ParadigmGuid = Guid.Empty;
			UserInfoList = new UserInfoList();
            SizeMB = 0.0;
        }
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("InstalledParadigmApp");
			oWriter.WriteStartElement("AppName");
			oWriter.WriteString(AppName);
			oWriter.WriteEndElement();
			oWriter.WriteStartElement("UserName");
			oWriter.WriteString(UserName);
			oWriter.WriteEndElement();
			oWriter.WriteStartElement("Version");
			oWriter.WriteString(Version);
			oWriter.WriteEndElement();
			if (ParadigmGuid!=Guid.Empty)
			{
				oWriter.WriteStartElement("ParadigmGuid");
				oWriter.WriteString(ParadigmGuid.ToString());
				oWriter.WriteEndElement();
			}
			// The user list goes inside its own UserInfoList wrapper, and LoadSerialization hands
			// that wrapper's inner XML to UserInfoList.LoadSerialization.
			if (UserInfoList.Count > 0)
			{
				oWriter.WriteStartElement("UserInfoList");
				UserInfoList.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
            oWriter.WriteStartElement("SizeMB");
            // No format provider is passed here or to Double.Parse on load, so both follow the
            // thread's current culture.
            oWriter.WriteString(this.SizeMB.ToString());
            oWriter.WriteEndElement();
            oWriter.WriteEndElement();
		}
		public void LoadSerialization(XmlNode node)
		{
			XmlNode oNode;
			oNode = node.SelectSingleNode("AppName");
			if (oNode != null) AppName = oNode.InnerText;
			oNode = node.SelectSingleNode("UserName");
			if (oNode != null) UserName = oNode.InnerText;
			oNode = node.SelectSingleNode("Version");
			if (oNode != null) Version = oNode.InnerText;
			
			oNode = node.SelectSingleNode("ParadigmGuid");
			// new Guid parses the default hyphenated form that ToString wrote, and malformed text
			// throws.
			if (oNode != null)  ParadigmGuid = new Guid(oNode.InnerText);
			oNode = node.SelectSingleNode("UserInfoList");
			if (oNode != null) UserInfoList.LoadSerialization(oNode.InnerXml);
            oNode = node.SelectSingleNode("SizeMB");
            if (oNode != null) this.SizeMB = Double.Parse(oNode.InnerText);
        }
	}
}
