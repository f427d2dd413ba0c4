/*
 * Holds one install record (ID, file name, size, chunk count, target users, registry path, name
 * and hive, description, admin flag) and converts it to and from an XML fragment. GetSerialization
 * writes each property as a child element of an ApplicationInstall element, with enums as their
 * integer values and the flag as "True" or "False". The string overload of LoadSerialization
 * parses the text and hands the root element to the node overload, which reads the same element
 * names back by name. A collection can also call the node overload directly for each child of a
 * larger document.
 */
using System;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Description of InstallForUsers.
	/// </summary>
	public enum InstallForUsers
	{
		/// <summary>
		/// Both Clients
		/// </summary>
		Install_For_Both_Clients = 0,
		/// <summary>
		/// Client 1 Only
		/// </summary>
		Install_For_Client_1_Only = 1,
		/// <summary>
		/// Client 2 Only
		/// </summary>
		Install_For_Client_2_Only = 2,
		/// <summary>
		/// Install System Wide
		/// </summary>
		Install_System_Wide = 3,
		/// <summary>
		/// Install for a specific user (current logon)
		/// </summary>
		Install_For_Specific_User = 4
	}

	/// <summary>
	/// Description of RegistryKeyLocations.
	/// </summary>
	public enum RegistryKeyLocations
	{
		/// <summary>
		/// CurrentUser is 0 and LocalMachine 1; the XML stores these numbers, not the names.
		/// </summary>
		CurrentUser,
		LocalMachine
	}

	/// <summary>
	/// Summary description for ApplicationInstall.
	/// </summary>
	/*
	 * <ApplicationInstall>
	 *  <ID>1</ID> 
	 *  <FileName>test</FileName> 
	 *  <FileSize>43950</FileSize> 
	 *  <TotalChunks>44</TotalChunks> 
	 *  <InstallForUsers>1</InstallForUsers> 
	 *  <Description>abc</Description> 
	 * </ApplicationInstall>
	*/
	public class ApplicationInstall 
	{
		private int m_iID;
		private string m_sFileName;
		private int m_iFileSize;
		private int m_iTotalChunks;
		/// <summary>
		/// Stays at Install_For_Both_Clients (0) unless set or loaded from an integer element.
		/// </summary>
		private InstallForUsers m_eInstallForUsers;
		private string m_sInstalledRegistryKeyPath;
		private string m_sInstalledRegistryKeyName;
		private RegistryKeyLocations m_eRegistryKeyLocation;
		private string m_sDescription;
		/// <summary>
		/// Left unchanged by LoadSerialization when the RequireAdmin element is absent.
		/// </summary>
		private bool m_bRequireAdmin;


		public int ID
		{
			get{return this.m_iID;}
			set{this.m_iID = value;}
		}

		public string FileName
		{
			get{return this.m_sFileName;}
			set{this.m_sFileName = value;}
		}

		public int FileSize
		{
			get{return this.m_iFileSize;}
			set{this.m_iFileSize = value;}
		}

		public int TotalChunks
		{
			get{return this.m_iTotalChunks;}
			set{this.m_iTotalChunks = value;}
		}
		
		public InstallForUsers InstallForUsers
		{
			get{return this.m_eInstallForUsers;}
			set{this.m_eInstallForUsers = value;}
		}

		public string InstalledRegistryKeyPath
		{
			get{return this.m_sInstalledRegistryKeyPath;}
			set{this.m_sInstalledRegistryKeyPath = value;}
		}

		public string InstalledRegistryKeyName
		{
			get{return this.m_sInstalledRegistryKeyName;}
			set{this.m_sInstalledRegistryKeyName = value;}
		}

		public RegistryKeyLocations RegistryKeyLocation
		{
			get{return this.m_eRegistryKeyLocation;}
			set{this.m_eRegistryKeyLocation = value;}
		}

		public string Description
		{
			get{return this.m_sDescription;}
			set{this.m_sDescription = value;}
		}
		public bool RequireAdmin
		{
			get{return this.m_bRequireAdmin;}
			set{this.m_bRequireAdmin = value;}
		}
		
		/// <summary>
		/// Omitting the XML declaration lets a caller splice the result into a larger document as
		/// raw text.
		/// </summary>
		public string GetSerialization()
		{
			System.Text.StringBuilder serializedInstall = new System.Text.StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;

			XmlWriter xWriter = XmlWriter.Create(serializedInstall, settings);
			xWriter.WriteStartElement("ApplicationInstall");
				xWriter.WriteStartElement("ID"); xWriter.WriteString(this.ID.ToString()); xWriter.WriteEndElement();
				xWriter.WriteStartElement("FileName"); xWriter.WriteString(this.FileName); xWriter.WriteEndElement();
				xWriter.WriteStartElement("FileSize"); xWriter.WriteString(this.FileSize.ToString()); xWriter.WriteEndElement();
				xWriter.WriteStartElement("TotalChunks"); xWriter.WriteString(this.TotalChunks.ToString()); xWriter.WriteEndElement();
				// Convert.ToInt32 yields the enum's underlying value, e.g.
				// Install_For_Client_2_Only is written as "2".
				xWriter.WriteStartElement("InstallForUsers"); xWriter.WriteString(Convert.ToInt32(this.InstallForUsers).ToString()); xWriter.WriteEndElement();
				xWriter.WriteStartElement("InstalledRegistryKeyPath"); xWriter.WriteString(this.InstalledRegistryKeyPath); xWriter.WriteEndElement();
				xWriter.WriteStartElement("InstalledRegistryKeyName"); xWriter.WriteString(this.InstalledRegistryKeyName); xWriter.WriteEndElement();
				xWriter.WriteStartElement("RegistryKeyLocation"); xWriter.WriteString(Convert.ToInt32(this.RegistryKeyLocation).ToString()); xWriter.WriteEndElement();
				xWriter.WriteStartElement("Description"); xWriter.WriteString(this.Description); xWriter.WriteEndElement();
				// bool.ToString gives "True" or "False", both of which Convert.ToBoolean accepts
				// on load.
				xWriter.WriteStartElement("RequireAdmin"); xWriter.WriteString(this.RequireAdmin.ToString()); xWriter.WriteEndElement();
			xWriter.WriteEndElement();
			// The writer buffers output, so it must be flushed and closed before the builder is
			// read, or the end of the XML can be missing.
			xWriter.Flush();
			xWriter.Close();
			return serializedInstall.ToString();
		}

		public void LoadSerialization(string sXml)
		{
			// <?xml version="1.0" encoding="utf-8" ?> 
			// <ApplicationInstalls>
			//	<ApplicationInstall>
			//	 <ID>1</ID> 
			//	 <FileName>test</FileName> 
			//	 <FileSize>43950</FileSize> 
			//	 <TotalChunks>44</TotalChunks> 
			//	 <InstallForUsers>1</InstallForUsers> 
			//   <InstalledRegistryKeyPath>SOFTWARE\LOCATION\Test</InstalledRegistryKeyPath>
			//   <InstalledRegistryKeyName>Key</InstalledRegistryKeyName>
			//   <RegistryKeyLocation>spot</RegistryKeyLocation>
			//   <RequireAdmin>True</RequireAdmin>
			//	 <Description>abc</Description> 
			//	</ApplicationInstall>
			// </ApplicationInstalls>

			XmlDocument xDoc = new XmlDocument();
			// With no resolver, the parser does not fetch external resources such as DTDs named in
			// the input.
			xDoc.XmlResolver = null;
			xDoc.LoadXml(sXml);
			// Fields are looked up relative to the document element, so they must be its direct
			// children.
			this.LoadSerialization(xDoc.DocumentElement);
		}

		/// <summary>
		/// Each field is found by element name, so element order does not matter. Every element
		/// except RequireAdmin must exist: a missing one makes SelectSingleNode return null, and
		/// reading InnerText then throws a NullReferenceException.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode nodeWork = node.SelectSingleNode("ID");
			// TryParse writes straight into the backing field and sets it to 0 on text that is not
			// an integer, e.g. "abc", rather than keeping the previous value.
			Int32.TryParse(nodeWork.InnerText, out this.m_iID);

			nodeWork = node.SelectSingleNode("FileName");
			this.FileName = nodeWork.InnerText;

			nodeWork = node.SelectSingleNode("FileSize");
			Int32.TryParse(nodeWork.InnerText, out this.m_iFileSize);

			nodeWork = node.SelectSingleNode("TotalChunks");
			Int32.TryParse(nodeWork.InnerText, out this.m_iTotalChunks);

			nodeWork = node.SelectSingleNode("InstallForUsers");
			int iWork = 0;
			// Unlike the int fields, the enum keeps its previous value when the text is not an
			// integer. An integer outside the defined members, such as 7, is cast without a check.
			if(Int32.TryParse(nodeWork.InnerText, out iWork))
			{
				this.m_eInstallForUsers = (InstallForUsers)iWork;
			}

			nodeWork = node.SelectSingleNode("InstalledRegistryKeyPath");
			this.m_sInstalledRegistryKeyPath = nodeWork.InnerText;

			nodeWork = node.SelectSingleNode("InstalledRegistryKeyName");
			this.m_sInstalledRegistryKeyName = nodeWork.InnerText;

			nodeWork = node.SelectSingleNode("RegistryKeyLocation");
			iWork = 0;
			if(Int32.TryParse(nodeWork.InnerText, out iWork))
			{
				this.m_eRegistryKeyLocation = (RegistryKeyLocations)iWork;
			}

			nodeWork = node.SelectSingleNode("Description");
			this.m_sDescription = nodeWork.InnerText;

			nodeWork = node.SelectSingleNode("RequireAdmin");
			// RequireAdmin is optional; when present, Convert.ToBoolean throws FormatException for
			// text other than true or false (any case).
			if(nodeWork != null)
			{
				this.m_bRequireAdmin = Convert.ToBoolean(nodeWork.InnerText); 
			}

		}
	}
}
