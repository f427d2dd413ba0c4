using System;
using System.Text.RegularExpressions;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// XML helpers of this library (the autoloader keeps its own copy in ZALDETIA.AutoloaderLib).
    /// A "value node" is an element whose Value attribute holds the value: &lt;SKUID Value="5"/&gt;.
    /// </summary>
    public static class XmlUtilities
    {
        /// <summary>Writes a value node; with SkipNullEmpty a null or empty value writes nothing.</summary>
        public static void WriteNodeValueAttr(XmlWriter Writer, string ElementName, string Value, bool SkipNullEmpty = false)
        {
            if (SkipNullEmpty && string.IsNullOrEmpty(Value))
                return;
            Writer.WriteStartElement(ElementName);
            Writer.WriteAttributeString("Value", Value ?? string.Empty);
            Writer.WriteEndElement();
        }

        /// <summary>Writes a value node; with SkipZero a zero writes nothing.</summary>
        public static void WriteNodeValueAttr(XmlWriter Writer, string ElementName, int Value, bool SkipZero = false)
        {
            if (SkipZero && Value == 0)
                return;
            Writer.WriteStartElement(ElementName);
            Writer.WriteAttributeString("Value", Value.ToString());
            Writer.WriteEndElement();
        }

        /// <summary>The value of the attribute at Index, or an empty string when there are fewer attributes.</summary>
        public static string GetAttrValue(XmlNode Node, int Index = 0)
        {
            return Node.Attributes.Count > Index ? Node.Attributes[Index].Value : string.Empty;
        }

        /// <summary>The attribute AttrName of the child NodeName, or null when either is missing.</summary>
        public static string GetAttrValue(XmlNode ParentNode, string NodeName, string AttrName)
        {
            XmlNode node = ParentNode.SelectSingleNode(NodeName);
            XmlNode attribute = node == null ? null : node.Attributes.GetNamedItem(AttrName);
            return attribute == null ? null : attribute.Value;
        }

        public static string GetValueAttrValue(XmlNode ParentNode, string NodeName, string DefaultValue)
        {
            return GetAttrValue(ParentNode, NodeName, "Value") ?? DefaultValue;
        }

        public static int GetValueAttrValue(XmlNode ParentNode, string NodeName, int DefaultValue)
        {
            string value = GetAttrValue(ParentNode, NodeName, "Value");
            return value == null ? DefaultValue : Convert.ToInt32(value);
        }

        /// <summary>False, with Guid.Empty, for null, empty or malformed text.</summary>
        public static bool TryParseGuid(string s, out Guid result)
        {
            return Guid.TryParse(s, out result);
        }

        /// <summary>
        /// Makes a valid element name: drops characters other than letters, digits, '-', '_' and
        /// '.', prefixes '_' to a name that starts with "xml" or a digit, and gives "InvalidTag"
        /// for nothing left.
        /// </summary>
        public static string SanitizeXMLElementName(string TagName)
        {
            TagName = Regex.Replace(TagName, @"[^\w\-\.]+", string.Empty);
            TagName = Regex.Replace(TagName, @"^[^\w]+", string.Empty);
            if (TagName.StartsWith("xml", StringComparison.OrdinalIgnoreCase) || (TagName.Length > 0 && char.IsDigit(TagName[0])))
                TagName = "_" + TagName;
            if (TagName.Length == 0)
                TagName = "InvalidTag";
            return XmlConvert.EncodeName(TagName);
        }
    }

    public static class XmlWriterExtensions
    {
        /// <summary>Writes the element only when the value is not null.</summary>
        public static void WriteElementStringIfNotNull(this XmlWriter writer, string elementName, string elementValue)
        {
            if (elementValue != null)
                writer.WriteElementString(elementName, elementValue);
        }
    }
}
