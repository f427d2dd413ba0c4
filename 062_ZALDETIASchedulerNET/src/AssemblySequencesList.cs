/*
 * Serializes a list of AssemblySequenceArray items as an assemblysequenceslist element that
 * carries a Version attribute and the list's reflected properties, with each item nested under
 * assemblysequencearrays. Loading finds every assemblysequencearray under that path and rebuilds
 * each one from its outer XML. A BaseSerialization helper is created at the start of each call and
 * dropped at the end.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Reflection;
using System.Xml;

namespace ZALDETIA.SchedulerNET
{
    public class AssemblySequencesList : List<AssemblySequenceArray>
    {

        private BaseSerialization m_BaseSerialization;

        public void LoadSerialization(string sXML)
        {
            // A fresh helper is made for each call and nulled again afterwards, so no helper state
            // carries from one load to the next.
            if (null == m_BaseSerialization)
            {
                m_BaseSerialization = new BaseSerialization();
            }

            PropertyInfo[] infolistproperties = this.GetType().GetProperties();
            if (m_BaseSerialization.LoadSerialization(sXML, this.GetType(), this, infolistproperties))
            {
                XmlDocument hXmlDocument = new XmlDocument();
                hXmlDocument.XmlResolver = null;
                hXmlDocument.LoadXml(sXML);
                // The leading // matches the path at any depth, so the list element does not have
                // to be the document root.
                XmlNodeList infoPropertyNodes = (XmlNodeList)hXmlDocument.SelectNodes("//assemblysequenceslist/assemblysequencearrays/assemblysequencearray");
                for (int i = 0; i < infoPropertyNodes.Count; i++)
                {
                    XmlNode node = infoPropertyNodes[i];
                    AssemblySequenceArray m_AssemblySequenceArray = new AssemblySequenceArray();
                    m_AssemblySequenceArray.LoadSerialization(node.OuterXml);
                    // Items are appended to what the list already holds; nothing is cleared first,
                    // so loading twice gives duplicates.
                    this.Add(m_AssemblySequenceArray);
                }
                infoPropertyNodes = null;
                hXmlDocument = null;
            }
	        m_BaseSerialization = null;

        }

        public string GetSerialization()
        {
            if (null == m_BaseSerialization)
            {
                m_BaseSerialization = new BaseSerialization();
            }
            StringBuilder sb1 = new StringBuilder();
            XmlWriter xmlNodeWriter1 = XmlWriter.Create(sb1, XmlSettingHelper.GetSettings());
            xmlNodeWriter1.WriteStartElement("assemblysequenceslist");
            // Attributes must be written before any child content, so Version comes straight after
            // the start element.
            xmlNodeWriter1.WriteAttributeString("Version", m_BaseSerialization.Version.ToString());

            PropertyInfo[] infolistproperties = this.GetType().GetProperties();
            m_BaseSerialization.GetSerialization(xmlNodeWriter1, this.GetType(), this, infolistproperties);

            xmlNodeWriter1.WriteStartElement("assemblysequencearrays", null);
            foreach (AssemblySequenceArray m_AssemblySequenceArray in this)
            {
                m_AssemblySequenceArray.GetSerialization(xmlNodeWriter1);

            }
            xmlNodeWriter1.WriteEndElement();
            xmlNodeWriter1.WriteEndElement();

            // The writer buffers output, so it is flushed and closed before the StringBuilder is
            // read; otherwise the returned XML could be cut short.
            xmlNodeWriter1.Flush();
            xmlNodeWriter1.Close();

            m_BaseSerialization = null;
            return sb1.ToString();
        }

    }
}
