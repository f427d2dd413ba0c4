/*
 * Top-level performance record for one user and one paradigm: identifying fields (user id, file
 * date, name, version, Guid) plus four nested sections. GetSerialization writes a PerformanceData
 * element holding each identifying field that is set. It puts each section inside a wrapper named
 * after it and lets that section's own writer fill it. LoadSerialization takes the PerformanceData
 * element, parses each identifying field it finds, and passes each section wrapper's inner XML to
 * that section's string loader. The constructor must run before loading, since it creates every
 * section that loading fills.
 */
using System;

using System.Xml;
namespace ZALDETIA.AutoloaderLib
{
	public class PerformanceData
	{
		private Guid							m_gUserID;
		private DateTime						m_dtFileDate;
		private string							m_sParadigmName;
		private string							m_sParadigmVersion;
		private AutoloaderPerformanceData		m_oAutoloaderPerformanceData;
		private ParadigmPerformanceData			m_oParadigmPerformanceData;
		private Guid							m_gParadigmGuid;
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
		public string ParadigmVersion
		{
			get
			{
				return m_sParadigmVersion;
			}
			set
			{
				m_sParadigmVersion = value;
			}
		}
        public AutoloaderPerformanceData AutoloaderPerformanceData
        {
            get
            {
                return m_oAutoloaderPerformanceData;
            }
            set
            {
                m_oAutoloaderPerformanceData = value;
            }
        }
        public ConfiguratorPerformanceData ConfiguratorPerformanceData { get; set; }
        public ParadigmPerformanceData ParadigmPerformanceData
		{
			get
			{
				return m_oParadigmPerformanceData;
			}
			set
			{
				m_oParadigmPerformanceData = value;
			}
		}

        public IntegrationPerformanceData IntegrationPerformanceData { get; set; }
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
		/// Guid.Empty, DateTime.MinValue and string.Empty mark the identifying fields as unset, and
		/// GetSerialization skips any field still holding one of them.
		/// </summary>
		public PerformanceData()
		{
			UserID = Guid.Empty;
			FileDate = DateTime.MinValue;
			ParadigmName = string.Empty;
			ParadigmVersion = string.Empty;
			AutoloaderPerformanceData = new AutoloaderPerformanceData();
            ConfiguratorPerformanceData = new ConfiguratorPerformanceData();
            ParadigmPerformanceData = new ParadigmPerformanceData();
            IntegrationPerformanceData = new IntegrationPerformanceData();
            ParadigmGuid = Guid.Empty;
        }
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("PerformanceData");
			if (UserID != Guid.Empty)
			{
				oWriter.WriteStartElement("UserID");
				oWriter.WriteString(UserID.ToString());
				oWriter.WriteEndElement();
			}
			// Written with the invariant culture's general pattern, which carries whole seconds
			// only. Fractional seconds are therefore lost on the round trip through the invariant
			// parse in LoadSerialization.
			if (FileDate != DateTime.MinValue)
			{
				oWriter.WriteStartElement("FileDate");
				oWriter.WriteString(FileDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
				oWriter.WriteEndElement();
			}
			if (ParadigmName != string.Empty)
			{
				oWriter.WriteStartElement("ParadigmName");
				oWriter.WriteString(ParadigmName);
				oWriter.WriteEndElement();
			}
			if (ParadigmVersion != string.Empty)
			{
				oWriter.WriteStartElement("ParadigmVersion");
				oWriter.WriteString(ParadigmVersion);
				oWriter.WriteEndElement();
			}
			// The autoloader section is the only one guarded, by its own HasData. The
			// configurator, ParadigmPerformanceData and integration sections are always written,
			// even when empty.
			if (AutoloaderPerformanceData.HasData())
			{
				oWriter.WriteStartElement("AutoloaderPerformanceData");
				AutoloaderPerformanceData.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
            oWriter.WriteStartElement("ConfiguratorPerformanceData");
            ConfiguratorPerformanceData.GetSerialization(oWriter);
            oWriter.WriteEndElement();
			oWriter.WriteStartElement("ParadigmPerformanceData");
			ParadigmPerformanceData.GetSerialization(oWriter);
			oWriter.WriteEndElement();
			oWriter.WriteStartElement("IntegrationPerformanceData");
			IntegrationPerformanceData.GetSerialization(oWriter);
			oWriter.WriteEndElement();
			if (ParadigmGuid != Guid.Empty)
			{
				oWriter.WriteStartElement("ParadigmGuid");
				oWriter.WriteString(ParadigmGuid.ToString());
				oWriter.WriteEndElement();
			}
			
			oWriter.WriteEndElement();
		}
		public void LoadSerialization(XmlNode node)
		{
			XmlNode oNode;
			oNode = node.SelectSingleNode("UserID");
			// new Guid throws on text that is not a Guid, which ends the load and leaves every
			// later field as it was.
			if (oNode != null) UserID = new Guid(oNode.InnerText);
			oNode = node.SelectSingleNode("FileDate");
			if (oNode != null) FileDate = Convert.ToDateTime(oNode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			oNode = node.SelectSingleNode("ParadigmName");
			if (oNode != null) ParadigmName = oNode.InnerText;
			oNode = node.SelectSingleNode("ParadigmVersion");
			if (oNode != null) ParadigmVersion = oNode.InnerText;
			oNode = node.SelectSingleNode("AutoloaderPerformanceData");
			if (oNode != null)  AutoloaderPerformanceData.LoadSerialization(oNode.InnerXml);
            oNode = node.SelectSingleNode("ConfiguratorPerformanceData");
            if (oNode != null) ConfiguratorPerformanceData.LoadSerialization(oNode.InnerXml);
			oNode = node.SelectSingleNode("ParadigmPerformanceData");
			// The wrapper holds the single ParadigmPerformanceData element that its
			// GetSerialization wrote, so the inner XML is a well-formed document. The string
			// overload parses it and reads that root's children.
			if (oNode != null)  ParadigmPerformanceData.LoadSerialization(oNode.InnerXml);
            oNode = node.SelectSingleNode("IntegrationPerformanceData");
            if (oNode != null) IntegrationPerformanceData.LoadSerialization(oNode.InnerXml);
            oNode = node.SelectSingleNode("ParadigmGuid");
            if (oNode != null) ParadigmGuid = new Guid(oNode.InnerText);
        }
	}
}
