using System;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// This class represents the logic for the proxy settings class.
    /// </summary>
    public class clsProxySettings
    {
        //location path for proxy file
        public const string PROXY_SETTING_FILE = "ProxySetting.xml";
        //define private variables for the proxy object
        private string m_sUsername;
        private string m_sPassword;
        private string m_sAddress;
        private string m_sDomain;
        private string m_sPort;
        private bool m_bUseProxy;
        /// <summary>
        /// Default constructor to set defaults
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

        /// <summary>
        /// _implements method to read in the proxy settings file from the proxy settings file defaults to an xml file
        /// </summary>
        public void LoadSettings()
        {
            //check if the file does not exist.  Exit method.
            if (new System.IO.FileInfo(PROXY_SETTING_FILE).Exists == false)
            {
                return;
            }

            //if the settings file exists, then start the proxy settings file read logic
            XmlTextReader settingsReader = new XmlTextReader(PROXY_SETTING_FILE);
            settingsReader.DtdProcessing = DtdProcessing.Prohibit;
            XmlDocument doc = new XmlDocument();
            doc.Load(settingsReader);
            XmlElement xProxySetting = doc.DocumentElement;

            //retrieve the use proxy setting
            XmlNode subnode = xProxySetting.SelectSingleNode("UseProxySettings");
            if (subnode != null)
            {
                m_bUseProxy = Convert.ToBoolean(subnode.InnerText);
            }

            //retrieve the use user name
            subnode = xProxySetting.SelectSingleNode("Username");
            if (subnode != null)
            {
                m_sUsername = subnode.InnerText;
            }

            //retrieve the password or the secret key
            subnode = xProxySetting.SelectSingleNode("Password");
            if (subnode != null)
            {
                m_sPassword = subnode.InnerText;
            }

            //retrieve the domain
            subnode = xProxySetting.SelectSingleNode("Domain");
            if (subnode != null)
            {
                m_sDomain = subnode.InnerText;
            }

            //retrieve the proxy address
            subnode = xProxySetting.SelectSingleNode("Address");
            if (subnode != null)
            {
                m_sAddress = subnode.InnerText;
            }

            //retrieve the proxy port
            subnode = xProxySetting.SelectSingleNode("Port");
            if (subnode != null)
            {
                m_sPort = subnode.InnerText;
            }

            //close out the xml file
            settingsReader.Close();
        }

        /// <summary>
        /// _implements method to save the proxy file settings to an xml file
        /// </summary>
        public void SaveSettings()
        {
            //implement method to save the file

            XmlTextWriter settingsWriter = new XmlTextWriter(PROXY_SETTING_FILE, new UTF8Encoding(false));
            settingsWriter.Formatting = Formatting.Indented;

            //add start element
            settingsWriter.WriteStartDocument();
            settingsWriter.WriteStartElement("ProxySettings");

            //add the use proxy element
            settingsWriter.WriteStartElement("UseProxySettings");
            settingsWriter.WriteString(m_bUseProxy.ToString());
            settingsWriter.WriteEndElement();

            //add the username
            settingsWriter.WriteStartElement("Username");
            settingsWriter.WriteString(m_sUsername);
            settingsWriter.WriteEndElement();

            //add the password element
            settingsWriter.WriteStartElement("Password");
            settingsWriter.WriteString(m_sPassword);
            settingsWriter.WriteEndElement();

            //add the domain element
            settingsWriter.WriteStartElement("Domain");
            settingsWriter.WriteString(m_sDomain);
            settingsWriter.WriteEndElement();

            //add the address element
            settingsWriter.WriteStartElement("Address");
            settingsWriter.WriteString(m_sAddress);
            settingsWriter.WriteEndElement();

            //add the port element
            settingsWriter.WriteStartElement("Port");
            settingsWriter.WriteString(m_sPort);
            settingsWriter.WriteEndElement();

            //add the close settings element
            settingsWriter.WriteEndElement();

            //add the end element
            settingsWriter.WriteEndDocument();

            //close the writer once complete
            settingsWriter.Close();
        }

        /// <summary>
        /// _implements the use proxy setting
        /// </summary>
        public bool UseProxy
        {
            get { return m_bUseProxy; }
            set { m_bUseProxy = value; }
        }

        /// <summary>
        /// _implements the username
        /// </summary>
        public string Username
        {
            get { return m_sUsername; }
            set { m_sUsername = value; }
        }

        /// <summary>
        /// _implements the password or the saved settings
        /// </summary>
        public string Password
        {
            get { return m_sPassword; }
            set { m_sPassword = value; }
        }

        /// <summary>
        /// _implements the proxy address
        /// </summary>
        public string Address
        {
            get { return m_sAddress; }
            set { m_sAddress = value; }
        }

        /// <summary>
        /// _implements the domain
        /// </summary>
        public string Domain
        {
            get { return m_sDomain; }
            set { m_sDomain = value; }
        }

        /// <summary>
        /// _implements the port
        /// </summary>
        public string Port
        {
            get { return m_sPort; }
            set { m_sPort = value; }
        }
    }
}
