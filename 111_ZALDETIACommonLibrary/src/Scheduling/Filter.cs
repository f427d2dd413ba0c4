/*
 * Pairs a FilterType with an arbitrary value and round-trips both through BaseSerialization, which
 * receives the public properties found by reflection, so Value and Type are what get written and
 * read; the public fields are reached only through them.
 */
using System;
using System.Xml;
using System.Reflection;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// Contains the search criteria used in a single specific filter.
    /// </summary>
    public class Filter : BaseSerialization
    {
        public FilterType m_Type;
        public object m_Value;

        public Filter()
        {
        }

        public Filter(FilterType type, object Value)
        {
            m_Type = type;
            m_Value = Value;
        }
        public object Value
        {
            get { return m_Value; }
            set { m_Value = value; }
        }
        public FilterType Type
        {
            get { return m_Type; }
            set { m_Type = value; }
        }

        #region " Serialization "
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] oProperties = GetType().GetProperties();
            base.LoadSerialization(sXml, GetType(), this, oProperties);
        }
        /// <summary>
        /// Wraps the properties in a filter element, the node name FilterList.LoadSerialization
        /// selects and feeds back into LoadSerialization.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("filter");
            PropertyInfo[] oProperties = GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, GetType(), this, oProperties);
            oXmlTextWriter.WriteEndElement();
        }
        #endregion
    }
}
