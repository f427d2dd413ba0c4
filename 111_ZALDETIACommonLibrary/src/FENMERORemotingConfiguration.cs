/*
 * Holds the settings of one remote server, read from the child elements of a single XML node. The
 * private constructor creates the two logging-type lists and applies the defaults, and both public
 * constructors chain to it, so any value absent from the XML keeps its default. Properties are
 * read-only from outside except DefaultServer, whose setter is internal. ToString shows the
 * ServerID and names the two reserved values.
 */
using System.Xml;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class FENMERORemotingConfiguration
    {
        /// <summary>
        /// Reserved IDs that FENMERORemotingConfigurationList rejects for a real server and that
        /// GetActiveConfig treats as requests rather than server IDs.
        /// </summary>
        public const int NO_SERVER = -1;
        public const int DEFAULT_SERVER = 0;

        int m_iServerID;
        string m_sIPAddress;
        int m_iPortNumber;
        string m_sServerName;
        bool m_bDefaultServer;
        bool m_bEnabled;
        CompressionTypes m_eCompressionType;
        EncryptionStatuses m_eEncryptionStatus;
        bool m_bLogAllFunctions;
        bool m_bLoggingEnabled;
        bool m_bLogFunctionData;
        List<int> m_alExcludedFunctionLoggingTypes;
        List<int> m_alIncludedFunctionLoggingTypes;

        private FENMERORemotingConfiguration()
        {
            this.m_alExcludedFunctionLoggingTypes = new List<int>();
            this.m_alIncludedFunctionLoggingTypes = new List<int>();
            this.SetDefaults();
        }

        /// <summary>
        /// A null node leaves every setting at its default.
        /// </summary>
        public FENMERORemotingConfiguration(XmlNode node)
            : this()
        {
            if (node != null)
            {
                this.LoadXML(node);
            }
        }

        /// <summary>
        /// Only the ID is set; every other setting stays at its default.
        /// </summary>
        public FENMERORemotingConfiguration(int serverID)
            : this()
        {
            this.m_iServerID = serverID;
        }

        /// <summary>
        /// Example: ServerID 0 gives "Default Server", -1 gives "Disabled", and 3 gives "3".
        /// </summary>
        public override string ToString()
        {
            switch (this.m_iServerID)
            {
                case DEFAULT_SERVER:
                    return "Default Server";
                case NO_SERVER:
                    return "Disabled";
                default:
                    return this.m_iServerID.ToString();
            }
        }

        public int ServerID
        {
            get { return this.m_iServerID; }
        }
        public string IPAddress
        {
            get { return this.m_sIPAddress; }
        }
        public int PortNumber
        {
            get { return this.m_iPortNumber; }
        }
        public string ServerName
        {
            get { return this.m_sServerName; }
        }
        public bool DefaultServer
        {
            get { return this.m_bDefaultServer; }
            // Settable inside the library so that FENMERORemotingConfigurationList can mark a lone
            // server as the default.
            internal set { this.m_bDefaultServer = value; }
        }
        public bool Enabled
        {
            get { return this.m_bEnabled; }
        }
        public CompressionTypes CompressionType
        {
            get { return this.m_eCompressionType; }
        }
        public int CompressionRatio
        {
            get;
            private set;
        }
        public EncryptionStatuses EncryptionStatus
        {
            get { return this.m_eEncryptionStatus; }
        }
        public bool LogAllFunctions
        {
            get { return this.m_bLogAllFunctions; }
        }
        public bool LoggingEnabled
        {
            get { return this.m_bLoggingEnabled; }
        }
        public bool LogFunctionData
        {
            get { return this.m_bLogFunctionData; }
        }
        public IReadOnlyList<int> ExcludedFunctionLoggingTypes
        {
            get { return this.m_alExcludedFunctionLoggingTypes; }
        }
        public IReadOnlyList<int> IncludedFunctionLoggingTypes
        {
            get { return this.m_alIncludedFunctionLoggingTypes; }
        }

        /// <summary>
        /// Sets ServerID 1, enabled, compression on with a ratio of 80, encryption enabled, all
        /// logging off, and a single included logging type of 0. It must run after the lists are
        /// created, because it adds to the included list.
        /// </summary>
        private void SetDefaults()
        {
            //Set default values
            this.m_iServerID = 1;
            this.m_sServerName = "A";
            this.m_bDefaultServer = false;
            this.m_bEnabled = true;
            this.m_eCompressionType = CompressionTypes.Compress;
            this.m_eEncryptionStatus = EncryptionStatuses.Enabled;
            this.m_bLogAllFunctions = false;
            this.m_bLoggingEnabled = false;
            this.m_bLogFunctionData = false;
            this.CompressionRatio = 80;
            m_alIncludedFunctionLoggingTypes.Add(0);
        }
        private void LoadXML(XmlNode node)
        {
            // Each setting is looked up as a direct child element by name, and a missing element
            // leaves the current value alone.
            XmlNode xmlNode = node.SelectSingleNode("ServerID");
            if (xmlNode != null)
            {
                // int.TryParse sets the field to 0 when the text is not a number. A bad ServerID
                // therefore becomes DEFAULT_SERVER rather than keeping the default of 1.
                int.TryParse(xmlNode.InnerText, out this.m_iServerID);
            }

            xmlNode = node.SelectSingleNode("IPAddress");
            if (xmlNode != null)
            {
                this.m_sIPAddress = xmlNode.InnerText;
            }

            xmlNode = node.SelectSingleNode("PortNumber");
            if (xmlNode != null)
            {
                int.TryParse(xmlNode.InnerText, out this.m_iPortNumber);
            }

            xmlNode = node.SelectSingleNode("ServerName");
            if (xmlNode != null)
            {
                this.m_sServerName = xmlNode.InnerText;
            }

            xmlNode = node.SelectSingleNode("DefaultServer");
            if (xmlNode != null)
            {
                // bool.TryParse accepts only "true" or "false" in any letter case. Any other text,
                // such as "1", sets the field to false.
                bool.TryParse(xmlNode.InnerText, out this.m_bDefaultServer);
            }

            xmlNode = node.SelectSingleNode("Enabled");
            if (xmlNode != null)
            {
                // The same rule applies here, so an unreadable Enabled value turns the server off
                // rather than leaving it on.
                bool.TryParse(xmlNode.InnerText, out this.m_bEnabled);
            }


            xmlNode = node.SelectSingleNode("CompressionType");
            if (xmlNode != null)
            {
                int iValue = 0;
                // Unlike the int and bool fields above, the enum and ratio values are assigned
                // only on a successful parse, so bad text keeps the default.
                if (int.TryParse(xmlNode.InnerText, out iValue))
                {
                    this.m_eCompressionType = (CompressionTypes)iValue;
                }
            }

            xmlNode = node.SelectSingleNode("CompressionRatio");
            if (xmlNode != null)
            {
                int iValue = 0;
                if (int.TryParse(xmlNode.InnerText, out iValue))
                {
                    this.CompressionRatio = iValue;
                }
            }

            xmlNode = node.SelectSingleNode("EncryptionStatus");
            if (xmlNode != null)
            {
                int iValue = 0;
                if (int.TryParse(xmlNode.InnerText, out iValue))
                {
                    this.m_eEncryptionStatus = (EncryptionStatuses)iValue;
                }
            }

            xmlNode = node.SelectSingleNode("LogAllFunctions");
            if (xmlNode != null)
            {
                bool.TryParse(xmlNode.InnerText, out this.m_bLogAllFunctions);
            }

            xmlNode = node.SelectSingleNode("LoggingEnabled");
            if (xmlNode != null)
            {
                bool.TryParse(xmlNode.InnerText, out this.m_bLoggingEnabled);
            }

            xmlNode = node.SelectSingleNode("LogFunctionData");
            if (xmlNode != null)
            {
                bool.TryParse(xmlNode.InnerText, out this.m_bLogFunctionData);
            }
            xmlNode = node.SelectSingleNode("ExcludedFunctionLoggingTypes");
            if (xmlNode != null)
            {
                // The list is cleared, then each child's text is parsed with int.Parse, which
                // throws on non-numeric text and aborts the constructor.
                this.m_alExcludedFunctionLoggingTypes.Clear();
                foreach (XmlNode typeNode in xmlNode.ChildNodes)
                {
                    m_alExcludedFunctionLoggingTypes.Add(int.Parse(typeNode.InnerText));
                }
            }
            xmlNode = node.SelectSingleNode("IncludedFunctionLoggingTypes");
            if (xmlNode != null)
            {
                // Clearing drops the default included type 0, so an empty
                // IncludedFunctionLoggingTypes element leaves the list empty.
                m_alIncludedFunctionLoggingTypes.Clear();
                foreach (XmlNode typeNode in xmlNode.ChildNodes)
                {
                    m_alIncludedFunctionLoggingTypes.Add(int.Parse(typeNode.InnerText));
                }
            }
        }
    }
}
