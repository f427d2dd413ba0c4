/*
 * Keeps HistoryData entries in a dictionary keyed by backend name. The AddEntry overloads default
 * the handling to Standard and derive a missing backend name from the display name, then store an
 * entry only when its key is new. GetSerialization writes every entry inside a HistoryEntries
 * element, and LoadSerialization rebuilds entries from such an element, adding them to what the
 * list already holds.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary.Quotation;
using System.IO;

namespace ZALDETIA.History
{
    public class HistoryDataList : Dictionary<string, HistoryData>
    {
        #region Public Methods
        public void AddEntry(string displayName, string data)
        {
            AddEntry(displayName, CreateBackendName(displayName), data, HistoryDetailHandling.Standard);
        }

        public void AddEntry(string displayName, string backendName, string data)
        {
            AddEntry(displayName, backendName, data, HistoryDetailHandling.Standard);
        }

        public void AddEntry(string displayName, string data, HistoryDetailHandling handling)
        {
            AddEntry(displayName, CreateBackendName(displayName), data, handling);
        }

        /// <summary>
        /// The first entry for a backend name wins: a later call with the same key neither throws
        /// nor changes the stored display name, data or handling.
        /// </summary>
        public void AddEntry(string displayName, string backendName, string data, HistoryDetailHandling handling)
        {
            HistoryData entry = null;
            if (this.ContainsKey(backendName))
            {
                entry = this[backendName];
            }

            if (entry == null)
            {
                entry = new HistoryData(displayName, backendName, data, handling);
                this.Add(backendName, entry);
            }
        }
        #endregion Public Methods

        #region S11N
        #region Xml Serialization/deserialization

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
            myXmlTextWriter.WriteStartElement("HistoryEntries");

            // Entries are written in the dictionary's enumeration order.
            foreach (HistoryData hd in this.Values)
            {
                hd.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            // Each child of the root becomes one HistoryData. The list is not cleared first, so a
            // backend name already present, or repeated in the XML, makes Add throw.
            foreach (XmlNode child in doc.DocumentElement.ChildNodes)
            {
                HistoryData hd = new HistoryData();
                hd.LoadSerialization(child);
                this.Add(hd.BackendName, hd);
            }
        }

        #endregion Xml Serialization/deserialization
        #endregion S11N

        #region Private Methods
        /// <summary>
        /// Only spaces are removed, so "Ship To" becomes "ShipTo"; a null name throws.
        /// </summary>
        private string CreateBackendName(string name)
        {
            return (name.Replace(" ", ""));
        }
        #endregion
    }
}
