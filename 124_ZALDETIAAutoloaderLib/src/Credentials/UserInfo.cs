/*
 * Carries a user name and password. UserInfoServer holds them with a server ID on the sending
 * side, and UserInfo converts them to and from a small XML document. GetSerialization writes a
 * UserInfo root with UserName and Password children. LoadSerialization parses a string into an
 * XmlDocument, then copies those children into the properties.
 */
namespace ZALDETIA.AutoloaderLib.Credentials
{
    using System;
    using System.Text;
    using System.Xml;

    public class UserInfoServer
    {
        /// <summary>
        /// userName and password must be non-null, since Length is read on both. A value of exactly
        /// two double-quote characters becomes empty, while longer quoted text is kept.
        /// </summary>
        public UserInfoServer(string userName, string password, string serverID)
        {
            UserName = userName;
            Password = password;
            ServerID = serverID;

            if (UserName.Length == 2 && UserName.StartsWith("\"") && UserName.EndsWith("\""))
                UserName = string.Empty;

            if (Password.Length == 2 && Password.StartsWith("\"") && Password.EndsWith("\""))
                Password = string.Empty;
        }

        public string UserName { get; set; }
        public string Password { get; set; }
        public string ServerID { get; set; }

    }
    public class UserInfo
    {
        public UserInfo()
        { }
        public UserInfo(string serialization)
        {
            this.LoadSerialization(serialization);
        }

        #region Data Serialization Methods
        /// <summary>
        /// This is the root element name used for writing. Loading never checks it, so any root
        /// element is accepted.
        /// </summary>
        public const string SerializationName = "UserInfo";

        public string UserName { get; set; }
        public string Password { get; set; }
        #endregion

        #region Data Serialization Methods
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter oWriter = XmlWriter.Create(sb, settings);
            oWriter.WriteStartElement(SerializationName);

            oWriter.WriteStartElement("UserName");
            // XmlWriter escapes text, so markup characters survive a round trip. A null value
            // writes an empty element that loads back as an empty string.
            oWriter.WriteString(this.UserName);
            oWriter.WriteEndElement();
            oWriter.WriteStartElement("Password");
            oWriter.WriteString(this.Password);
            oWriter.WriteEndElement();

            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();
            return sb.ToString();
        }

        /// <summary>
        /// This method loads a string of data with a specific serialization structure into an instance of this object.
        /// <param name="xml">A serialized collection in a string format.</param>
        /// </summary>
        public void LoadSerialization(string xml)
        {
            // Null or empty input leaves the current values unchanged.
            if (string.IsNullOrEmpty(xml)) { return; }

            XmlDocument doc = new System.Xml.XmlDocument();
            // With no resolver, external references are not fetched during parsing.
            doc.XmlResolver = null;
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// This method deserializes an xml node structure into a UserInfo object.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            // Only direct child elements count, and their names are case-sensitive. A repeated
            // name keeps its last value, and unknown elements are skipped.
            foreach (System.Xml.XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "UserName":
                            this.UserName = node.InnerText;
                            break;

                        case "Password":
                            this.Password = node.InnerText;
                            break;

                        default:
                            continue;
                    }

                }
            }
        }
        #endregion
    }
}
