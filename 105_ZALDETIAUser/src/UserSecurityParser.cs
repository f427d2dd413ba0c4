// UserSecurityParser, used by 106 to ask a user's merged security document whether an action is allowed, reading an
// entry as clsUser.ValidateSecurity does; ParseSecurityXML and CreateSecurityXML serve 057 and 161 (a user's or group's
// settings read and written back), reading them as 214's client form does.
using System.Text;
using System.Xml;

namespace ZALDETIA.User
{
    public static class UserSecurityParser
    {
        /// <summary>
        /// The action's entry under the document's root: a value attribute of "true", "1" or "3" allows it, any other
        /// value denies it; no document, entry or value gives defaultValue.
        /// </summary>
        public static bool ValidateSecurity(XmlDocument securityXML, string action, bool defaultValue)
        {
            XmlNode root = securityXML?.DocumentElement;
            if (root == null || string.IsNullOrEmpty(action))
                return defaultValue;
            XmlAttribute value = root.SelectSingleNode(action.ToLower())?.Attributes?["value"];
            if (value == null)
                return defaultValue;
            string v = value.Value.ToLower();
            return v == "true" || v == "1" || v == "3";
        }

        /// <summary>The same check on the document's text; no text gives false.</summary>
        public static bool ValidateSecurity(string securityXML, string action)
        {
            if (string.IsNullOrEmpty(securityXML))
                return false;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(securityXML);
            return ValidateSecurity(doc, action, false);
        }

        /// <summary>
        /// The settings of a security document: each element under the root whose first attribute is a number. For a
        /// user the configurator entries are kept on the list; no text gives an empty list.
        /// </summary>
        public static SecurityAttributeList ParseSecurityXML(string securityXML, bool isUser)
        {
            SecurityAttributeList list = new SecurityAttributeList();
            if (string.IsNullOrEmpty(securityXML))
                return list;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(securityXML);
            foreach (XmlNode child in doc.DocumentElement.ChildNodes)
            {
                int value;
                if (child.Name == "Configurators" || child.Name == "ConfiguratorNameValues")
                {
                    if (!isUser) continue;
                    if (child.Name == "Configurators") list.ConfiguratorXML = child.OuterXml;
                    else list.ConfiguratorNameValueXML = child.OuterXml;
                }
                else if (child.NodeType == XmlNodeType.Element && child.Attributes.Count > 0 && int.TryParse(child.Attributes[0].Value, out value))
                    list.Add(new SecurityAttribute(child.Name, value));
            }
            return list;
        }

        /// <summary>The document of the settings (a value attribute each), with the list's kept configurator entries.</summary>
        public static string CreateSecurityXML(SecurityAttributeList list)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement("ZALDETIASecurity");
                foreach (SecurityAttribute attribute in list)
                {
                    writer.WriteStartElement(attribute.Name);
                    writer.WriteAttributeString("value", attribute.Value.ToString());
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(list.ConfiguratorXML)) writer.WriteRaw(list.ConfiguratorXML);
                if (!string.IsNullOrEmpty(list.ConfiguratorNameValueXML)) writer.WriteRaw(list.ConfiguratorNameValueXML);
                writer.WriteEndElement();
            }
            return sb.ToString();
        }
    }
}
