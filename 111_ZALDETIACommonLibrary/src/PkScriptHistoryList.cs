/*
 * Holds script history entries and writes them as XML under a root element named by m_sName, which
 * defaults to "ScriptHistory". Each entry serializes itself into that root, and loading builds a
 * ScriptHistoryEntry from each child. GetDataFields gathers every entry's extra-data keys and lets
 * one entry of each concrete type reorder them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class PkScriptHistoryList : List<IPkScriptHistoryEntry>
    {
        /// <summary>
        /// Collects the distinct AdditionalData keys of all entries. It then passes the set through
        /// SortDataFields of the first entry of each runtime type in turn, each receiving the
        /// previous output, so the last type processed decides the final order. An empty list
        /// returns an empty set.
        /// </summary>
        public IEnumerable<String> GetDataFields()
        {
            var dataFields = new HashSet<String>();
            var typeMap = new Dictionary<Type, IPkScriptHistoryEntry>();
            foreach (var historyEntry in this)
            {
                if (!typeMap.ContainsKey(historyEntry.GetType()))
                {
                    typeMap.Add(historyEntry.GetType(), historyEntry);
                }
                foreach (var dataField in historyEntry.AdditionalData.Keys)
                {
                    dataFields.Add(dataField);                    
                }
            }
            var outFields = (IEnumerable<String>)dataFields;
            foreach (var historyEntry in typeMap.Values)
            {
                outFields = historyEntry.SortDataFields(outFields);
            }
            return outFields;
        }

        /// <summary>
        /// Builds the root in a fresh document and writes it to the caller's writer, which is
        /// neither flushed nor closed here.
        /// </summary>
        public void WriteXmlSerialization(XmlWriter writer)
        {
            var xmlDoc = new XmlDocument();
            var node = xmlDoc.CreateElement(m_sName);
            GetXmlSerialization(node);
            xmlDoc.AppendChild(node);            
            xmlDoc.WriteContentTo(writer);
        }

        public String GetXmlSerialization()
        {
            var md = new StringBuilder();
            var writer = XmlWriter.Create(md, XmlSettingHelper.GetSettings());
            var xmlDoc = new XmlDocument();
            var node = xmlDoc.CreateElement(m_sName);
            GetXmlSerialization(node);
            xmlDoc.AppendChild(node);
            xmlDoc.WriteContentTo(writer);
            writer.Flush();
            return md.ToString();
        }

        public XmlNode GetXmlSerialization(XmlNode rootNode)
        {
            foreach (var historyEntry in this)
            {
                historyEntry.GetXmlSerialization(rootNode);
            }
            return rootNode;
        }

        /// <summary>
        /// Accepts either the named element itself or a node whose direct child has that name. From
        /// the string overload the XmlDocument is passed, whose name is "#document", so the lookup
        /// finds the document element. Entries are appended without clearing the list.
        /// </summary>
        public void LoadXmlSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                var entryName = rootNode;
                if (entryName.Name != m_sName)
                {
                    entryName = rootNode.SelectSingleNode(m_sName);
                }
                if (entryName != null)
                {
                    foreach (XmlNode entryItem in entryName.ChildNodes)
                    {
                        Add(new ScriptHistoryEntry(entryItem));
                    }
                }
            }
        }

        public void LoadXmlSerialization(String xml)
        {
            if (!String.IsNullOrEmpty(xml))
            {
                var xmlDoc = new XmlDocument();                
                xmlDoc.LoadXml(xml);
                LoadXmlSerialization(xmlDoc);
            }
        }

        String m_sName = "ScriptHistory";
        public PkScriptHistoryList() { }
        public PkScriptHistoryList(String name) : this() { m_sName = name; }

        public String Name
        {
            get
            {
                return m_sName;
            }
        }

        /// <summary>
        /// Only "RuleID" sorts, stably, into a new list with the same name. Any other name returns
        /// this same instance, so changes to the result change this list.
        /// </summary>
        public PkScriptHistoryList Sort(String propertyName)
        {
            if (propertyName == "RuleID")
            {
                var results = new PkScriptHistoryList(m_sName);
                results.AddRange(this.OrderBy(th => th.RuleID));
                return results;
            }
            return this;
        }
    }
}
