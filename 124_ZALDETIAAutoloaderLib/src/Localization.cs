using System;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// One culture of the Localizations table, as the server lists them; its caller copies each entry
    /// into the local database.
    /// </summary>
    public class Localization
    {
        public int LCID { get; set; }
        public string CultureName { get; set; }
        public string DisplayName { get; set; }
        public bool IsParent { get; set; }
        public int ParentID { get; set; }
    }

    /// <summary>The server's list: a Localization element per culture, a child element per field.</summary>
    public class LocalizationList : List<Localization>
    {
        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(xml);
            foreach (XmlElement node in doc.GetElementsByTagName("Localization"))
            {
                Add(new Localization
                {
                    LCID = Convert.ToInt32(node["LCID"]?.InnerText ?? "0"),
                    CultureName = node["CultureName"]?.InnerText,
                    DisplayName = node["DisplayName"]?.InnerText,
                    IsParent = Convert.ToBoolean(node["IsParent"]?.InnerText ?? "false"),
                    ParentID = Convert.ToInt32(node["ParentID"]?.InnerText ?? "0")
                });
            }
        }
    }
}
