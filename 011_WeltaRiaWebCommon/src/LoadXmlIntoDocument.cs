/*
 * Parses an XML string into a new XmlDocument whose null XmlResolver stops external references
 * from being fetched.
 */
using System;
using System.Xml;

namespace WeltaRia.WebCommon
{
    public static class LoadXmlIntoDocument
    {
        public static XmlDocument Load(String xml)
        {
            XmlDocument xmlDocument = new XmlDocument() { XmlResolver = null };
            xmlDocument.LoadXml(xml);
            return xmlDocument;
        }
    }
}
