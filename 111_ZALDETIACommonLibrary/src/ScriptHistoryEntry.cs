/*
 * Base script history entry: four fixed properties plus an open dictionary of extra string fields,
 * all written as child elements of a HistoryEntry element and read back from one. Subclasses
 * expose their fields as properties over GetValue and SetValue and name them through
 * GetUniqueDataFields. The string and node constructors chain to the parameterless one first, so
 * Index is -1 and the dictionary exists before loading starts.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    public class ScriptHistoryEntry : IPkScriptHistoryEntry
    {
        public ScriptHistoryEntry(string xml) : this()
        {
            LoadXmlSerialization(xml);
        }

        public ScriptHistoryEntry(XmlNode parentNode)
            : this()
        {
            LoadXmlSerialization(parentNode);
        }

        public ScriptHistoryEntry()
        {
            // -1 marks an entry with no index.
            Index = -1;
            AdditionalData = new Dictionary<string, string>();
        }

        #region IPkScriptHistoryEntry Members
        public string Source { get; set; }
        public int? RuleID { get; set; }
        public string Action { get; set; }
        public int Index { get; set; }
        #endregion

        #region Additional Data
        /// <summary>
        /// Keys become element names when serialized, so each must be a valid XML name. Keys named
        /// Index, RuleID, Action or Source would load back into the fixed properties instead of
        /// this dictionary.
        /// </summary>
        public Dictionary<string, string> AdditionalData { get; private set; }

        public void SetValue(string key, string value)
        {
            // Overwrites any existing value for the key, so each key is stored once.
            AdditionalData[key] = value;
        }

        public string GetValue(string key)
        {
            string value;
            if (!AdditionalData.TryGetValue(key, out value))
            {
                // A missing key reads as an empty string; a key stored with null still returns
                // null.
                value = String.Empty;
            }
            return value;
        }
        #endregion

        #region XML Serialization
        private void AddElement(XmlNode target, string name, string value)
        {
            XmlElement element = target.OwnerDocument.CreateElement(name);
            element.AppendChild(target.OwnerDocument.CreateTextNode(value));
            target.AppendChild(element);
        }

        /// <summary>
        /// A document parent creates the element itself, because a document's OwnerDocument is
        /// null; any other node uses its owner document. The new HistoryEntry is appended to
        /// parentNode, and parentNode, not the entry, is returned.
        /// </summary>
        public XmlNode GetXmlSerialization(XmlNode parentNode)
        {
            XmlElement entryNode = null;

            if (parentNode.OwnerDocument == null && parentNode is XmlDocument)
            {
                entryNode = ((XmlDocument)parentNode).CreateElement("HistoryEntry");
            }
            else if (parentNode.OwnerDocument != null)
            {
                entryNode = parentNode.OwnerDocument.CreateElement("HistoryEntry");
            }

            if (entryNode != null)
            {
                AddElement(entryNode, "Index", Index.ToString());
                // RuleID is left out when null, so it stays null after a reload.
                if (RuleID.HasValue)
                {
                    AddElement(entryNode, "RuleID", RuleID.Value.ToString());
                }
                AddElement(entryNode, "Action", Action);
                AddElement(entryNode, "Source", Source);

                foreach (var kvp in AdditionalData)
                {
                    AddElement(entryNode, kvp.Key, kvp.Value);
                }
                parentNode.AppendChild(entryNode);
            }
            return parentNode;
        }

        public string GetXmlSerialization()
        {
            var sb = new StringBuilder();
            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            WriteXmlSerialization(writer);
            writer.Flush();
            return sb.ToString();
        }

        public void WriteXmlSerialization(XmlWriter writer)
        {
            var doc = new XmlDocument();
            // A scratch document receives the HistoryEntry element, and WriteContentTo sends only
            // that element, without the document wrapper, to the caller's writer.
            GetXmlSerialization(doc).WriteContentTo(writer);
        }

        public void LoadXmlSerialization(XmlNode parentNode)
        {
            // Any node not named HistoryEntry is ignored silently. The string overload passes the
            // document's root element.
            if (parentNode.Name.Equals("HistoryEntry"))
            {
                foreach (XmlNode childNode in parentNode.ChildNodes)
                {
                    int Value;
                    switch (childNode.Name)
                    {
                        case "Index":
                            if (Int32.TryParse(childNode.InnerText, out Value))
                            {
                                Index = Value;
                            }
                            else
                            {
                                Index = -1;
                            }
                            break;
                        case "RuleID":
                            // An unparsable RuleID is skipped and the previous value stays,
                            // whereas a bad Index resets to -1.
                            if (Int32.TryParse(childNode.InnerText, out Value))
                            {
                                RuleID = Value;
                            }
                            break;
                        case "Action":
                            Action = childNode.InnerText;
                            break;
                        case "Source":
                            Source = childNode.InnerText;
                            break;
                        default:
                            // Every other child lands in AdditionalData; existing entries are kept
                            // and same-named ones are overwritten, so loading merges rather than
                            // replaces.
                            SetValue(childNode.Name, childNode.InnerText);
                            break;
                    }
                }
            }
        }

        public void LoadXmlSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                var doc = new XmlDocument();
                doc.LoadXml(xml);
                LoadXmlSerialization(doc.DocumentElement);
            }
        }

        /// <summary>
        /// The result holds exactly the distinct names in fieldNames: the intersection keeps this
        /// type's unique fields that appear there, then the union adds the rest. For example,
        /// unique fields Assembly and Part with input Value, Part, Value leave Part after the
        /// intersection and Part and Value after the union.
        /// </summary>
        public IEnumerable<string> SortDataFields(IEnumerable<string> fieldNames)
        {
            var keys = new HashSet<string>(GetUniqueDataFields());
            keys.IntersectWith(fieldNames);
            keys.UnionWith(fieldNames);
            return keys;
        }

        protected virtual IEnumerable<string> GetUniqueDataFields()
        {
            return new string[] { };
        }
        #endregion
    }
}
