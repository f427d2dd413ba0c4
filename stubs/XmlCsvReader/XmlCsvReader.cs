// Stand-in for the XmlCsvReader class (outside code, not served by NuGet): the called members only. It reads a
// comma-separated file as XML: <root><row><COLUMN>value</COLUMN>...</row>...</root>, one row element a line.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace SharedExternal
{
    public class XmlCsvReader : XmlReader
    {
        private readonly string m_Path;
        private readonly XmlNameTable m_NameTable;
        private XmlReader m_Xml;

        public XmlCsvReader(Uri location, XmlNameTable nametable)
        {
            m_Path = location.LocalPath;
            m_NameTable = nametable;
        }

        public bool FirstRowHasColumnNames { get; set; }
        public bool ForceColumnsToUpperCase { get; set; }

        // The XML text of the file, made on the first read, once the settings above are set.
        private string ToXml(string path)
        {
            StringBuilder sb = new StringBuilder("<root>");
            List<string> names = null;
            foreach (string line in File.ReadAllLines(path))
            {
                if (line.Length == 0) continue;
                List<string> fields = SplitLine(line);
                if (names == null && FirstRowHasColumnNames)
                {
                    names = new List<string>();
                    foreach (string f in fields)
                        names.Add(XmlConvert.EncodeLocalName(ForceColumnsToUpperCase ? f.Trim().ToUpperInvariant() : f.Trim()));
                    continue;
                }
                sb.Append("<row>");
                for (int i = 0; i < fields.Count; i++)
                {
                    string name = names != null && i < names.Count ? names[i] : "a" + (i + 1);
                    sb.Append('<').Append(name).Append('>').Append(System.Security.SecurityElement.Escape(fields[i])).Append("</").Append(name).Append('>');
                }
                sb.Append("</row>");
            }
            return sb.Append("</root>").ToString();
        }

        // Fields split at commas; a quoted field may hold commas and doubled quotes.
        private static List<string> SplitLine(string line)
        {
            List<string> fields = new List<string>();
            StringBuilder field = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                if (quoted)
                {
                    if (c == '"' && i + 1 < line.Length && line[i + 1] == '"') { field.Append('"'); i++; }
                    else if (c == '"') quoted = false;
                    else field.Append(c);
                }
                else if (c == '"') quoted = true;
                else if (c == ',') { fields.Add(field.ToString()); field.Length = 0; }
                else field.Append(c);
            }
            fields.Add(field.ToString());
            return fields;
        }

        // The XML reader over the file's XML text, made on the first read, once the settings above are set.
        private XmlReader Xml
        {
            get { return m_Xml ?? (m_Xml = XmlReader.Create(new StringReader(ToXml(m_Path)), new XmlReaderSettings { NameTable = m_NameTable })); }
        }

        public override int AttributeCount { get { return Xml.AttributeCount; } }
        public override string BaseURI { get { return Xml.BaseURI; } }
        public override int Depth { get { return Xml.Depth; } }
        public override bool EOF { get { return Xml.EOF; } }
        public override bool IsEmptyElement { get { return Xml.IsEmptyElement; } }
        public override string LocalName { get { return Xml.LocalName; } }
        public override string NamespaceURI { get { return Xml.NamespaceURI; } }
        public override XmlNameTable NameTable { get { return m_NameTable; } }
        public override XmlNodeType NodeType { get { return Xml.NodeType; } }
        public override string Prefix { get { return Xml.Prefix; } }
        public override ReadState ReadState { get { return m_Xml == null ? ReadState.Initial : m_Xml.ReadState; } }
        public override string Value { get { return Xml.Value; } }
        public override string GetAttribute(int i) { return Xml.GetAttribute(i); }
        public override string GetAttribute(string name) { return Xml.GetAttribute(name); }
        public override string GetAttribute(string name, string namespaceURI) { return Xml.GetAttribute(name, namespaceURI); }
        public override string LookupNamespace(string prefix) { return Xml.LookupNamespace(prefix); }
        public override bool MoveToAttribute(string name) { return Xml.MoveToAttribute(name); }
        public override bool MoveToAttribute(string name, string ns) { return Xml.MoveToAttribute(name, ns); }
        public override bool MoveToElement() { return Xml.MoveToElement(); }
        public override bool MoveToFirstAttribute() { return Xml.MoveToFirstAttribute(); }
        public override bool MoveToNextAttribute() { return Xml.MoveToNextAttribute(); }
        public override bool Read() { return Xml.Read(); }
        public override bool ReadAttributeValue() { return Xml.ReadAttributeValue(); }
        public override void ResolveEntity() { Xml.ResolveEntity(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing && m_Xml != null) m_Xml.Dispose();
            base.Dispose(disposing);
        }
    }
}
