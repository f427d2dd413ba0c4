using System.Xml;

namespace WeltaRia.Data
{
    /// <summary>
    /// Reads a user's security XML as the window classes do: an action is allowed when a direct
    /// child of the root element carries the action's name and a value attribute of "true" or "1".
    /// </summary>
    internal static class UserSecurityParser
    {
        internal static bool ValidateSecurity(string securityXML, string action)
        {
            if (string.IsNullOrEmpty(securityXML))
                return false;
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(securityXML);
            for (XmlNode el = doc.DocumentElement?.FirstChild; el != null; el = el.NextSibling)
            {
                if (el.Name.Equals(action) && el.Attributes != null)
                {
                    XmlAttribute value = el.Attributes["value"];
                    if (value != null && (value.Value.Equals("true") || value.Value.Equals("1")))
                        return true;
                }
            }
            return false;
        }
    }
}
