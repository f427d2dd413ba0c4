/*
 * Serializes a list of MasterSchedule objects as a masterschedulelist element with a Version
 * attribute and reflected list properties; each schedule writes itself under masterschedules.
 * Loading runs the base property load first. Only if that succeeds does it rebuild one
 * MasterSchedule per masterschedule node, from that node's outer XML. A BaseSerialization helper
 * is made for each call and released afterwards.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Xml;
using System.Reflection;

namespace ZALDETIA.SchedulerNET
{
    public class MasterScheduleList : List<MasterSchedule>
    {
        private BaseSerialization m_BaseSerialization;

        public void LoadSerialization(string sXML)
        {
            if (null == m_BaseSerialization)
            {
                m_BaseSerialization = new BaseSerialization();
            }

            PropertyInfo[] infolistproperties = this.GetType().GetProperties();
            // When the base load reports failure, no schedules are read.
            if (m_BaseSerialization.LoadSerialization(sXML, this.GetType(), this, infolistproperties))
            {
                XmlDocument hXmlDocument = new XmlDocument();
                hXmlDocument.XmlResolver = null;
                hXmlDocument.LoadXml(sXML);
                XmlNodeList masterschedulePropertyNodes = (XmlNodeList)hXmlDocument.SelectNodes("//masterschedulelist/masterschedules/masterschedule");
                // New schedules are appended after any already in the list; the list is not
                // cleared, so loading twice gives duplicates.
                for (int i = 0; i < masterschedulePropertyNodes.Count; i++)
                {
                    XmlNode node = masterschedulePropertyNodes[i];
                    MasterSchedule m_MasterSchedule = new MasterSchedule();
                    m_MasterSchedule.LoadSerialization(node.OuterXml);
                    this.Add(m_MasterSchedule);
                }
                masterschedulePropertyNodes = null;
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
            xmlNodeWriter1.WriteStartElement("masterschedulelist");
            // Version must be written before the child elements, because attributes cannot follow
            // element content.
            xmlNodeWriter1.WriteAttributeString("Version", m_BaseSerialization.Version.ToString());

            PropertyInfo[] infolistproperties = this.GetType().GetProperties();
            m_BaseSerialization.GetSerialization(xmlNodeWriter1, this.GetType(), this, infolistproperties);

            xmlNodeWriter1.WriteStartElement("masterschedules", null);
            foreach (MasterSchedule m_MasterSchedule in this)
            {
                m_MasterSchedule.GetSerialization(xmlNodeWriter1);

            }
            xmlNodeWriter1.WriteEndElement();
            xmlNodeWriter1.WriteEndElement();

            // The writer is flushed and closed before ToString so that the buffered XML is in the
            // StringBuilder.
            xmlNodeWriter1.Flush();
            xmlNodeWriter1.Close();

            m_BaseSerialization = null;
            return sb1.ToString();
        }

    }

}
