using System;
using System.Text;
using System.Xml;
using System.Globalization;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Low overhead object for checking the contents of PerformanceData uploads.
	/// </summary>
	public class PerformanceDataCheck
	{
		//These variables are in same order as PerformanceData file
		private Guid m_gInstallGuid;
		private Guid m_gParadigmGuid;
		private string m_sParadigmName;
		private Guid m_gUserID;
		private DateTime m_dtFileDate;
		private PerformanceDataFileType m_eFileType;

		/// <summary>
		/// Obtain the installation GUID associated with this data file.
		/// </summary>
		public Guid InstallGuid
		{
			get
			{
				return m_gInstallGuid;
			}
			set
			{
				m_gInstallGuid = value;
			}
		}

		/// <summary>
		/// Obtain the Paradigm GUID associated with this data file.
		/// </summary>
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

		/// <summary>
		/// Obtain the Paradigm name associated with this data file.
		/// </summary>
		public string ParadigmName
		{
			get
			{
				return m_sParadigmName;
			}
			set
			{
				m_sParadigmName = value;
			}
		}

		/// <summary>
		/// Obtain the file date.
		/// </summary>
		public DateTime FileDate
		{
			get
			{
				return m_dtFileDate;
			}
			set
			{
				m_dtFileDate = value;
			}
		}

		/// <summary>
		/// Obtain the User's GUID associated with this file.
		/// </summary>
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
		/// Obtain the type of performance data file.
		/// </summary>
		public PerformanceDataFileType FileType
		{
			get
			{
				return m_eFileType;
			}
			set
			{
				m_eFileType = value;
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public PerformanceDataCheck()
		{
			InstallGuid = Guid.Empty;
			ParadigmGuid = Guid.Empty;
			ParadigmName = string.Empty;
			UserID = Guid.Empty;
			FileDate = DateTime.MinValue;
			FileType = PerformanceDataFileType.None;

		}

		/// <summary>
		/// Get the serialized version of this object.
		/// </summary>
		/// <returns>The serialized version of this object.</returns>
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
            writer.WriteStartElement("PerformanceData");

            if (InstallGuid != Guid.Empty)
            {
                writer.WriteStartElement("InstallGuid");
                writer.WriteString(InstallGuid.ToString());
                writer.WriteEndElement();
            }

			if (ParadigmGuid != Guid.Empty)
			{
				writer.WriteStartElement("ParadigmGuid");
				writer.WriteString(ParadigmGuid.ToString());
				writer.WriteEndElement();
			}

			if (ParadigmName != string.Empty)
			{
				writer.WriteStartElement("ParadigmName");
				writer.WriteString(ParadigmName);
				writer.WriteEndElement();
			}

            if (UserID != Guid.Empty)
            {
                writer.WriteStartElement("UserID");
                writer.WriteString(UserID.ToString());
                writer.WriteEndElement();
            }

            if (FileDate != DateTime.MinValue)
            {
                writer.WriteStartElement("FileDate");
                writer.WriteString(FileDate.ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (FileType != PerformanceDataFileType.None)
            {
                writer.WriteStartElement("FileType");
                writer.WriteString(((int)FileType).ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            
            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
	        XmlDocument xDoc = new XmlDocument();
	        xDoc.LoadXml(serialization);

            this.LoadSerialization(xDoc.DocumentElement);
        }

		/// <summary>
		/// This message loads data into this item from an XmlNode object. This is the received
		/// message from Serialize.  Upon completion, all the properties of this object should be
		/// re-populated with whatever values Serialize originally put in the XML
		/// </summary>
		/// <param name="node">The XmlNode object to decode.</param>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode xInstallGuid = node.SelectSingleNode("InstallGuid");
			if (xInstallGuid != null)
			{
				this.InstallGuid = new Guid(xInstallGuid.InnerText);
			}

			XmlNode xParadigmGuid = node.SelectSingleNode("ParadigmGuid");
			if (xParadigmGuid != null)
			{
				this.ParadigmGuid = new Guid(xParadigmGuid.InnerText);
			}

			XmlNode xParadigmName = node.SelectSingleNode("ParadigmName");
			if (xParadigmName != null)
			{
				this.ParadigmName = xParadigmName.InnerText;
			}

			XmlNode xUserID = node.SelectSingleNode("UserID");
			if (xUserID != null)
			{
				this.UserID = new Guid(xUserID.InnerText);
			}

			XmlNode xFileDate = node.SelectSingleNode("FileDate");
			if (xFileDate != null)
			{
				this.FileDate = Convert.ToDateTime(xFileDate.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xFileType = node.SelectSingleNode("FileType");
			if (xFileType != null)
			{
				this.FileType = (PerformanceDataFileType)Convert.ToInt32(xFileType.InnerText, CultureInfo.InvariantCulture);
			}
		}
	}
}
