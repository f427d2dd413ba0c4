using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// This is the main performance data object for Parad.i.gm Configurator.  It is used by Logger
	/// to collect information about the Configurator session.
	/// </summary>
	public class ConfiguratorPerformanceData
	{
		/// <summary>
		/// Flag that determines whether Logger should be allowed to
		/// write log information into this object.
		/// </summary>
		public bool AllowWriteToFile
		{
			get;
			set;
		}

		/// <summary>
		/// Accessor for this object's TimedInfoList.
		/// </summary>
		public TimedInfoList TimedInfo
		{
			get;
			set;
		}

		/// <summary>
		/// Accessor for this object's OperationTotalsInfo object, which contains cumulative Logger
		/// totals for tracked message types.
		/// </summary>
		public OperationTotalsInfoList OperationTotalsInfo
		{
			get;
			set;
		}

		/// <summary>
		/// Accessor for the operation averages.
		/// </summary>
		public OperationAverageInfoList OperationAverages
		{
			get;
			set;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public ConfiguratorPerformanceData()
		{
			AllowWriteToFile = false;
			OperationTotalsInfo = new OperationTotalsInfoList();
			TimedInfo = new TimedInfoList();
            OperationAverages = new OperationAverageInfoList();
		}

		public void WriteFile(string Path)
		{
            if (AllowWriteToFile)
            {
                string s = GetSerialization();
                
				//Encrypted with the backup encryption scheme because a user
                //could conceivably lose their login information if they lost this file.
                BaseCampEncryption oEncrypt = new BaseCampEncryption();
                byte[] data = oEncrypt.Encrypt(s);

                //Create the new file.
                BinaryWriter bw = new BinaryWriter(File.Open(Path, FileMode.Create));
                bw.Write(data);
                bw.Close();
                BaseCampSharedFunctions.SetFileSecurity(Path);
            }
		}

		public void LoadFromFile(string Path)
		{
			if (File.Exists(Path))
			{
				//Load the entire ConfiguratorPerformanceData object from a file.
				BinaryReader br = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
				byte[] data = br.ReadBytes((int)br.BaseStream.Length);
				br.Close();

				//Encrypted with the backup encryption scheme because a user
                //could conceivably lose their login information if they lost this file.
                BaseCampEncryption oDecrypt = new BaseCampEncryption();
                byte[] outdata = oDecrypt.Decrypt(data);
				
                LoadSerialization(Encoding.UTF8.GetString(outdata));
                
			}
		}

		/// <summary>
		/// Gets the XML that represents this object.
		/// </summary>
		/// <returns>The XML representation of this object.</returns>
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
            writer.WriteStartElement("ConfiguratorPerformanceData");

            if (this.TimedInfo.Count > 0)
            {
                writer.WriteStartElement("TimedInfoList");
                this.TimedInfo.GetSerialization(writer);
                writer.WriteEndElement();
            }

            if (this.OperationTotalsInfo.Count > 0)
            {
                writer.WriteStartElement("OperationTotalsInfo");
                this.OperationTotalsInfo.GetSerialization(writer);
                writer.WriteEndElement();
            }

			if (OperationAverages.Count > 0)
			{
				writer.WriteStartElement("OperationAverages");
				OperationAverages.GetSerialization(writer);
				writer.WriteEndElement();
			}

			writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

		/// <summary>
		/// Serialize this object to the given XmlWriter.
		/// </summary>
		/// <param name="oWriter">The XmlWriter to use for serializing this object.</param>
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("ConfiguratorPerformanceData");

            if (this.TimedInfo.Count > 0)
            {
                oWriter.WriteStartElement("TimedInfoList");
                this.TimedInfo.GetSerialization(oWriter);
                oWriter.WriteEndElement();
            }

            if (this.OperationTotalsInfo.Count > 0)
            {
                oWriter.WriteStartElement("OperationTotalsInfo");
				this.OperationTotalsInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}

			if (OperationAverages.Count > 0)
			{
				oWriter.WriteStartElement("OperationAverages");
				OperationAverages.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}

			oWriter.WriteEndElement();
		}

		/// <summary>
		/// Load the XML serialization into this object.
		/// </summary>
		/// <param name="serialization">The XML serialization created by this object's
		/// GetSerialization method.</param>
        public void LoadSerialization(string serialization)
        {
	        XmlDocument xDoc = new XmlDocument();
	        xDoc.LoadXml(serialization);

            this.LoadSerialization(xDoc.DocumentElement);
        }

		/// <summary>
		/// Load this object's data from an XML serialization.
		/// </summary>
		/// <param name="node">The XmlNode containing this object's serialization.</param>

        public void LoadSerialization(XmlNode node)
		{
			XmlNode xTimedInfo = node.SelectSingleNode("TimedInfoList");
			if (xTimedInfo != null)
			{
                this.TimedInfo.LoadSerialization(xTimedInfo.InnerXml);
			}

			XmlNode xOperationTotalsInfo = node.SelectSingleNode("OperationTotalsInfo");
			if (xOperationTotalsInfo != null)
            {
                this.OperationTotalsInfo.LoadSerialization(xOperationTotalsInfo);
            }
			XmlNode xOps = node.SelectSingleNode("OperationAverages");
			if (xOps != null)
			{
				this.OperationAverages.LoadSerialization(xOps.InnerXml);
			}
		}
	}
}
