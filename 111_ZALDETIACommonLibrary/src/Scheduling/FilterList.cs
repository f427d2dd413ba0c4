/*
 * Keeps an ordered list of Filter objects, finds the first one of a given type and converts the
 * whole list to and from XML. GetSerialization writes a filterlist root carrying a Version
 * attribute and the list's own properties, then a filters element holding one filter element per
 * item; LoadSerialization reads that same shape back. A BaseSerialization helper is created at the
 * start of each call and dropped at the end.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Reflection;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class FilterList : List<Filter>
    {
        private BaseSerialization m_oBaseSerialization;

        /// <summary>
        /// Returns the first match in list order, or null when none matches; later filters of the
        /// same type are never returned.
        /// </summary>
        public Filter GetFilterByType(FilterType ft)
        {
            foreach (Filter oFilter in this)
            {
                if (oFilter.Type == ft)
                {
                    return oFilter;
                }
            }
            return null;
        }

        #region " Serialization "

        /// <summary>
        /// GetProperties includes indexers, and this redeclaration carries the Serialization(false)
        /// marker on the Item property that both serialization calls hand to the base serializer.
        /// </summary>
        [Serialization(false)]
        public new Filter this[int indexin]
        {
            get { return base[indexin]; }
            set { base[indexin] = value; }
        }

        public void LoadSerialization(string sXML)
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            // The list is rebuilt only when the base load reports success; otherwise existing
            // items stay. Clear runs first so a reload replaces items rather than appending to
            // them.
            if (m_oBaseSerialization.LoadSerialization(sXML, this.GetType(), this, oProperties))
            {
                XmlDocument XDocument = new XmlDocument();
                XDocument.LoadXml(sXML);
                XmlNodeList oNodes = XDocument.SelectNodes("//filterlist/filters/filter");
                this.Clear();
                for (Int32 I = 0; I < oNodes.Count; I++)
                {
                    XmlNode oNode = oNodes[I];
                    Filter oFilter = new Filter();
                    oFilter.LoadSerialization(oNode.OuterXml);
                    this.Add(oFilter);
                }

                oNodes = null;
            }

            m_oBaseSerialization = null;
        }
        public string GetSerialization()
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }
            StringBuilder sbXml = new StringBuilder();
            XmlWriter oXmlTextWriter =
                XmlWriter.Create(
                    sbXml, 
                    XmlSettingHelper.GetSettings()
                    );
            oXmlTextWriter.WriteStartElement("filterlist");
            oXmlTextWriter.WriteAttributeString("Version",
                        m_oBaseSerialization.Version.ToString());
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            m_oBaseSerialization.GetSerialization(oXmlTextWriter,
                this.GetType(), this, oProperties);
            oXmlTextWriter.WriteStartElement("filters");
            foreach (Filter oFilter in this)
            {
                oFilter.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.WriteEndElement();
            // Flush pushes buffered output into sbXml before it is read; an empty list still
            // produces an empty filters element.
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();
            m_oBaseSerialization = null;
            return sbXml.ToString();
        }
        #endregion
    }
}
