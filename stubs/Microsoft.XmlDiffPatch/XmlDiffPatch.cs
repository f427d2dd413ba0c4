// Stand-in for the outside XML diff library Microsoft.XmlDiffPatch (not on NuGet), written from its caller (269's
// FormXmlDiffViewer): only the members it calls. Compare puts both documents in a normal form (comments dropped and
// children sorted where the options say so) and writes a small diffgram holding both forms; XmlDiffView renders it as
// HTML table rows, line by line, marking the lines that differ.
using System;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.XmlDiffPatch
{
    [Flags]
    public enum XmlDiffOptions { None = 0, IgnoreChildOrder = 1, IgnoreComments = 2 }

    public enum XmlDiffAlgorithm { Auto, Fast, Precise }

    public class XmlDiff
    {
        private readonly XmlDiffOptions m_eOptions;

        public XmlDiff(XmlDiffOptions options) { m_eOptions = options; }

        public XmlDiffAlgorithm Algorithm { get; set; }

        /// <summary>True when both files hold the same XML; writes the diffgram either way.</summary>
        public bool Compare(string sourceFile, string changedFile, bool bFragments, XmlWriter diffgramWriter)
        {
            string source = Normalize(XDocument.Load(sourceFile).Root);
            string changed = Normalize(XDocument.Load(changedFile).Root);
            diffgramWriter.WriteStartElement("xmldiff");
            diffgramWriter.WriteElementString("source", source);
            diffgramWriter.WriteElementString("changed", changed);
            diffgramWriter.WriteEndElement();
            return source == changed;
        }

        private string Normalize(XElement element)
        {
            XElement copy = new XElement(element.Name, element.Attributes().OrderBy(a => a.Name.ToString()));
            foreach (XNode node in element.Nodes())
            {
                if (node is XComment && (m_eOptions & XmlDiffOptions.IgnoreComments) != 0)
                    continue;
                copy.Add(node is XElement child ? XElement.Parse(Normalize(child)) : node);
            }
            if ((m_eOptions & XmlDiffOptions.IgnoreChildOrder) != 0)
            {
                XElement[] children = copy.Elements().OrderBy(e => e.ToString()).ToArray();
                copy.Elements().Remove();
                copy.Add(children);
            }
            return copy.ToString();
        }
    }

    public class XmlDiffView
    {
        private string[] m_aSource = new string[0];
        private string[] m_aChanged = new string[0];

        public void Load(XmlReader sourceXml, XmlReader diffgram)
        {
            XElement gram = XElement.Load(diffgram);
            m_aSource = ((string)gram.Element("source") ?? string.Empty).Split('\n');
            m_aChanged = ((string)gram.Element("changed") ?? string.Empty).Split('\n');
        }

        public void GetHtml(TextWriter htmlOutput)
        {
            int count = Math.Max(m_aSource.Length, m_aChanged.Length);
            for (int i = 0; i < count; i++)
            {
                string left = i < m_aSource.Length ? m_aSource[i].TrimEnd('\r') : string.Empty;
                string right = i < m_aChanged.Length ? m_aChanged[i].TrimEnd('\r') : string.Empty;
                string style = left == right ? string.Empty : " style='background-color:yellow'";
                htmlOutput.WriteLine("<tr><td" + style + ">" + Encode(left) + "</td><td" + style + ">" + Encode(right) + "</td></tr>");
            }
        }

        private static string Encode(string text)
        {
            return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(" ", "&nbsp;");
        }
    }
}
