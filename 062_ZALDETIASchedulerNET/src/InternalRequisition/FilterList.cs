/*
 * A list of Filter objects that is saved as a filterlist element. BaseSerialization first writes
 * the list's own reflected public properties. Then a filters element holds one filter element per
 * item, in list order, each written by Filter.GetSerialization into the same writer. Loading runs
 * BaseSerialization first. Only when that call returns true does it read every filter node under
 * filterlist/filters, build a Filter from each node and append it. Each call creates a
 * BaseSerialization helper and drops it at the end.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET.InternalRequisition
{
    public class FilterList : List<Filter>
    {
        /// <summary>
        /// Used only during one LoadSerialization or GetSerialization call; it is null between
        /// calls.
        /// </summary>
        private BaseSerialization m_BaseSerialization;

        /// <summary>
        /// We need to override the indexer, so that combining BaseSerialization
        /// won't get confused on processing methods.
        /// It will then view FilterList as an object instead.
        /// </summary>
        [ZALDETIA.CommonLibrary.SerializationAttribute(false)]
        new public Filter this[int indexin]
        {
            get { return base[indexin]; }
            set { base[indexin] = value; }
        }

        //==========================================================================
        public void LoadSerialization(string sXML)
        {
            //Load up the Base Serialization
            if (m_BaseSerialization == null)
            {
                m_BaseSerialization = new BaseSerialization();
            }

            //Get the properties of the FilterList class            
            System.Reflection.PropertyInfo[] Properties = this.GetType().GetProperties();
            // Loaded filters are appended without clearing the list first, so loading into a
            // non-empty list keeps the existing items.
            if (m_BaseSerialization.LoadSerialization(sXML, this.GetType(), this, Properties))
            {
                //Now we need to process our child info
                System.Xml.XmlDocument oXmlDoc = new System.Xml.XmlDocument();
                oXmlDoc.LoadXml(sXML);
                // The "//" prefix matches filterlist at any depth in the parsed text, not only at
                // the root.
                System.Xml.XmlNodeList oNodeList = oXmlDoc.SelectNodes("//filterlist/filters/filter");
                for (int i = 0; i < oNodeList.Count; i++)
                {
                    System.Xml.XmlNode oNode = oNodeList[i];
                    Filter oFilter = new Filter();
                    // Each filter is parsed from its own OuterXml, so Filter.LoadSerialization
                    // sees a document whose root is the filter element.
                    oFilter.LoadSerialization(oNode.OuterXml);
                    this.Add(oFilter);
                }
                oNodeList = null;
                oXmlDoc = null;
            }
            // Cleared whether or not loading succeeded, so the next call starts with a new helper.
            m_BaseSerialization = null;
        }

        //==========================================================================
        public string GetSerialization()
        {
            //Setup the Serialization
            if (m_BaseSerialization == null)
            {
                m_BaseSerialization = new BaseSerialization();
            }
            System.Text.StringBuilder sbXml = new System.Text.StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());
            oXmlTextWriter.WriteStartElement("filterlist");
            // The version comes from BaseSerialization rather than a constant in this class.
            oXmlTextWriter.WriteAttributeString("Version", m_BaseSerialization.Version.ToString());

            //Write the base properties first
            System.Reflection.PropertyInfo[] Properties = this.GetType().GetProperties();
            m_BaseSerialization.GetSerialization(oXmlTextWriter, this.GetType(), this, Properties);

            //Now to the arrays
            oXmlTextWriter.WriteStartElement("filters", null);
            // Writes the items in list order, which LoadSerialization follows when it appends them
            // back.
            foreach (Filter oItem in this)
            {
                oItem.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();


            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();
            m_BaseSerialization = null;
            return sbXml.ToString();
        }

    }
}
