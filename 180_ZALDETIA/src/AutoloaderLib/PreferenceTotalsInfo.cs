/*
 * Stores an average-per-line figure for one preference type and saves it as XML. The list form
 * nests one PreferenceTotalsInfo element per item directly under a PreferenceTotalsInfoList root,
 * with no Children wrapper. As in the other records, default values are omitted on write and left
 * untouched on read.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public class PreferenceTotalsInfo
    {
        private PreferenceTypes m_ePreference;
        private double m_dAvgPerLine;

        public PreferenceTypes Preference
        {
            get { return this.m_ePreference; }
            set { this.m_ePreference = value; }
        }

        public double AvgPerLine
        {
            get { return this.m_dAvgPerLine; }
            set { this.m_dAvgPerLine = value; }
        }

        public PreferenceTotalsInfo()
        {
            this.Preference = PreferenceTypes.None;
            this.AvgPerLine = 0;
        }

        public PreferenceTotalsInfo Clone()
        {
            PreferenceTotalsInfo oData = new PreferenceTotalsInfo() 
            {
                Preference = this.Preference,
                AvgPerLine = this.AvgPerLine
            };
            return oData;
        }

        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PreferenceTotalsInfo");
            
            // The preference is written as its integer value and omitted when it is None, the
            // constructor default.
            if (this.Preference != PreferenceTypes.None)
            {
                oWriter.WriteStartElement("Preference");
                oWriter.WriteString(((int)this.Preference).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Only a positive average is written, so zero or a negative value reloads as 0.
            if (this.AvgPerLine > 0)
            {
                oWriter.WriteStartElement("AvgPerLine");
                oWriter.WriteString(this.AvgPerLine.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            
            oWriter.WriteEndElement();
        }
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            XmlNode oNode;

            oNode = node.SelectSingleNode("Preference");
            if (oNode != null)
            {
                this.Preference = (PreferenceTypes)Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("AvgPerLine");
            if (oNode != null)
            {
                this.AvgPerLine = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
            }
        }
    }
    public class PreferenceTotalsInfoList : List<PreferenceTotalsInfo>
    {

        /// <summary>
        /// The copy holds the same item objects as this list, so edits to an item show up through
        /// both lists.
        /// </summary>
        public PreferenceTotalsInfoList Clone()
        {
            PreferenceTotalsInfoList Clone = new PreferenceTotalsInfoList();

            foreach (PreferenceTotalsInfo oData in this)
            {
                Clone.Add(oData);
            }
            return Clone;
        }

        /// <summary>
        /// Writes the list root with one element per item into the caller's open writer, in list
        /// order.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PreferenceTotalsInfoList");

            foreach (PreferenceTotalsInfo oData in this)
            {
                oData.GetSerialization(oWriter);
            }
            
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Treats every child node of the document root as one item and appends it to the existing
        /// contents. The root element's name is not checked, so it pairs with the layout
        /// GetSerialization writes, where items sit directly under the root.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXML);

            XmlNode oParentNode = oDoc.DocumentElement;
            foreach (XmlNode oNode in oParentNode.ChildNodes)
            {
                PreferenceTotalsInfo oData = new PreferenceTotalsInfo();
                oData.LoadSerialization(oNode);
                this.Add(oData);
            }
        }

    }
}
