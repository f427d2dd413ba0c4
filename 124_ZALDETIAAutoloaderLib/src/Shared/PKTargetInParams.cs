/*
 * Holds two integer settings and round-trips them through XML. The root element is named
 * PKTargetInParam, singular, unlike the class name, and both methods must use that same root name.
 */
using System;
using System.Xml.Linq;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class PKTargetInParams
    {
        public int NumberVersionsToKeep { get; set; }
        public int ConfiguratorType { get; set; }

        public string GetSerialization()
        {
            XDocument doc = new XDocument();

            doc.Add(
                new XElement("PKTargetInParam", new XElement("NumberVersionsToKeep", this.NumberVersionsToKeep),
                    new XElement("ConfiguratorType", this.ConfiguratorType))
                );

            return doc.ToString();
        }

        /// <summary>
        /// Null or empty text leaves both values unchanged. Otherwise both elements must be present
        /// with integer text, or the call throws.
        /// </summary>
        public void LoadSerialization(string text)
        {
            if (string.IsNullOrEmpty(text))
                return;

            XDocument doc = XDocument.Parse(text);
            this.NumberVersionsToKeep = Int32.Parse(doc.Element("PKTargetInParam").Element("NumberVersionsToKeep").Value);
            this.ConfiguratorType = Int32.Parse(doc.Element("PKTargetInParam").Element("ConfiguratorType").Value);     
        }  
    }
}
