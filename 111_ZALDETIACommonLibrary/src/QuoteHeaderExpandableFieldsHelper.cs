/*
 * Turns an XML list of quote header expandable fields into a QuoteHeaderExpandableFieldList by
 * matching element names itself rather than calling each item's own loader. Every child of the
 * root yields one item, and each recognised grandchild sets one property from its first attribute.
 */
using System;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public static class QuoteHeaderExpandableFieldsHelper
    {
        static public QuoteHeaderExpandableFieldList Deserialize(string xml)
        {
            QuoteHeaderExpandableFieldList resultList = new QuoteHeaderExpandableFieldList();
            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(xml);
            XmlNode topNode = xdoc.DocumentElement;
            if (topNode != null)
            {
                // Each child node of the root produces one item, even when none of its children
                // are recognised; such an item keeps its defaults.
                foreach (XmlNode chNode in topNode.ChildNodes)
                {
                    QuoteHeaderExpandableField newObject = new QuoteHeaderExpandableField();
                    foreach (XmlNode myNode in chNode.ChildNodes)
                    {
                        // Names are matched case-sensitively on LocalName, and unknown names are
                        // skipped.
                        switch (myNode.LocalName)
                        {
                            case "ID":
                                // Int32.Parse throws FormatException on the empty string that
                                // GetAttrValue returns for a missing attribute, which aborts the
                                // whole call; Boolean.Parse below behaves the same way.
                                newObject.ID = Int32.Parse(GetAttrValue(myNode, 0));
                                break;
                            case "FieldValue":
                                newObject.Value = GetAttrValue(myNode, 0);
                                break;
                            case "Description":
                                newObject.Description = GetAttrValue(myNode, 0);
                                break;
                            case "IsDeactivated":
                                // The stored flag is inverted: Value="True" gives Active false,
                                // and Value="False" gives Active true.
                                newObject.Active = !Boolean.Parse(GetAttrValue(myNode, 0));
                                break;
                            case "IsInternalOnly":
                                newObject.InternalOnly = Boolean.Parse(GetAttrValue(myNode, 0));
                                break;
                            case "IsExternalOnly":
                                newObject.ExternalOnly = Boolean.Parse(GetAttrValue(myNode, 0));
                                break;
                        }
                    }

                    resultList.Add(newObject);
                }
            }

            return resultList;
        }

        /// <summary>
        /// Method that retrieves an attribute value from a specific node
        /// </summary>
        /// <param name="node">node to get attribute from</param>
        /// <returns>attribute value</returns>
        private static string GetAttrValue(XmlNode node, int Count)
        {
            // Falls back to the empty string when the node has no attributes or has none at index
            // Count.
            string tempStr = "";

            if (node.Attributes != null)
            {
                XmlNamedNodeMap attrColl = node.Attributes;
                if (attrColl.Item(Count) != null)
                {
                    tempStr = attrColl.Item(Count).Value;
                }
            }
            return tempStr;
        }

    }
}
