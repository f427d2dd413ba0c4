/*
 * Keeps HistoryGroup objects in a dictionary keyed by group backend name, with helpers that place
 * a value into a group using names alone. CreateGroup adds a new group and fails on an existing
 * key. AddEntry reuses an existing group, or creates a General one, and then passes the value to
 * that group's HistoryDataList. GetSerialization writes each group inside a HistoryGroups element,
 * and loading adds one group per child of the given root node.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.History
{
    /// <summary>
    /// A collection of history groups.  We make it easy to add items with the
    /// backend and display names
    /// </summary>
    public class HistoryGroups : Dictionary<string, HistoryGroup>
    {
        public HistoryGroup CreateGroup(string groupDisplayName, string groupBackendName)
        {
            return CreateGroup(groupDisplayName, groupBackendName, HistoryGroupTypes.General);
        }

        /// <summary>
        /// Uses Add, so a backend name already in the collection throws instead of returning the
        /// existing group.
        /// </summary>
        public HistoryGroup CreateGroup(string groupDisplayName, string groupBackendName, HistoryGroupTypes type)
        {
            HistoryGroup group = new HistoryGroup(groupDisplayName, groupBackendName, type);
            this.Add(groupBackendName, group);
            return group;
        }

        public void AddEntry(string groupDisplayName, string groupBackendName, string dataDisplayName, string dataBackendName, string data)
        {
            AddEntry(groupDisplayName, groupBackendName, dataDisplayName, dataBackendName, data, HistoryDetailHandling.Standard);
        }



        public void AddEntry(string groupDisplayName, string groupBackendName, string dataDisplayName, string dataBackendName, string data, HistoryDetailHandling handling)
        {
            //see if we have the group
            HistoryGroup group = null;
            // Groups are found by backend name only; when the group exists, its display name is
            // kept even if groupDisplayName differs.
            if (this.ContainsKey(groupBackendName))
            {
                group = this[groupBackendName];
            }

            if (group == null)
            {
                // Groups created here always get the General type, so CreateGroup must be called
                // first to get any other type.
                group = new HistoryGroup(groupDisplayName, groupBackendName);
                this.Add(groupBackendName, group);
            }
            // The value is stored only if its backend name is new within the group; otherwise the
            // existing entry is kept.
            group.HistoryEntries.AddEntry(dataDisplayName, dataBackendName, data, handling);
        }

        #region Xml serialization/deserialization

        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }


        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("HistoryGroups");

            foreach (HistoryGroup hs in this.Values)
            {
                hs.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }


        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            this.LoadSerialization((XmlNode)doc.DocumentElement);
        }

        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            // Every child node of rootNode is loaded as a group and added under its backend name,
            // so a duplicate name, including one already held here, throws.
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                HistoryGroup group = new HistoryGroup();
                group.LoadSerialization(child);
                this.Add(group.BackendName, group);
            }
        }
        #endregion Xml serialization/deserialization
    }
}
