/*
 * Static helpers for building and reading XML. It has several string filters that escape or strip
 * characters, a checker for the same character set the strictest filter strips, and writers and
 * readers for elements that keep their data in a single Value attribute. It also has a GUID parse
 * that reports failure instead of throwing, and element-name sanitizing. WriteNodeValueAttr emits
 * <Name Value="..."/> and GetValueAttrValue reads that shape back, falling back to a default when
 * the element or attribute is absent. The methods share no state.
 */
namespace ZALDETIA.AutoloaderLib
{
    using System;
    using System.Text.RegularExpressions;
    using System.Xml;

    public class XmlUtilities
    {
        /// <summary>
        /// Ampersand is replaced first so that the &amp; inside entities added by later steps is
        /// not escaped a second time. Besides the five XML entities, every slash and comma is
        /// removed and each backslash is doubled. For example a/b,c\d becomes abc\\d, so plain XML
        /// unescaping does not give back the input. strValue must not be null.
        /// </summary>
        public static string EscapeXML(string strValue)
        {
            strValue = strValue.Replace("&", "&amp;");
            strValue = strValue.Replace("<", "&lt;");
            strValue = strValue.Replace(">", "&gt;");
            strValue = strValue.Replace("\"", "&quot;");
            strValue = strValue.Replace("'", "&apos;");
            strValue = strValue.Replace("/", "");
            strValue = strValue.Replace(@"\", @"\\");
            strValue = strValue.Replace(",", "");
            return strValue;
        }

        /// <summary>
        /// Same steps as EscapeXML, plus removal of spaces and parentheses before the slash,
        /// backslash and comma handling; for example Item (A) becomes ItemA.
        /// </summary>
        public static string EscapeXMLStartElement(string strValue)
        {
            strValue = strValue.Replace("&", "&amp;");
            strValue = strValue.Replace("<", "&lt;");
            strValue = strValue.Replace(">", "&gt;");
            strValue = strValue.Replace("\"", "&quot;");
            strValue = strValue.Replace("'", "&apos;");
            strValue = strValue.Replace(" ", "");
            strValue = strValue.Replace("(", "");
            strValue = strValue.Replace(")", "");
            strValue = strValue.Replace("/", "");
            strValue = strValue.Replace(@"\", @"\\");
            strValue = strValue.Replace(",", "");
            return strValue;
        }

        /// <summary>
        /// Strips rather than escapes: the space and each listed punctuation character are removed,
        /// leaving letters, digits, underscore, hyphen and any character not listed. For example
        /// my.key-1! becomes mykey-1. The removed set is the same set HasInvalidXMLCharacters
        /// tests, so output from this method makes that check return true.
        /// </summary>
        public static string EscapeSecuritySettingXML(string strValue)
        {
            strValue = strValue.Replace(" ", "");
            strValue = strValue.Replace("~", "");
            strValue = strValue.Replace("`", "");
            strValue = strValue.Replace("!", "");
            strValue = strValue.Replace("@", "");
            strValue = strValue.Replace("#", "");
            strValue = strValue.Replace("$", "");
            strValue = strValue.Replace("%", "");
            strValue = strValue.Replace("^", "");
            strValue = strValue.Replace("&", "");
            strValue = strValue.Replace("*", "");
            strValue = strValue.Replace("(", "");
            strValue = strValue.Replace(")", "");
            strValue = strValue.Replace("+", "");
            strValue = strValue.Replace("=", "");
            strValue = strValue.Replace("|", "");
            strValue = strValue.Replace(@"\", "");
            strValue = strValue.Replace("{", "");
            strValue = strValue.Replace("[", "");
            strValue = strValue.Replace("}", "");
            strValue = strValue.Replace("]", "");
            strValue = strValue.Replace(":", "");
            strValue = strValue.Replace(";", "");
            strValue = strValue.Replace("\"", "");
            strValue = strValue.Replace("'", "");
            strValue = strValue.Replace("<", "");
            strValue = strValue.Replace(",", "");
            strValue = strValue.Replace(">", "");
            strValue = strValue.Replace(".", "");
            strValue = strValue.Replace("?", "");
            strValue = strValue.Replace("/", "");
            return strValue;
        }

        public static bool HasInvalidXMLCharacters(string strValue)
        {
            // Starts true and turns false as soon as any one of the listed characters appears, so
            // the result is true only for a string with none of them; abc gives true, a.b gives
            // false.
            bool flag = true;
            if ((((((((((((((((((((((((((((((strValue.Contains(" ") || strValue.Contains("~")) || (strValue.Contains("`"))) || (strValue.Contains("!"))) || (strValue.Contains("@"))) || (strValue.Contains("#"))) || (strValue.Contains("$"))) || (strValue.Contains("%"))) || (strValue.Contains("^"))) || (strValue.Contains("&"))) || (strValue.Contains("*"))) || (strValue.Contains("("))) || (strValue.Contains(")"))) || (strValue.Contains("+"))) || (strValue.Contains("="))) || (strValue.Contains("|"))) || (strValue.Contains(@"\"))) || (strValue.Contains("{"))) || (strValue.Contains("}"))) || (strValue.Contains("["))) || (strValue.Contains("]"))) || (strValue.Contains(":"))) || (strValue.Contains(";"))) || (strValue.Contains("\""))) || (strValue.Contains("'"))) || (strValue.Contains("<"))) || (strValue.Contains(">"))) || (strValue.Contains(","))) || (strValue.Contains("."))) || (strValue.Contains("?"))) || (strValue.Contains("/")))
            {
                flag = false;
            }
            return flag;
        }

        public static void WriteNodeValueAttr(XmlWriter Writer, string ElementName, string Value, bool SkipNullEmpty = false)
        {
            // With SkipNullEmpty false, a null or empty value is still written, as Value=""; with
            // it true, no element is written for those values, so a reader sees the element as
            // absent and uses its default.
            if (!SkipNullEmpty || !string.IsNullOrEmpty(Value))
            {
                Writer.WriteStartElement(ElementName);
                if (Value == null)
                {
                    Value = string.Empty;
                }
                Writer.WriteAttributeString("Value", Value);
                Writer.WriteEndElement();
            }
        }

        public static void WriteNodeValueAttr(XmlWriter Writer, string ElementName, int Value, bool SkipZero = false)
        {
            // With SkipZero true a zero writes no element, which the int GetValueAttrValue
            // overloads read back as the default they are given rather than 0.
            if (!SkipZero || (Value != 0))
            {
                Writer.WriteStartElement(ElementName);
                Writer.WriteAttributeString("Value", Value.ToString());
                Writer.WriteEndElement();
            }
        }

        public static string GetAttrValue(XmlNode Node, int Index = 0)
        {
            // Index is a position in the node's attribute collection; an index at or past the
            // count yields an empty string, not null, unlike the name-based overloads.
            XmlNamedNodeMap attributes = Node.Attributes;
            if (attributes.Count <= Index)
            {
                return string.Empty;
            }
            return attributes.Item(Index).Value;
        }

        public static string GetAttrValue(XmlNode Node, string AttrName)
        {
            // A null node and a missing attribute both give null, which callers use to tell an
            // absent value from an empty one.
            if (Node != null)
            {
                XmlNode namedItem = Node.Attributes.GetNamedItem(AttrName);
                if (namedItem != null)
                {
                    return namedItem.Value;
                }
            }
            return null;
        }

        public static string GetAttrValue(XmlNode ParentNode, string NodeName, string AttrName)
        {
            string str = null;
            // NodeName is an XPath expression evaluated relative to ParentNode, so a plain name
            // matches the first child element with that name.
            XmlNode node = ParentNode.SelectSingleNode(NodeName);
            if (node != null)
            {
                XmlNode namedItem = node.Attributes.GetNamedItem(AttrName);
                if (namedItem != null)
                {
                    str = namedItem.Value;
                }
            }
            return str;
        }

        public static string GetValueAttrValue(XmlNode ParentNode, string NodeName, string DefaultValue)
        {
            // Null means the child or its Value attribute is missing; an attribute that is present
            // but empty returns the empty string, not the default.
            string attrValue = GetAttrValue(ParentNode, NodeName, "Value");
            if (attrValue == null)
            {
                return DefaultValue;
            }
            return attrValue;
        }

        public static int GetValueAttrValue(XmlNode ParentNode, string NodeName, int DefaultValue)
        {
            string attrValue = GetAttrValue(ParentNode, NodeName, "Value");
            if (attrValue == null)
            {
                return DefaultValue;
            }
            // Only null falls back to the default: Convert.ToInt32 throws FormatException for
            // empty or non-numeric text and OverflowException for values outside the int range.
            return Convert.ToInt32(attrValue);
        }

        public static string GetValueAttrValue(XmlNode Node, string DefaultValue)
        {
            // Reads the Value attribute of Node itself rather than of a child element.
            string attrValue = GetAttrValue(Node, "Value");
            if (attrValue == null)
            {
                return DefaultValue;
            }
            return attrValue;
        }

        public static int GetValueAttrValue(XmlNode Node, int DefaultValue)
        {
            string attrValue = GetAttrValue(Node, "Value");
            if (attrValue == null)
            {
                return DefaultValue;
            }
            return Convert.ToInt32(attrValue);
        }

        public static bool TryParseGuid(string s, out Guid result)
        {
            try
            {
                // Null or empty text is rejected before constructing. Any exception from the Guid
                // constructor, such as FormatException for malformed text, is caught, so failure
                // shows only through the return value. result is Guid.Empty on every false path.
                if (string.IsNullOrEmpty(s))
                {
                    result = Guid.Empty;
                    return false;
                }
                result = new Guid(s);
                return true;
            }
            catch
            {
                result = Guid.Empty;
                return false;
            }
        }

        public static string SanitizeXMLElementName(string TagName)
        {
            // MakeSafeXMLTag runs first, then XmlConvert.EncodeName escapes any character still
            // not allowed in an XML name as an _xHHHH_ sequence.
            return System.Xml.XmlConvert.EncodeName(MakeSafeXMLTag(TagName));
        }

        [Obsolete("XmlConvert.EncodeName is the standard .NET function for this. Use SanitizeXMLElementName if backward compatibility with MakeSafeXMLTag is required.")]
        public static string MakeSafeXMLTag(string TagName)
        {
            // Drops every run of characters other than word characters, hyphen and dot, then drops
            // leading non-word characters so the name cannot begin with a hyphen or dot. Traced:
            // -1 my tag! becomes -1mytag, then 1mytag, and the digit check below makes it _1mytag.
            TagName = Regex.Replace(TagName, "[^\\w\\-\\.]+", string.Empty);
            TagName = Regex.Replace(TagName, "^[^\\w]+", string.Empty);
            // Names beginning with xml in any letter case are reserved in XML, so an underscore is
            // prefixed: XmlData becomes _XmlData.
            if (TagName.StartsWith("xml", StringComparison.OrdinalIgnoreCase))
            {
                TagName = "_" + TagName;
            }
            int result = 0;
            // Parsing only the first character detects a leading digit, which an XML name may not
            // start with.
            if ((TagName.Length > 0) && int.TryParse(TagName[0].ToString(), out result))
            {
                TagName = "_" + TagName;
            }
            // Input with nothing left after filtering, such as !!!, gets the fixed name
            // InvalidTag.
            if (TagName.Equals(string.Empty))
            {
                TagName = "InvalidTag";
            }
            return TagName;
        }
    }
}
