/*
 * Wraps an XmlWriter and forwards each call to it. It strips C0 control characters that XML 1.0
 * forbids from strings, attributes, CData, comments, processing-instruction text and raw data
 * before they reach the inner writer. Names, namespaces, whitespace, DocType parts and base64 data
 * pass through unchanged. GetWriter hands out the inner writer itself, and writes made directly on
 * it skip the cleaning.
 */
namespace ZALDETIA.AutoloaderLib
{
    using System;
    using System.Text.RegularExpressions;
    using System.Xml;

    public class XmlWriterValidationWrapper
    {
        private XmlWriter m_oInnerWriter;
        private Regex m_oControlChars = new Regex(@"[\u0000-\u0008\u000B-\u000C\u000E-\u001F]", RegexOptions.Compiled);

        public XmlWriterValidationWrapper(XmlWriter writer)
        {
            this.m_oInnerWriter = writer;
        }

        public XmlWriter GetWriter()
        {
            return this.m_oInnerWriter;
        }

        private string GetCleanString(string value)
        {
            // Null and empty values are returned as they are, so the inner writer gets exactly
            // what the caller passed in those cases.
            if (!string.IsNullOrEmpty(value))
            {
                return this.m_oControlChars.Replace(value, string.Empty);
            }
            return value;
        }

        public void Close()
        {
            this.m_oInnerWriter.Close();
        }

        public void Flush()
        {
            this.m_oInnerWriter.Flush();
        }

        public void WriteAttributeString(string localName, string value)
        {
            this.m_oInnerWriter.WriteAttributeString(localName, this.GetCleanString(value));
        }

        /// <summary>
        /// Base64 output uses only letters, digits, +, / and =, so it needs no filtering.
        /// </summary>
        public void WriteBase64(byte[] buffer, int index, int count)
        {
            this.m_oInnerWriter.WriteBase64(buffer, index, count);
        }

        public void WriteCData(string text)
        {
            this.m_oInnerWriter.WriteCData(this.GetCleanString(text));
        }

        public void WriteCharEntity(char ch)
        {
            // Unlike the regex, char.IsControl is also true for U+007F to U+009F, so those
            // characters are dropped here too. A dropped character produces no output and no
            // error.
            if (!char.IsControl(ch) || ((((ch == '\t') || (ch == '\n')) || (ch == '\r'))))
            {
                this.m_oInnerWriter.WriteCharEntity(ch);
            }
        }

        public void WriteComment(string text)
        {
            this.m_oInnerWriter.WriteComment(this.GetCleanString(text));
        }

        public void WriteDocType(string name, string pubid, string sysid, string subset)
        {
            this.m_oInnerWriter.WriteDocType(name, pubid, sysid, subset);
        }

        public void WriteElementString(string localName, string value)
        {
            this.m_oInnerWriter.WriteElementString(localName, this.GetCleanString(value));
        }

        public void WriteEndAttribute()
        {
            this.m_oInnerWriter.WriteEndAttribute();
        }

        public void WriteEndDocument()
        {
            this.m_oInnerWriter.WriteEndDocument();
        }

        public void WriteEndElement()
        {
            this.m_oInnerWriter.WriteEndElement();
        }

        public void WriteEntityRef(string name)
        {
            this.m_oInnerWriter.WriteEntityRef(name);
        }

        public void WriteFullEndElement()
        {
            this.m_oInnerWriter.WriteFullEndElement();
        }

        public void WriteProcessingInstruction(string name, string text)
        {
            this.m_oInnerWriter.WriteProcessingInstruction(name, this.GetCleanString(text));
        }

        public void WriteRaw(string data)
        {
            // data goes to Regex.Replace without the null check in GetCleanString, so it must not
            // be null.
            this.m_oInnerWriter.WriteRaw(this.m_oControlChars.Replace(data, string.Empty));
        }

        public void WriteStartAttribute(string prefix, string localName, string ns)
        {
            this.m_oInnerWriter.WriteStartAttribute(prefix, localName, ns);
        }

        public void WriteStartDocument(bool standalone)
        {
            this.m_oInnerWriter.WriteStartDocument(standalone);
        }

        public void WriteStartDocument()
        {
            this.m_oInnerWriter.WriteStartDocument();
        }

        public void WriteStartElement(string prefix, string localName, string ns)
        {
            this.m_oInnerWriter.WriteStartElement(prefix, localName, ns);
        }

        public void WriteStartElement(string localName, string ns)
        {
            this.m_oInnerWriter.WriteStartElement(localName, ns);
        }

        public void WriteStartElement(string localName)
        {
            this.m_oInnerWriter.WriteStartElement(localName);
        }

        public void WriteString(string text)
        {
            this.m_oInnerWriter.WriteString(this.GetCleanString(text));
        }

        public void WriteWhitespace(string ws)
        {
            // The inner writer accepts only whitespace characters here and throws
            // ArgumentException for anything else.
            this.m_oInnerWriter.WriteWhitespace(ws);
        }
    }
}
