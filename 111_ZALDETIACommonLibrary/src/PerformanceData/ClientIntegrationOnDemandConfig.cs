/*
 * Persists a client name and an integration location as a small XML document encrypted with
 * BaseCampEncryption, reads it back, and checks whether the on-demand integration process is
 * running. GetSerialization and LoadSerialization form the XML round trip. WriteConfig and
 * LoadFromConfig wrap them with encryption and file access, so the file one writes is the file the
 * other expects. IsIntegrationRunning is static and does not touch instance state.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;
using System.Diagnostics;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public class ClientIntegrationOnDemandConfig
    {
        /// <summary>
        /// Bare file names, with no directory part.
        /// </summary>
        public const string CONFIG_FILE = "IntegrationOnDemand.config.enc";
        public const string INTEGRATION_EXE = "BaseCampIntegrationFrameworkOnDemand.exe";
        public const string STATUS_FILE = "BaseCampIntegrationStatus.log";

        #region Constructors

        /// <summary>
        /// Leaves both properties null; GetSerialization then writes them as empty elements, which
        /// load back as empty strings rather than null.
        /// </summary>
        public ClientIntegrationOnDemandConfig() { }

        public ClientIntegrationOnDemandConfig(string clientName, string baseCampIntegrationLocation)
        {
            this.ClientName = clientName;
            this.BaseCampIntegrationLocation = baseCampIntegrationLocation;
        }

        #endregion

        #region Properties

        public string ClientName { get; set; }

        public string BaseCampIntegrationLocation { get; set; }

        #endregion

        #region Serialization

        public string GetSerialization()
        {
            XmlWriterSettings oSettings = new XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            oSettings.ConformanceLevel = ConformanceLevel.Auto;
            StringBuilder sbSerialization = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(sbSerialization, oSettings);

            //Begin Element: ClientIntegrationOnDemandConfig
            oWriter.WriteStartElement(@"ClientIntegrationOnDemandConfig");

            //Begin Element: BaseCampIntegrationLocation
            oWriter.WriteStartElement(@"BaseCampIntegrationLocation");
            // A null value still produces the element, with no text inside, so both child elements
            // always appear in the output.
            oWriter.WriteString(this.BaseCampIntegrationLocation);
            oWriter.WriteEndElement();

            //Begin Element: ClientName
            oWriter.WriteStartElement(@"ClientName");
            oWriter.WriteString(this.ClientName);
            oWriter.WriteEndElement();

            //End Element: ClientIntegrationOnDemandConfig
            oWriter.WriteEndElement();

            // Flushing and closing before the builder is read makes sure every buffered element is
            // in the returned string.
            oWriter.Flush();
            oWriter.Close();
            return sbSerialization.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
            oDoc.LoadXml(serialization);
            this.LoadSerialization(oDoc.DocumentElement);
        }

        /// <summary>
        /// Scans only the direct children by name. Unknown elements are ignored, a missing element
        /// leaves that property unchanged, and if a name repeats, the last occurrence wins.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {

            foreach (System.Xml.XmlNode childNode in node.ChildNodes)
            {
                if (childNode.Name == "BaseCampIntegrationLocation")
                {
                    this.BaseCampIntegrationLocation = childNode.InnerText;
                }
                if (childNode.Name == "ClientName")
                {
                    this.ClientName = childNode.InnerText;
                }
            }
        }

        public void WriteConfig(string Path)
        {
            string sSerialization = this.GetSerialization();
            BaseCampEncryption oEncr = new BaseCampEncryption();
            byte[] bytes = oEncr.Encrypt(sSerialization);
            // FileMode.Create truncates an existing file, so an older, longer config leaves no
            // trailing bytes behind.
            BinaryWriter oWriter = new BinaryWriter(File.Open(Path, FileMode.Create));
            oWriter.Write(bytes);
            oWriter.Close();
            // Users may read the config the integration job trusts, not replace it.
            BaseCampSharedFunctions.SetFileSecurity(Path, System.Security.AccessControl.FileSystemRights.Read);
        }

        /// <summary>
        /// A missing file or a zero-length file leaves both properties as they are. Otherwise the
        /// whole file is read, decrypted, decoded as UTF-8 and parsed, and any failure in those
        /// steps propagates to the caller.
        /// </summary>
        public void LoadFromConfig(string Path)
        {
            //File may not be there
            if (System.IO.File.Exists(Path))
            {
                BinaryReader oReader = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                byte[] bytes = oReader.ReadBytes((int)oReader.BaseStream.Length);
                oReader.Close();

                if (bytes != null && bytes.Length > 0)
                {
                    BaseCampEncryption oEncr = new BaseCampEncryption();
                    byte[] decryptedBytes = oEncr.Decrypt(bytes);
                    Encoding oEncoding = new UTF8Encoding();
                    string sSerialization = oEncoding.GetString(decryptedBytes);
                    this.LoadSerialization(sSerialization);
                }
            }
        }
        #endregion

        /// <summary>
        /// Walks every process on the machine and returns true at the first one whose name matches
        /// exactly, using a case-sensitive comparison. Errors while listing or reading processes
        /// are rethrown wrapped in an Exception with the message "DiagnosticsError".
        /// </summary>
        public static bool IsIntegrationRunning()
        {
            try
            {
                //get all the process 
                Process[] theprocess = Process.GetProcesses();

                //check for running integration process with the required process name
                foreach (Process integrationProcess in theprocess)
                {
                    // ProcessName carries no ".exe" extension, so the name is compared without it.
                    if (integrationProcess.ProcessName == "BaseCampIntegrationFrameworkOnDemand")
                    {
                        return true;
                    }
                }
            } catch (Exception ex)
            {
                throw new Exception("DiagnosticsError", ex);
            }

            return false;
        }
    }
}
