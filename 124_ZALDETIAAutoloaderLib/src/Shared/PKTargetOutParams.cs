/*
 * Holds two strings, BrandVersionsToRemove and Log, and moves them to and from XML rooted at
 * PKTargetOutParams with one child element each.
 */
using System.Xml.Linq;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class PKTargetOutParams
    {
        public string BrandVersionsToRemove { get; set; }
        public string Log { get; set; }

        /// <summary>
        /// Null or empty text is ignored; otherwise both elements are required. A null property is
        /// written as an empty element, so it reads back as an empty string rather than null.
        /// </summary>
        public void LoadSerialization(string text)
        {
            if (string.IsNullOrEmpty(text))
                return;

            XDocument doc = XDocument.Parse(text);
            this.BrandVersionsToRemove = doc.Element("PKTargetOutParams").Element("BrandVersionsToRemove").Value;
            this.Log = doc.Element("PKTargetOutParams").Element("Log").Value;
        }

        public string GetSerialization()
        {
            XDocument doc = new XDocument();

            doc.Add(
                new XElement("PKTargetOutParams", new XElement("BrandVersionsToRemove", this.BrandVersionsToRemove),
                    new XElement("Log", this.Log))
                );

            return doc.ToString();
        }
    }
}
