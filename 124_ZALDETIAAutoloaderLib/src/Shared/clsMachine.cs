/*
 * Turns a list of machine records into one XML document and rebuilds such a list from that XML.
 * Each clsMachine holds identity, status and timing values for one machine plus a clsMachineInfo,
 * whose own serialization is spliced verbatim inside each machine element and read back from the
 * MachineInformation child. Both serialization methods work on the list passed in or returned, not
 * on the instance they are called on, so any clsMachine, even a freshly constructed one, can serve
 * as the entry point. The writer settings built here are shared with clsMachineInfo and
 * LogicalDisk so every fragment is formatted alike.
 */
using System;
using System.Globalization;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class clsMachine
    {
        #region Serialization Constants

        /// <summary>
        /// Written as the Version attribute of the MachineManagement root; LoadSerialization does
        /// not read it back.
        /// </summary>
        private const int SerializationVersion = 1;

        #endregion

        private System.Guid m_gMachineID;
        private string m_sMachineName;
        private clsMachineInfo m_oMachineInfo;
        private System.DateTime m_dtLastUpdated;
        private int m_nAutoloaderStatus;
        private float m_fEstDownloadTime;
        private System.DateTime m_dtLastAutoloaderRun;
        private System.DateTime m_dtAutoloaderLastStarted;
        private string m_sAutoloaderErrorDetail;
        private int m_iCacheRole;
        private string m_sUpgraderVersion;

        public static System.Guid WEB_CENTERPOINT_MACHINE_ID = new Guid("D7AE1799-FA54-47E5-A047-FB9356796F64");

        /// <summary>
        /// Every timestamp starts at the local time of construction and MachineInfo starts null.
        /// These defaults matter because LoadSerialization keeps them when optional elements are
        /// absent, and MachineInfo must be assigned before this machine is passed to
        /// GetSerialization.
        /// </summary>
        public clsMachine()
        {
            m_gMachineID = System.Guid.Empty;
            m_sMachineName = "";
            m_oMachineInfo = null;
            m_dtLastUpdated = DateTime.Now;
            m_nAutoloaderStatus = 0;
            m_fEstDownloadTime = 0;
            m_dtLastAutoloaderRun = DateTime.Now;
            m_dtAutoloaderLastStarted = DateTime.Now;
            m_sAutoloaderErrorDetail = string.Empty;
            m_iCacheRole = 0;
            m_sUpgraderVersion = string.Empty;
        }

        #region Property Methods

        public System.Guid MachineID
        {
            get { return m_gMachineID; }
            set { m_gMachineID = value; }
        }

        public string MachineName
        {
            get { return m_sMachineName; }
            set { m_sMachineName = value; }
        }

        public clsMachineInfo MachineInfo
        {
            get { return m_oMachineInfo; }
            set { m_oMachineInfo = value; }
        }

        public int AutoloaderStatus
        {
            get { return m_nAutoloaderStatus; }
            set { m_nAutoloaderStatus = value; }
        }

        public float EstDownloadTime
        {
            get { return m_fEstDownloadTime; }
            set { m_fEstDownloadTime = value; }
        }

        public System.DateTime LastAutoloaderRun
        {
            get { return m_dtLastAutoloaderRun; }
            set { m_dtLastAutoloaderRun = value; }
        }

        public System.DateTime LastUpdated
        {
            get { return m_dtLastUpdated; }
            set { m_dtLastUpdated = value; }
        }

        public System.DateTime AutoloaderLastStarted
        {
            get { return m_dtAutoloaderLastStarted; }
            set { m_dtAutoloaderLastStarted = value; }
        }

        public string AutoloaderErrorDetail
        {
            get { return m_sAutoloaderErrorDetail; }
            set { m_sAutoloaderErrorDetail = value; }
        }

        public int CacheRole
        {
            get { return m_iCacheRole; }
            set { m_iCacheRole = value; }
        }

        public string UpgraderVersion
        {
            get { return m_sUpgraderVersion; }
            set { m_sUpgraderVersion = value; }
        }

        #endregion

        #region XML Serialization

        /// <summary>
        /// Builds the MachineManagement document for alMachines: a machines element with one
        /// machine child per entry, in list order, where every scalar sits in a Value attribute. An
        /// empty list still yields the root and an empty machines element.
        /// </summary>
        public string GetSerialization(clsMachineList alMachines)
        {
            System.Text.StringBuilder sbResults = new System.Text.StringBuilder();
            XmlWriter machineWriter = XmlWriter.Create(sbResults, GetXmlWriterSettings());

            clsMachine oMachine;

            machineWriter.WriteStartElement("MachineManagement");
            machineWriter.WriteAttributeString("Version", SerializationVersion.ToString());
            IFormatProvider formatProvider = System.Globalization.CultureInfo.InvariantCulture;

            machineWriter.WriteStartElement("machines", null);

            for (int i = 0; i < alMachines.Count; i++)
            {
                oMachine = alMachines[i];

                // Write Machine Object to Serialization
                machineWriter.WriteStartElement("machine", null);
                {
                    machineWriter.WriteStartElement("machineID", null);
                    machineWriter.WriteAttributeString("Value", oMachine.MachineID.ToString());
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("machinename", null);
                    machineWriter.WriteAttributeString("Value", oMachine.MachineName);
                    machineWriter.WriteEndElement();

                    // A null MachineInfo throws here. The returned fragment has no XML
                    // declaration, so WriteRaw can place it directly inside the machine element,
                    // where LoadSerialization later finds it by the MachineInformation name.
                    string serializedData = oMachine.MachineInfo.GetSerialization();

                    machineWriter.WriteRaw(serializedData);

                    machineWriter.WriteStartElement("autoloaderstatus", null);
                    machineWriter.WriteAttributeString("Value", oMachine.AutoloaderStatus.ToString());
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("lastupdated", null);
                    machineWriter.WriteAttributeString("Value", oMachine.LastUpdated.ToString(formatProvider));
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("estdownloadtime", null);
                    // Dates and this value use the invariant culture, so 12.5 is written as 12.5
                    // even where the current culture would use a comma, and the text parses the
                    // same on any machine.
                    machineWriter.WriteAttributeString("Value", oMachine.EstDownloadTime.ToString(formatProvider));
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("lastautoloaderrun", null);
                    machineWriter.WriteAttributeString("Value", oMachine.LastAutoloaderRun.ToString(formatProvider));
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("autoloaderlaststarted", null);
                    machineWriter.WriteAttributeString("Value", oMachine.AutoloaderLastStarted.ToString(formatProvider));
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("autoloadererrordetail", null);
                    machineWriter.WriteAttributeString("Value", oMachine.AutoloaderErrorDetail);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("cacherole", null);
                    machineWriter.WriteAttributeString("Value", oMachine.CacheRole.ToString());
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("upgraderversion", null);
                    machineWriter.WriteAttributeString("Value", oMachine.UpgraderVersion);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteEndElement();    // machine
                }
            }
            machineWriter.WriteEndElement();    // machines

            machineWriter.WriteEndElement();    // MachineManagement

            // Flush and Close push buffered output into sbResults; reading the builder earlier
            // could return an incomplete document.
            machineWriter.Flush();
            machineWriter.Close();
            machineWriter = null;

            return sbResults.ToString();
        }

        /// <summary>
        /// Returns a new list and leaves this instance unchanged. machineID, machinename,
        /// MachineInformation, lastupdated, autoloaderstatus and lastautoloaderrun are required,
        /// and a missing one throws. A document without a machines element returns an empty list.
        /// </summary>
        public clsMachineList LoadSerialization(string serializedData)
        {
            clsMachineList alMachines = new clsMachineList();

            XmlDocument xdMachineManagement = new XmlDocument();
            xdMachineManagement.LoadXml(serializedData);
            XmlNode nodeRoot = xdMachineManagement.DocumentElement;
            XmlNode oNode = null;
            XmlNode oNode2 = null;
            XmlNode oNode3 = null;
            IFormatProvider formatProvider = System.Globalization.CultureInfo.InvariantCulture;

            // GetSerialization never writes a CultureInfo attribute, so its own output parses with
            // the invariant culture. A root carrying one, such as de-DE, switches date and
            // download-time parsing to that culture, so a stored 12,5 reads as 12.5.
            if (nodeRoot.Attributes.Count > 0)
            {
                oNode = nodeRoot.Attributes.GetNamedItem("CultureInfo");
                if (oNode != null)
                {
                    formatProvider = new System.Globalization.CultureInfo(oNode.Value, true);
                }
            }

            oNode = nodeRoot.SelectSingleNode("machines");
            if (oNode == null)  //no machines
            {
                return alMachines;
            }

            // Every child of machines is loaded as one machine, in document order.
            for (int i = 0; i < oNode.ChildNodes.Count; i++)
            {
                oNode2 = oNode.ChildNodes[i];
                clsMachine oMachine = new clsMachine();

                oNode3 = oNode2.SelectSingleNode("machineID");
                oMachine.MachineID = new Guid(GetAttrValue(oNode3, 0));

                oNode3 = oNode2.SelectSingleNode("machinename");
                oMachine.MachineName = GetAttrValue(oNode3, 0);

                oNode3 = oNode2.SelectSingleNode("MachineInformation");
                clsMachineInfo oMachineInfo = new clsMachineInfo();
                // Reads the nested fragment in place; a missing MachineInformation element passes
                // null and throws.
                oMachineInfo.LoadSerilization(oNode3);
                oMachine.MachineInfo = oMachineInfo;

                oNode3 = oNode2.SelectSingleNode("lastupdated");
                oMachine.LastUpdated = DateTime.Parse(GetAttrValue(oNode3, 0), formatProvider);

                oNode3 = oNode2.SelectSingleNode("autoloaderstatus");
                oMachine.AutoloaderStatus = int.Parse(GetAttrValue(oNode3, 0));

                oNode3 = oNode2.SelectSingleNode("estdownloadtime");
                // Any failure here, whether a missing element, a missing attribute or unparsable
                // text, sets the download time to 0 instead of aborting the load. Parsed values
                // are rounded to two places, so a stored 3.14159 becomes 3.14.
                try
                {
                    float fTime = float.Parse(GetAttrValue(oNode3, 0), formatProvider);
                    oMachine.EstDownloadTime = (float)Math.Round(fTime, 2);
                }
                catch
                {
                    oMachine.EstDownloadTime = 0;
                }

                oNode3 = oNode2.SelectSingleNode("lastautoloaderrun");
                oMachine.LastAutoloaderRun = DateTime.Parse(GetAttrValue(oNode3, 0), formatProvider);

                // The remaining four elements are optional; when one is missing, its property
                // keeps the constructor default: construction time, empty string, 0 or empty
                // string.
                oNode3 = oNode2.SelectSingleNode("autoloaderlaststarted");
                if (oNode3 != null) oMachine.AutoloaderLastStarted = DateTime.Parse(GetAttrValue(oNode3, 0), formatProvider);

                oNode3 = oNode2.SelectSingleNode("autoloadererrordetail");
                if (oNode3 != null) oMachine.AutoloaderErrorDetail = GetAttrValue(oNode3, 0);

                oNode3 = oNode2.SelectSingleNode("cacherole");
                if (oNode3 != null) oMachine.CacheRole = Int32.Parse(GetAttrValue(oNode3, 0));

                oNode3 = oNode2.SelectSingleNode("upgraderversion");
                if (oNode3 != null) oMachine.UpgraderVersion = GetAttrValue(oNode3, 0);

                alMachines.Add(oMachine);
            }

            return alMachines;
        }

        /// <summary>
        /// Returns the attribute at position Count. Every caller passes 0 because each element
        /// written here carries only its Value attribute. A null node or an element without
        /// attributes throws.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value.ToString();
        }

        /// <summary>
        /// Indented output without an XML declaration. Omitting the declaration lets fragments from
        /// clsMachineInfo and LogicalDisk be inserted with WriteRaw into a larger document, where a
        /// second declaration would make it malformed.
        /// </summary>
        internal static XmlWriterSettings GetXmlWriterSettings()
        {
            return new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
        }

        #endregion
    }
}
