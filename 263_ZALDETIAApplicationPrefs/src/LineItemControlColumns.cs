/*
 * Keeps per-column display widths for line items in a dictionary keyed by column, and round-trips
 * them through XML. SetWidthForColumn updates or adds an entry. The list's GetSerialization wraps
 * each column's own XML, written by LineItemControlColumn.GetSerialization, inside a versioned
 * root. LoadSerialization reverses this: it hands each child element to a new
 * LineItemControlColumn and keys the entry by the column that element read. Saved data is loaded
 * only when its version equals the current one.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace ZALDETIA.ApplicationPrefs
{
    public class LineItemControlColumnList : Dictionary<LineItemDisplayColumns, LineItemControlColumn>
    {
        /// <summary>
        /// Written into the root on save and compared on load; a document carrying any other
        /// version is ignored.
        /// </summary>
        private const int m_iCurrentSerializationVersion = 3;
        /// <summary>
        /// Holds the version parsed by the last load and stays -1 until then; TryParse sets it to 0
        /// when the attribute text is not a number, which also fails the version match.
        /// </summary>
        private int m_iSavedSerializationVersion = -1;

        /// <summary>
        /// When the column exists, its object is kept and only its width changes; otherwise a new
        /// entry is added.
        /// </summary>
        public void SetWidthForColumn(LineItemDisplayColumns column, double width)
        {
            if (this.ContainsKey(column))
            {
                this[column].Width = width;
            }
            else
            {
                this.Add(column, new LineItemControlColumn(column, width));
            }
        }

        public string GetSerialization()
        {
            StringWriter oWriter = new StringWriter();
            XmlWriter oXmlWriter = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());

            oXmlWriter.WriteStartElement("LineItemControlColumnList");
            oXmlWriter.WriteAttributeString("SerializationVersion", m_iCurrentSerializationVersion.ToString());

            oXmlWriter.WriteStartElement("LineItemControlColumns");
            // Child fragments go in through WriteRaw, so they are inserted as unescaped markup, in
            // the dictionary's enumeration order.
            foreach (LineItemControlColumn oItem in this.Values)
            {
                oXmlWriter.WriteRaw(oItem.GetSerialization());
            }
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oWriter.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(sXML);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Expects a root named LineItemControlColumnList that carries a SerializationVersion
        /// attribute; any other root name, or a version other than 3, leaves the dictionary
        /// unchanged. Entries are added without clearing first, so a column already present, or one
        /// listed twice, makes Dictionary.Add throw.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode.Name == "LineItemControlColumnList")
            {
                int.TryParse(rootNode.Attributes["SerializationVersion"].Value, out m_iSavedSerializationVersion);
                if (m_iSavedSerializationVersion == m_iCurrentSerializationVersion)
                {
                    foreach (XmlNode column in rootNode.SelectSingleNode("LineItemControlColumns").ChildNodes)
                    {
                        var newItem = new LineItemControlColumn();
                        newItem.LoadSerialization(column);
                        this.Add(newItem.Column, newItem);
                    }
                }
            }
        }
    }

    public class LineItemControlColumn
    {
        public LineItemControlColumn()
        { }

        public LineItemControlColumn(LineItemDisplayColumns column, double width)
        {
            this.Column = column;
            this.Width = width;
        }

        public LineItemDisplayColumns Column { get; set; }
        public double Width { get; set; }

        public string GetSerialization()
        {
            StringWriter oWriter = new StringWriter();
            XmlWriter oXmlWriter = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());

            oXmlWriter.WriteStartElement("lineitemcontrolcolumn");
            
            oXmlWriter.WriteStartElement("Column");
            // The enum is stored by its numeric value: a member whose value is 4 is written as
            // Value="4" and read back by casting the parsed integer.
            oXmlWriter.WriteAttributeString("Value", Convert.ToInt32(this.Column).ToString());
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("Width");
            // Formatted under the current culture and parsed back by double.Parse under the
            // current culture, so written and read values agree when both run under the same
            // culture.
            oXmlWriter.WriteAttributeString("Value", this.Width.ToString());
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oWriter.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Reads each child element's value from its first attribute, whatever that attribute is
        /// named, so an element without attributes throws. Elements other than Column and Width are
        /// skipped, and a property with no element keeps its prior value.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode oChildNode in node.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    string sNodeValue = oChildNode.Attributes[0].Value;
                    switch (oChildNode.Name)
                    {
                        case "Column": this.Column = (LineItemDisplayColumns)int.Parse(sNodeValue); break;
                        case "Width": this.Width = double.Parse(sNodeValue); break;
                    }
                }
            }
        }
    }
}
