// UserSecurityParser: missing from the first commit; written from its callers (106 asks a user's merged security
// document whether an action is allowed), with clsUser.ValidateSecurity's reading of an entry.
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
    }
}
