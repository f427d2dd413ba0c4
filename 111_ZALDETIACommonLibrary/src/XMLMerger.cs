// XMLMerger, used by 106 and 121 to lay a user's or client's security XML over the group's or parent client's: the
// second document's entries win, the first's others stay.
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class XMLMerger
    {
        private readonly string m_sBaseXML;
        private readonly string m_sOverXML;

        public XMLMerger(string baseXML, string overXML)
        {
            m_sBaseXML = baseXML;
            m_sOverXML = overXML;
        }

        /// <summary>
        /// The first document with the elements and attributes of the second laid over it, matched by element name.
        /// Either document empty gives the other one.
        /// </summary>
        public string MergeXML()
        {
            if (string.IsNullOrWhiteSpace(m_sOverXML))
                return m_sBaseXML ?? string.Empty;
            if (string.IsNullOrWhiteSpace(m_sBaseXML))
                return m_sOverXML;

            XmlDocument baseDoc = new XmlDocument();
            baseDoc.LoadXml(m_sBaseXML);
            XmlDocument overDoc = new XmlDocument();
            overDoc.LoadXml(m_sOverXML);
            Merge(baseDoc, baseDoc.DocumentElement, overDoc.DocumentElement);
            return baseDoc.OuterXml;
        }

        private static void Merge(XmlDocument doc, XmlElement target, XmlElement source)
        {
            foreach (XmlAttribute attribute in source.Attributes)
                target.SetAttribute(attribute.Name, attribute.Value);
            foreach (XmlNode node in source.ChildNodes)
            {
                if (!(node is XmlElement child))
                    continue;
                if (target[child.Name] is XmlElement existing)
                    Merge(doc, existing, child);
                else
                    target.AppendChild(doc.ImportNode(child, true));
            }
        }
    }
}
