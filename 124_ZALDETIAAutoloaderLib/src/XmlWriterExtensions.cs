/*
 * Adds an XmlWriter extension method that writes no element for a null value but still writes one
 * for an empty string.
 */
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public static class XmlWriterExtensions
    {
        public static void WriteElementStringIfNotNull(this XmlWriter writer, string elementName, string elementValue)
        {
            if (elementValue != null)
            {
                writer.WriteElementString(elementName, elementValue);
            }
        }
    }
}
