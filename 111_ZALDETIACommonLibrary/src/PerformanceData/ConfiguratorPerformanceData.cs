/*
 * Keeps three configurator performance lists and a last-write time, serializes them to XML and
 * stores them encrypted on disk. WriteFile goes from GetSerialization to encryption to the file,
 * and LoadFromFile runs the reverse path into LoadSerialization, so both sides share one element
 * layout. Each list writes and reads its own inner content, while this class only adds wrapper
 * elements and skips empty lists. A LastWrite equal to DateTime.MinValue means unset and is left
 * out of the XML.
 */
using System;
using System.Text;

using System.Xml;
using System.IO;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public class ConfiguratorPerformanceData
	{

		public TimedInfoList TimedInfo { get; set; }
		public OperationTotalsInfoList OperationTotalsInfo { get; set; }
        public OperationAverageInfoList OperationAverages { get; set; }

		DateTime m_dtLastWrite;
		public DateTime LastWrite
		{
			get { return m_dtLastWrite; }
			set { m_dtLastWrite = value; }
		}


		/// <summary>
		/// True when any of the three lists has at least one entry; a set LastWrite alone does not
		/// count.
		/// </summary>
		public bool HasData
		{
			get
			{
				return (this.TimedInfo.Count > 0
					|| this.OperationTotalsInfo.Count > 0
                    || this.OperationAverages.Count > 0);
			}
		}

		/// <summary>
		/// All three lists start empty and non-null, which HasData and both serializers rely on,
		/// since they read Count with no null check.
		/// </summary>
		public ConfiguratorPerformanceData()
		{
            this.OperationTotalsInfo = new OperationTotalsInfoList();
            this.TimedInfo = new TimedInfoList();
            this.OperationAverages = new OperationAverageInfoList();
			this.LastWrite = DateTime.MinValue;
		}
		/// <summary>
		/// Each list is copied through its own Clone, so how deep the copy goes is decided by those
		/// lists. LastWrite is a value type and is copied directly.
		/// </summary>
		public ConfiguratorPerformanceData Clone()
		{
			ConfiguratorPerformanceData oData = new ConfiguratorPerformanceData();
			oData.OperationTotalsInfo = this.OperationTotalsInfo.Clone();
			oData.TimedInfo = this.TimedInfo.Clone();
            oData.OperationAverages = this.OperationAverages.Clone();
			oData.LastWrite = this.LastWrite;
			return oData;
		}

		public void  WriteFile(string Path)
		{
			string sSerialization = this.GetSerialization();
			BaseCampEncryption oEncr = new BaseCampEncryption();
			byte[] bytes = oEncr.Encrypt(sSerialization);
			BinaryWriter oWriter = new BinaryWriter(File.Open(Path, FileMode.Create));
			oWriter.Write(bytes);
			oWriter.Close();
			// Applied after the writer is closed, so the file is complete when its access rules
			// are set.
			BaseCampSharedFunctions.SetFileSecurity(Path);
		}
		/// <summary>
		/// Does nothing when the file is missing. Otherwise the whole file is decrypted, decoded as
		/// UTF-8 and loaded through LoadSerialization, and read, decrypt or parse errors propagate.
		/// </summary>
		public void LoadFromFile(string Path)
		{
			//File may not be there
			if (System.IO.File.Exists(Path))
			{
				BinaryReader oReader = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
				byte[] bytes = oReader.ReadBytes((int)oReader.BaseStream.Length);
				oReader.Close();
				BaseCampEncryption oEncr = new BaseCampEncryption();
				byte[] decryptedBytes = oEncr.Decrypt(bytes);
				Encoding oEncoding = new UTF8Encoding();
				string sSerialization = oEncoding.GetString(decryptedBytes);
				this.LoadSerialization(sSerialization);
			}
		}

		/// <summary>
		/// Builds indented XML in memory with no declaration. Lists with no entries produce no
		/// wrapper, so an object with no data and no LastWrite yields just an empty root element.
		/// </summary>
		public string GetSerialization()
		{
			XmlWriterSettings oSettings = new XmlWriterSettings();
			oSettings.Indent = true;
			oSettings.OmitXmlDeclaration = true;
			oSettings.ConformanceLevel = ConformanceLevel.Auto;
			StringBuilder sbSerialization = new StringBuilder();
			XmlWriter oWriter = XmlWriter.Create(sbSerialization, oSettings);

			//Begin Element: ConfiguratorPerformanceData
			oWriter.WriteStartElement(@"ConfiguratorPerformanceData");

			if (this.TimedInfo.Count > 0)
			{
				//Begin Element: TimedInfoList
				oWriter.WriteStartElement(@"TimedInfoList");
				this.TimedInfo.GetSerialization(oWriter);
				//End Element: TimedInfoList
				oWriter.WriteEndElement();
			}

			if (this.OperationTotalsInfo.Count > 0)
			{
				//Begin Element: OperationTotalsInfo
				oWriter.WriteStartElement(@"OperationTotalsInfo");
				this.OperationTotalsInfo.GetSerialization(oWriter);
				//End Element: OperationTotalsInfo
				oWriter.WriteEndElement();
			}

			if (this.OperationAverages.Count > 0)
			{
				//Begin Element: OperationAverages
				oWriter.WriteStartElement(@"OperationAverages");
				this.OperationAverages.GetSerialization(oWriter);
				//End Element: OperationAverages
				oWriter.WriteEndElement();
			}

			if (this.LastWrite != DateTime.MinValue)
			{
				//Begin Element: LastWrite
				oWriter.WriteStartElement(@"LastWrite");
				// The invariant general format is the same on every machine regardless of culture,
				// but it keeps whole seconds only, so a reloaded LastWrite loses any fraction of a
				// second.
				oWriter.WriteString(this.LastWrite.ToString(CultureInfo.InvariantCulture));
				//End Element: LastWrite
				oWriter.WriteEndElement();
			}

			//End Element: ConfiguratorPerformanceData
			oWriter.WriteEndElement();

			oWriter.Flush();
			oWriter.Close();
			return sbSerialization.ToString();
		}
		/// <summary>
		/// Writes the same layout into a caller's writer so this object can sit inside a larger
		/// document. It neither flushes nor closes the writer, which stays the caller's to finish.
		/// </summary>
		public void GetSerialization(XmlWriter oWriter)
		{
			//Begin Element: ConfiguratorPerformanceData
			oWriter.WriteStartElement(@"ConfiguratorPerformanceData");

			if (this.TimedInfo.Count > 0)
			{
				//Begin Element: TimedInfoList
				oWriter.WriteStartElement(@"TimedInfoList");
				this.TimedInfo.GetSerialization(oWriter);
				//End Element: TimedInfoList
				oWriter.WriteEndElement();
			}

			if (this.OperationTotalsInfo.Count > 0)
			{
				//Begin Element: OperationTotalsInfo
				oWriter.WriteStartElement(@"OperationTotalsInfo");
				this.OperationTotalsInfo.GetSerialization(oWriter);
				//End Element: OperationTotalsInfo
				oWriter.WriteEndElement();
			}

			if (this.OperationAverages.Count > 0)
			{
				//Begin Element: OperationAverages
				oWriter.WriteStartElement(@"OperationAverages");
				this.OperationAverages.GetSerialization(oWriter);
				//End Element: OperationAverages
				oWriter.WriteEndElement();
			}

			if (this.LastWrite != DateTime.MinValue)
			{
				//Begin Element: LastWrite
				oWriter.WriteStartElement(@"LastWrite");
				oWriter.WriteString(this.LastWrite.ToString(CultureInfo.InvariantCulture));
				//End Element: LastWrite
				oWriter.WriteEndElement();
			}

			//End Element: ConfiguratorPerformanceData
			oWriter.WriteEndElement();
		}
		public void LoadSerialization(string serialization)
		{
			System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
			oDoc.LoadXml(serialization);
			this.LoadSerialization(oDoc.DocumentElement);
		}
		/// <summary>
		/// Looks up each section among the direct children only. A missing section leaves that list
		/// or LastWrite as it is, and list content is loaded into the instance already held rather
		/// than a new one.
		/// </summary>
		public void LoadSerialization(System.Xml.XmlNode node)
		{
			System.Xml.XmlNode oNode;

			oNode = node.SelectSingleNode("TimedInfoList");
			if (oNode != null)
			{
				// InnerXml drops the wrapper written by GetSerialization, so the list parses only
				// what its own serializer wrote.
				this.TimedInfo.LoadSerialization(oNode.InnerXml);
			}
			oNode = node.SelectSingleNode("OperationTotalsInfo");
			if (oNode != null)
			{
				this.OperationTotalsInfo.LoadSerialization(oNode.InnerXml);
			}
            oNode = node.SelectSingleNode("OperationAverages");
            if (oNode != null)
            {
                this.OperationAverages.LoadSerialization(oNode.InnerXml);
            }
			oNode = node.SelectSingleNode("LastWrite");
			if (oNode != null)
			{
                this.LastWrite = System.Convert.ToDateTime(oNode.InnerText, CultureInfo.InvariantCulture);
			}
		}
	}
}
