using System;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Value nodes (&lt;Name Value="..."/&gt;, see XmlUtilities) written and read in the call form
    /// ProductListSelectionParameters uses.
    /// </summary>
    public static class XmlValueNodeExtensions
    {
        public static void WriteNodeValueAttr(this XmlWriter writer, string elementName, string value, bool skipNullEmpty)
        {
            XmlUtilities.WriteNodeValueAttr(writer, elementName, value, skipNullEmpty);
        }

        public static void WriteNodeValueAttr(this XmlWriter writer, string elementName, int value, bool skipZero)
        {
            XmlUtilities.WriteNodeValueAttr(writer, elementName, value, skipZero);
        }

        /// <summary>The node's own Value attribute as T; the default when it has none.</summary>
        public static T GetValueAttrValue<T>(this XmlNode node, T defaultValue)
        {
            XmlAttribute value = node.Attributes?["Value"];
            return value == null ? defaultValue : (T)Convert.ChangeType(value.Value, typeof(T), System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
