/*
 * Stores proxy settings (an on/off flag, credentials, domain, address and port) in an XML file
 * given by a relative path, so the file lives in the process's current working directory. The
 * constructor sets every field to an empty string or false. LoadSettings then overwrites only the
 * fields whose element it finds. SaveSettings always writes all six, so a save followed by a load
 * restores the same values.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Object that is used to load and save ProxySetting.xml
    /// </summary>
    public class clsProxySettings
    {
        public const string PROXY_SETTING_FILE = "ProxySetting.xml";
        private string m_sUsername;
        private string m_sPassword;
        private string m_sAddress;
        private string m_sDomain;
        private string m_sPort;
        private bool m_bUseProxy;

        /// <summary>
        /// Starting from empty strings means a missing file or element leaves empty values instead
        /// of null.
        /// </summary>
        public clsProxySettings()
        {
            m_sUsername = "";
            m_sPassword = "";
            m_sPort = "";
            m_sAddress = "";
            m_sDomain = "";
            m_bUseProxy = false;
        }

        public void LoadSettings()
        {
            FileInfo oFile = new FileInfo(PROXY_SETTING_FILE);
            // A missing file is not an error: the fields keep their current values, which are the
            // defaults on a fresh object.
            if (!oFile.Exists)
            {
                return;
            }

            XmlDocument xmlDoc;
            XmlNode xNode, xNode2;

            XmlTextReader oReader = new XmlTextReader(PROXY_SETTING_FILE);
            // With a null resolver the reader does not fetch external DTDs or entities that the
            // file refers to.
            oReader.XmlResolver = null;
            xmlDoc = new XmlDocument();
            xmlDoc.Load(oReader);
            xNode2 = xmlDoc.DocumentElement;
            // Lookups match only direct children of the root element, and the root's name is never
            // checked.
            xNode = xNode2.SelectSingleNode("UseProxySettings");
            if (xNode != null)
            {
                // Convert.ToBoolean accepts "True" or "False" in any case, matching what
                // SaveSettings writes; any other text throws a FormatException.
                m_bUseProxy = Convert.ToBoolean(xNode.InnerText);
            }

            xNode = xNode2.SelectSingleNode("Username");
            if (xNode != null)
            {
                m_sUsername = xNode.InnerText;
            }
            xNode = xNode2.SelectSingleNode("Password");
            if (xNode != null)
            {
                m_sPassword = xNode.InnerText;
            }
            xNode = xNode2.SelectSingleNode("Domain");
            if (xNode != null)
            {
                m_sDomain = xNode.InnerText;
            }
            xNode = xNode2.SelectSingleNode("Address");
            if (xNode != null)
            {
                m_sAddress = xNode.InnerText;
            }
            xNode = xNode2.SelectSingleNode("Port");
            if (xNode != null)
            {
                m_sPort = xNode.InnerText;
            }

            oReader.Close();
        }

        public void SaveSettings()
        {
            // Creating the writer overwrites any existing file, and UTF8Encoding(false) leaves out
            // the byte order mark.
            XmlTextWriter textWriter = new XmlTextWriter(PROXY_SETTING_FILE, new UTF8Encoding(false));
            textWriter.Formatting = Formatting.Indented;

            textWriter.WriteStartDocument();
            textWriter.WriteStartElement("ProxySettings");

            textWriter.WriteStartElement("UseProxySettings");
            // bool.ToString gives "True" or "False", which LoadSettings parses back.
            textWriter.WriteString(m_bUseProxy.ToString());
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("Username");
            textWriter.WriteString(m_sUsername);
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("Password");
            textWriter.WriteString(m_sPassword);
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("Domain");
            textWriter.WriteString(m_sDomain);
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("Address");
            textWriter.WriteString(m_sAddress);
            textWriter.WriteEndElement();
            textWriter.WriteStartElement("Port");
            textWriter.WriteString(m_sPort);
            textWriter.WriteEndElement();

            // This closes the ProxySettings root element, whose name LoadSettings does not look
            // at.
            textWriter.WriteEndElement();
            textWriter.WriteEndDocument();

            textWriter.Close();
        }

        #region Properties

        public bool UseProxy
        {
            get { return m_bUseProxy; }
            set { m_bUseProxy = value; }
        }

        public string Username
        {
            get { return m_sUsername; }
            set { m_sUsername = value; }
        }

        public string Password
        {
            get { return m_sPassword; }
            set { m_sPassword = value; }
        }

        public string Address
        {
            get { return m_sAddress; }
            set { m_sAddress = value; }
        }

        public string Domain
        {
            get { return m_sDomain; }
            set { m_sDomain = value; }
        }

        /// <summary>
        /// The port stays text: neither loading nor the setter checks it, so "8080" and "abc" are
        /// stored the same way.
        /// </summary>
        public string Port
        {
            get { return m_sPort; }
            set { m_sPort = value; }
        }
        #endregion
    }
}
