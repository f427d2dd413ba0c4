/*
 * Holds a description of one machine, together with a list of PerformanceData entries, and turns
 * both into and out of XML. The machine fields cover the install id, processors, memory, disk,
 * screen, plug-in versions and application count. GetSerialization builds a PerformanceDataList
 * element in a string: it writes each machine field that differs from the constructor's default,
 * then lets each entry write itself under Children. LoadSerialization reads the same element names
 * back from a node. It sets only the fields whose element is present and appends one new entry for
 * each child of Children. A value equal to its default therefore round-trips by being left out on
 * write and restored by the constructor.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;


namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Because the class is a List&lt;PerformanceData&gt;, the entries are the list's own items.
	/// The fields below describe the machine they were gathered on and are serialized alongside
	/// them.
	/// </summary>
	public class PerformanceDataList : List<PerformanceData>
	{
		private Guid m_oInstallGuid;
		private string m_sMachineName;
		private string m_sMachineType;
		private string m_sProcessor1Type;
		private string m_sProcessor2Type;
		private double m_dProcessor1SpeedMHz;
		private double m_dProcessor2SpeedMHz;
		private string m_sOperatingSystem;
		private double m_dRamGB;
		private double m_dHardDriveSizeGB;
		private double m_dHardDriveFreeGB;
		/// <summary>
		/// Set to a new list in the constructor, so GetSerialization can read its Count without a
		/// null check unless a caller assigns null through InstalledPPApps.
		/// </summary>
		private InstalledParadigmAppList m_oIPAL;
		private int m_iScreenResWidth;
		private int m_iScreenResHeight;

		/// <summary>
		/// Accessor for the InstallGuid property.
		/// </summary>
		public Guid InstallGuid
		{
			get
			{
				return m_oInstallGuid;
			}
			set
			{
				m_oInstallGuid = value;
			}
		}

		/// <summary>
		/// Accessor for the MachineName property.
		/// </summary>
		public string MachineName
		{
			get
			{
				return m_sMachineName;
			}
			set
			{
				m_sMachineName = value;
			}
		}

		/// <summary>
		/// Accessor for the MachineType property.
		/// </summary>
		public string MachineType
		{
			get
			{
				return m_sMachineType;
			}
			set
			{
				m_sMachineType = value;
			}
		}

		/// <summary>
		/// Accessor for the Processor1Type property.
		/// </summary>
		public string Processor1Type
		{
			get
			{
				return m_sProcessor1Type;
			}
			set
			{
				m_sProcessor1Type = value;
			}
		}

		/// <summary>
		/// Accessor for the Processor2Type property.
		/// </summary>
		public string Processor2Type
		{
			get
			{
				return m_sProcessor2Type;
			}
			set
			{
				m_sProcessor2Type = value;
			}
		}

		/// <summary>
		/// Accessor for the Processor1SpeedMHz property.
		/// </summary>
		public double Processor1SpeedMHz
		{
			get
			{
				return m_dProcessor1SpeedMHz;
			}
			set
			{
				m_dProcessor1SpeedMHz = value;
			}
		}

		/// <summary>
		/// Accessor for the Processor2SpeedMHz property.
		/// </summary>
		public double Processor2SpeedMHz
		{
			get
			{
				return m_dProcessor2SpeedMHz;
			}
			set
			{
				m_dProcessor2SpeedMHz = value;
			}
		}

		/// <summary>
		/// Accessor for the OperatingSystem property.
		/// </summary>
		public string OperatingSystem
		{
			get
			{
				return m_sOperatingSystem;
			}
			set
			{
				m_sOperatingSystem = value;
			}
		}

		/// <summary>
		/// Accessor for the RamGB property.
		/// </summary>
		public double RamGB
		{
			get
			{
				return m_dRamGB;
			}
			set
			{
				m_dRamGB = value;
			}
		}

		/// <summary>
		/// Accessor for the HardDriveSizeGB property.
		/// </summary>
		public double HardDriveSizeGB
		{
			get
			{
				return m_dHardDriveSizeGB;
			}
			set
			{
				m_dHardDriveSizeGB = value;
			}
		}

		/// <summary>
		/// Accessor for the HardDriveFreeGB property.
		/// </summary>
		public double HardDriveFreeGB
		{
			get
			{
				return m_dHardDriveFreeGB;
			}
			set
			{
				m_dHardDriveFreeGB = value;
			}
		}

		/// <summary>
		/// Accessor for the InstalledPPApps property.
		/// </summary>
		public InstalledParadigmAppList InstalledPPApps
		{
			get
			{
				return m_oIPAL;
			}
			set
			{
				m_oIPAL = value;
			}
		}

		/// <summary>
		/// Accessor for the ScreenResWidth property.
		/// </summary>
		public int ScreenResWidth
		{
			get
			{
				return m_iScreenResWidth;
			}
			set
			{
				m_iScreenResWidth = value;
			}
		}

		/// <summary>
		/// Accessor for the ScreenResHeight property.
		/// </summary>
		public int ScreenResHeight
		{
			get
			{
				return m_iScreenResHeight;
			}
			set
			{
				m_iScreenResHeight = value;
			}
		}

		/// <summary>
		/// Accessor for the SilverLightVersion property.
		/// </summary>
		public string SilverLightVersion
		{
			get;
			set;
		} 

		/// <summary>
		/// Accessor for the Adobe Flash Version property.
		/// </summary>
		public string AdobeFlashVersion
		{
			get;
			set;
		} 

		/// <summary>
		/// Accessor for the Adobe Air Version property.
		/// </summary>
		public string AdobeAirVersion
		{
			get;
			set;
		}

		/// <summary>
		/// -1 marks "not set": the constructor starts here, GetSerialization leaves it out, and any
		/// value from 0 upward is written.
		/// </summary>
		public int RenderingTier
		{
			get;
			set;
		} 

		/// <summary>
		/// Accessor for the total number of installed applications on the machine.
		/// </summary>
		public long InstalledApplications
		{
			get;
			set;
		}
		/// <summary>
		/// Constructor
		/// </summary>
		public PerformanceDataList()
		{
			// Strings start empty and numbers start at zero because GetSerialization treats
			// exactly these values as absent; changing a default changes which values are left out
			// of the XML.
			InstallGuid = Guid.Empty;
			MachineName = string.Empty;
			MachineType = string.Empty;
			Processor1Type = string.Empty;
			Processor2Type = string.Empty;
			Processor1SpeedMHz = 0;
			Processor2SpeedMHz = 0;
			OperatingSystem = string.Empty;
			RamGB = 0;
			HardDriveSizeGB = 0;
			m_dHardDriveFreeGB = 0;
			InstalledPPApps = new InstalledParadigmAppList();
			m_iScreenResWidth = 0;
			m_iScreenResHeight = 0;
			SilverLightVersion = String.Empty;
			AdobeAirVersion = String.Empty;
			AdobeFlashVersion = String.Empty;
			// Starts at -1 rather than 0 so that tier 0 can still be written and told apart from
			// having no value.
			RenderingTier = -1;
			InstalledApplications = 0; 
		}

		/// <summary>
		/// Packs this configuration list into an XML string serialization.
		/// </summary>
		/// <returns>An XML string representation of this configuration list.</returns>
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

	        //Open the PerformanceDataList tag
	        writer.WriteStartElement("PerformanceDataList");

			// Each machine field is written only when it differs from its default, and a reader
			// then leaves the default in place. Empty strings, zero and negative numbers all come
			// back as the constructor's value. These strings are compared with != string.Empty, so
			// a null string passes the check.
			if (this.InstallGuid != Guid.Empty)
			{
				writer.WriteStartElement("InstallGuid");
				writer.WriteString(this.InstallGuid.ToString());
				writer.WriteEndElement();
			}

			if (this.MachineName != string.Empty)
			{
				writer.WriteStartElement("MachineName");
				writer.WriteString(this.MachineName);
				writer.WriteEndElement();
			}

			if (this.MachineType != string.Empty)
			{
				writer.WriteStartElement("MachineType");
				writer.WriteString(this.MachineType);
				writer.WriteEndElement();
			}

			if (this.Processor1Type != string.Empty)
			{
				writer.WriteStartElement("Processor1Type");
				writer.WriteString(this.Processor1Type);
				writer.WriteEndElement();
			}

			if (this.Processor2Type != string.Empty)
			{
				writer.WriteStartElement("Processor2Type");
				writer.WriteString(this.Processor2Type);
				writer.WriteEndElement();
			}

			if (this.Processor1SpeedMHz > 0)
			{
				writer.WriteStartElement("Processor1SpeedMHz");
				writer.WriteString(this.Processor1SpeedMHz.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			if (this.Processor2SpeedMHz > 0)
			{
				writer.WriteStartElement("Processor2SpeedMHz");
				writer.WriteString(this.Processor2SpeedMHz.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			if (this.OperatingSystem != string.Empty)
			{
				writer.WriteStartElement("OperatingSystem");
				writer.WriteString(this.OperatingSystem);
				writer.WriteEndElement();
			}

			if (this.RamGB > 0)
			{
				writer.WriteStartElement("RamGB");
				writer.WriteString(this.RamGB.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			if (this.HardDriveSizeGB > 0)
			{
				writer.WriteStartElement("HardDriveSizeGB");
				writer.WriteString(this.HardDriveSizeGB.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			if (this.HardDriveFreeGB > 0)
			{
				writer.WriteStartElement("HardDriveFreeGB");
				writer.WriteString(this.HardDriveFreeGB.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			// The wrapper element is opened here and the app list writes its own content inside
			// it. On load, the wrapper's InnerXml is handed back to the list.
			if (this.InstalledPPApps.Count > 0)
			{
				writer.WriteStartElement("InstalledPPApps");
				this.InstalledPPApps.GetSerialization(writer);
				writer.WriteEndElement();
			}

			if (this.ScreenResWidth > 0)
			{
				writer.WriteStartElement("ScreenResWidth");
				writer.WriteString(this.ScreenResWidth.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			if (this.ScreenResHeight > 0)
			{
				writer.WriteStartElement("ScreenResHeight");
				writer.WriteString(this.ScreenResHeight.ToString(CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}

			// These three use IsNullOrEmpty, so unlike the string fields above, a null version is
			// skipped as well as an empty one.
			if (!String.IsNullOrEmpty(this.SilverLightVersion))
			{
				writer.WriteStartElement("SilverLightVersion");
				writer.WriteString(this.SilverLightVersion);
				writer.WriteEndElement();
			}

			if (!String.IsNullOrEmpty(this.AdobeAirVersion))
			{
				writer.WriteStartElement("AdobeAirVersion");
				writer.WriteString(this.AdobeAirVersion);
				writer.WriteEndElement();
			}

			if (!String.IsNullOrEmpty(this.AdobeFlashVersion))
			{
				writer.WriteStartElement("AdobeFlashVersion");
				writer.WriteString(this.AdobeFlashVersion);
				writer.WriteEndElement();
			}

			// Example: tier 0 gives <RenderingTier>0</RenderingTier>, while tier -1 gives no
			// element. Written without a culture argument, like InstalledApplications below.
			if (this.RenderingTier > -1)
			{
				writer.WriteStartElement("RenderingTier");
				writer.WriteString(this.RenderingTier.ToString());
				writer.WriteEndElement();
			}

			// Written unconditionally, so even a count of 0 appears in the output.
			writer.WriteStartElement("InstalledApplications");
			writer.WriteString(this.InstalledApplications.ToString());
			writer.WriteEndElement();

            // Children appears only when the list has entries; each entry writes its own element
            // inside it.
            if (Count > 0)
            {
                writer.WriteStartElement("Children");
				foreach(PerformanceData p in this)
                {
					p.GetSerialization(writer);
                }
                writer.WriteEndElement();
            }

            writer.WriteEndElement();

            // Flush and Close push the writer's buffered output into sb; reading sb before this
            // could return incomplete XML.
            writer.Flush();
            writer.Close();
            
            return sb.ToString();
        }
        
		/// <summary>
		/// This message loads data into this item from an XmlNode object. This is the received
		/// message from Serialize.  Upon completion, all the properties of this object should be
		/// re-populated with whatever values Serialize originally put in the XML
		/// </summary>
		/// <param name="node">The XmlNode object to decode.</param>
		public void LoadSerialization(System.Xml.XmlNode node)
		{
			// node must be the PerformanceDataList element itself, because every lookup is a child
			// name relative to it; for a document loaded from GetSerialization's string, pass its
			// DocumentElement. Fields whose element is missing keep their current value, so
			// loading into an object already in use mixes old and new data.
			XmlNode xInstallGuid = node.SelectSingleNode("InstallGuid");
			if (xInstallGuid != null)
			{
				// new Guid throws a FormatException when the text is not a GUID, which stops the
				// load with the fields read before it already set.
				this.InstallGuid = new Guid(xInstallGuid.InnerText);
			}

			XmlNode xMachineName = node.SelectSingleNode("MachineName");
			if (xMachineName != null)
			{
				this.MachineName = xMachineName.InnerText;
			}

			XmlNode xMachineType = node.SelectSingleNode("MachineType");
			if (xMachineType != null)
			{
				this.MachineType = xMachineType.InnerText;
			}

			XmlNode xProcessor1Type = node.SelectSingleNode("Processor1Type");
			if (xProcessor1Type != null)
			{
				this.Processor1Type = xProcessor1Type.InnerText;
			}

			XmlNode xProcessor2Type = node.SelectSingleNode("Processor2Type");
			if (xProcessor2Type != null)
			{
				this.Processor2Type = xProcessor2Type.InnerText;
			}

			XmlNode xProcessor1SpeedMHz = node.SelectSingleNode("Processor1SpeedMHz");
			if (xProcessor1SpeedMHz != null)
			{
				// Parsed with the invariant culture to match how GetSerialization wrote it; text
				// that is not a number throws a FormatException.
				this.Processor1SpeedMHz = Convert.ToDouble(xProcessor1SpeedMHz.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xProcessor2SpeedMHz = node.SelectSingleNode("Processor2SpeedMHz");
			if (xProcessor2SpeedMHz != null)
			{
				this.Processor2SpeedMHz = Convert.ToDouble(xProcessor2SpeedMHz.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xOperatingSystem = node.SelectSingleNode("OperatingSystem");
			if (xOperatingSystem != null)
			{
				this.OperatingSystem = xOperatingSystem.InnerText;
			}

			XmlNode xRamGB = node.SelectSingleNode("RamGB");
			if (xRamGB != null)
			{
				this.RamGB = Convert.ToDouble(xRamGB.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xHardDriveSizeGB = node.SelectSingleNode("HardDriveSizeGB");
			if (xHardDriveSizeGB != null)
			{
				this.HardDriveSizeGB = Convert.ToDouble(xHardDriveSizeGB.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xHardDriveFreeGB = node.SelectSingleNode("HardDriveFreeGB");
			if (xHardDriveFreeGB != null)
			{
				this.HardDriveFreeGB = Convert.ToDouble(xHardDriveFreeGB.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xInstalledPPApps = node.SelectSingleNode("InstalledPPApps");
			if (xInstalledPPApps != null)
			{
				// Receives the markup inside the wrapper, not the wrapper node, matching how the
				// list wrote itself inside that element.
				this.InstalledPPApps.LoadSerialization(xInstalledPPApps.InnerXml);
			}

			XmlNode xScreenResWidth = node.SelectSingleNode("ScreenResWidth");
			if (xScreenResWidth != null)
			{
				this.ScreenResWidth = Convert.ToInt32(xScreenResWidth.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xScreenResHeight = node.SelectSingleNode("ScreenResHeight");
			if (xScreenResHeight != null)
			{
				this.ScreenResHeight = Convert.ToInt32(xScreenResHeight.InnerText, CultureInfo.InvariantCulture);
			}

			XmlNode xSilverLightVersion = node.SelectSingleNode("SilverLightVersion");
			if (xSilverLightVersion != null)
			{
				this.SilverLightVersion = xSilverLightVersion.InnerText;
			}

			XmlNode xAdobeAirVersion = node.SelectSingleNode("AdobeAirVersion");
			if (xAdobeAirVersion != null)
			{
				this.AdobeAirVersion = xAdobeAirVersion.InnerText;
			}

			XmlNode xAdobeFlashVersion = node.SelectSingleNode("AdobeFlashVersion");
			if (xAdobeFlashVersion != null)
			{
				this.AdobeFlashVersion = xAdobeFlashVersion.InnerText;
			}

			XmlNode xRenderingTier = node.SelectSingleNode("RenderingTier");
			if (xRenderingTier != null)
			{
				// int.Parse and long.Parse here use the current culture, matching the culture-free
				// ToString calls in GetSerialization.
				RenderingTier = int.Parse(xRenderingTier.InnerText);
			}

			XmlNode xInstalledApplications = node.SelectSingleNode("InstalledApplications");
			if (xInstalledApplications != null)
			{
				InstalledApplications = long.Parse(xInstalledApplications.InnerText);
			}

			// Entries are appended with Add rather than replacing existing ones, so loading twice
			// into the same object doubles the list.
			XmlNode xChildren = node.SelectSingleNode("Children");
			if (xChildren != null)
			{
				// Every child node becomes a new PerformanceData whatever its name, and each one
				// reads its own content from that node.
				foreach (XmlNode xChild in xChildren.ChildNodes)
                {
					PerformanceData p = new PerformanceData();
					p.LoadSerialization(xChild);
					this.Add(p);
                }
			}
		}
	}
}
