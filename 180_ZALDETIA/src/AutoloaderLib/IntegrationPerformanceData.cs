/*
 * Counts successes and failures, plus separate on-demand counts, for one named integration. It
 * saves them as XML, either as text or as an encrypted file. Each value is written only when it
 * differs from its constructor default. On load only the elements present are applied, and
 * elements are found by name, so their order does not matter. WriteFile and LoadFromFile wrap the
 * string form with encryption in the same way as the autoloader performance list.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public class IntegrationPerformanceData
    {
        private string m_sIntegrationName;
        private Int32 m_iSuccesses;
        private Int32 m_iFailures;

        public string IntegrationName
        {
            get { return this.m_sIntegrationName; }
            set { this.m_sIntegrationName = value; }
        }

        public Int32 Successes
        {
            get { return this.m_iSuccesses; }
            set { this.m_iSuccesses = value; }
        }

        public Int32 Failures
        {
            get { return this.m_iFailures; }
            set { this.m_iFailures = value; }
        }

        public Int32 SuccessesForOnDemand { get; set; }

        public Int32 FailuresForOnDemand { get; set; }

        /// <summary>
        /// Defaults are an empty name and zero counts. These match the omission checks in
        /// GetSerialization, so a fresh instance serializes to an empty IntegrationPerformanceData
        /// element.
        /// </summary>
        public IntegrationPerformanceData()
        {
            this.IntegrationName = string.Empty;
            this.Successes = 0;
            this.Failures = 0;
            this.SuccessesForOnDemand = 0;
            this.FailuresForOnDemand = 0;
      }

        public IntegrationPerformanceData Clone()
        {
            IntegrationPerformanceData oData = new IntegrationPerformanceData()
            {
              IntegrationName = this.IntegrationName,
              Successes = this.Successes,
              Failures = this.Failures,
              SuccessesForOnDemand = this.SuccessesForOnDemand,
              FailuresForOnDemand = this.FailuresForOnDemand
            };
            return oData;
        }

        /// <summary>
        /// Serializes this one record, encrypts it, and overwrites the file at Path with the
        /// encrypted bytes. It then sets the file's security so the later import stage can read it.
        /// </summary>
        public void WriteFile(string Path)
        {
            string sSerialization = this.GetSerialization();
            BaseCampEncryption oBaseCampEncryption = new BaseCampEncryption();
            byte[] encrypted = oBaseCampEncryption.Encrypt(sSerialization);
            BinaryWriter bwWriter = new BinaryWriter(File.Open(Path, FileMode.Create));
            bwWriter.Write(encrypted);
            bwWriter.Close();

            // Make sure the file is viewable from within the LOB (so SQL import stage can see it)
            BaseCampSharedFunctions.SetFileSecurity(Path);
        }
        /// <summary>
        /// A missing file is ignored and leaves every property untouched. Otherwise the whole file
        /// is decrypted, decoded as UTF-8 and applied through LoadSerialization. That only assigns
        /// the elements present, so properties absent from the file keep their current values.
        /// </summary>
        public void LoadFromFile(string Path)
        {
            if (File.Exists(Path))
            {
                BinaryReader brReader = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                byte[] encrypted = brReader.ReadBytes((int)brReader.BaseStream.Length);
                brReader.Close();
                BaseCampEncryption oBaseCampEncryption = new BaseCampEncryption();
                byte[] roundTrip = oBaseCampEncryption.Decrypt(encrypted);
                this.LoadSerialization(Encoding.UTF8.GetString(roundTrip));
            }
        }

        /// <summary>
        /// Builds indented XML without a declaration by delegating to the writer overload. Flush
        /// and Close run before the StringBuilder is read so that no buffered output is lost.
        /// </summary>
        public string GetSerialization()
        {
            System.Xml.XmlWriterSettings oSettings = new XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            oSettings.ConformanceLevel = ConformanceLevel.Auto;
            StringBuilder sbXML = new StringBuilder();
            System.Xml.XmlWriter oTemplateWriter = System.Xml.XmlWriter.Create(sbXML, oSettings);

            this.GetSerialization(oTemplateWriter);

            oTemplateWriter.Flush();
            oTemplateWriter.Close();

            return sbXML.ToString();
        }
        /// <summary>
        /// Writes one IntegrationPerformanceData element into the caller's open writer, and does
        /// not flush or close it.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("IntegrationPerformanceData");

            // Compared against string.Empty, the constructor default, so an empty name writes
            // nothing and reloads as empty.
            if (this.IntegrationName != string.Empty)
            {
                oWriter.WriteStartElement("IntegrationName");
                oWriter.WriteString(this.IntegrationName);
                oWriter.WriteEndElement();
            }
            // The counts use != 0 rather than > 0, so negative counts are still written. For
            // example, Successes = -2 produces <Successes>-2</Successes>.
            if (this.Successes != 0)
            {
                oWriter.WriteStartElement("Successes");
                oWriter.WriteString(this.Successes.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.Failures != 0)
            {
                oWriter.WriteStartElement("Failures");
                oWriter.WriteString(this.Failures.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // The on-demand failures are written before the on-demand successes. The reader looks
            // each one up by name, so this order has no effect on loading.
            if (this.FailuresForOnDemand != 0)
            {
                oWriter.WriteStartElement("FailuresForOnDemand");
                oWriter.WriteString(this.FailuresForOnDemand.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.SuccessesForOnDemand != 0)
            {
                oWriter.WriteStartElement("SuccessesForOnDemand");
                oWriter.WriteString(this.SuccessesForOnDemand.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
        }
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Each lookup is a direct child element of node. A count that is not an integer, or is
        /// outside the Int32 range, throws, leaving the earlier properties already set.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            XmlNode oNode;

            oNode = node.SelectSingleNode("IntegrationName");
            if (oNode != null)
            {
                // InnerText is taken as-is, so an empty element gives an empty name.
                this.IntegrationName = oNode.InnerText;
            }
            oNode = node.SelectSingleNode("Successes");
            if (oNode != null)
            {
                this.Successes = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("Failures");
            if (oNode != null)
            {
                this.Failures = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("FailuresForOnDemand");
            if (oNode != null)
            {
                this.FailuresForOnDemand = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("SuccessesForOnDemand");
            if (oNode != null)
            {
                this.SuccessesForOnDemand = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }

        }
    }
}
