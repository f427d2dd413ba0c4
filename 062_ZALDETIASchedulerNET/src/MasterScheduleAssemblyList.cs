/*
 * Serializes a list of MasterScheduleAssembly items, plus one extra MasterScheduleAssembly held in
 * oMasterScheduleAssembly, as a masterscheduleassemblylist element with a Version attribute and
 * reflected properties. The items go under masterscheduleassemblys and the extra object under
 * masterscheduleassemblyproperty. Loading reverses this: it hands each item's outer XML, and the
 * property element's inner XML, to MasterScheduleAssembly.LoadSerialization, which needs
 * masterscheduleassembly as its root. A BaseSerialization helper lives only for the length of each
 * call.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Reflection;
using System.Xml;

namespace ZALDETIA.SchedulerNET
{
    public class MasterScheduleAssemblyList : List<MasterScheduleAssembly>
    {

        /// <summary>
        /// Kept apart from the list items. It is created in the constructor, so it is written out
        /// by default.
        /// </summary>
        private MasterScheduleAssembly m_oMasterScheduleAssembly;

        public MasterScheduleAssembly oMasterScheduleAssembly
        {
            get { return m_oMasterScheduleAssembly; }
            set { m_oMasterScheduleAssembly = value; }
        }

        public MasterScheduleAssemblyList()
        {
            m_oMasterScheduleAssembly = new MasterScheduleAssembly();
        }

        private BaseSerialization m_BaseSerialization;

        public void LoadSerialization(string sXML)
        {
            if (null == m_BaseSerialization)
            {
                m_BaseSerialization = new BaseSerialization();
            }

            PropertyInfo[] infolistproperties = this.GetType().GetProperties();
            // Nothing changes, not even the list contents, unless the base load of this list's
            // properties succeeds.
            if (m_BaseSerialization.LoadSerialization(sXML, this.GetType(), this, infolistproperties))
            {
                XmlDocument hXmlDocument = new XmlDocument();
                hXmlDocument.XmlResolver = null;
                hXmlDocument.LoadXml(sXML);
                XmlNodeList masterScheduleAssemblyNodes = (XmlNodeList)hXmlDocument.SelectNodes("//masterscheduleassemblylist/masterscheduleassemblys/masterscheduleassembly");

                // Clearing first makes a successful load replace the items instead of adding to
                // them.
                Clear();

                for (int i = 0; i < masterScheduleAssemblyNodes.Count; i++)
                {
                    XmlNode node = masterScheduleAssemblyNodes[i];
                    MasterScheduleAssembly m_MasterScheduleAssembly = new MasterScheduleAssembly();
                    // OuterXml keeps the masterscheduleassembly element itself, which the item's
                    // loader expects as its document root.
                    m_MasterScheduleAssembly.LoadSerialization(node.OuterXml);
                    this.Add(m_MasterScheduleAssembly);
                }

                XmlNode hMasterScheduleAssemblyPropertyNode = hXmlDocument.SelectSingleNode("//masterscheduleassemblylist/masterscheduleassemblyproperty");
                // Without this element, the previous oMasterScheduleAssembly is kept.
                if (null != hMasterScheduleAssemblyPropertyNode)
                {
                    oMasterScheduleAssembly = new MasterScheduleAssembly();
                    oMasterScheduleAssembly.LoadSerialization(hMasterScheduleAssemblyPropertyNode.InnerXml);
                }
                
                masterScheduleAssemblyNodes = null;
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
            xmlNodeWriter1.WriteStartElement("masterscheduleassemblylist");
            xmlNodeWriter1.WriteAttributeString("Version", m_BaseSerialization.Version.ToString());

            PropertyInfo[] infolistproperties = this.GetType().GetProperties();
            m_BaseSerialization.GetSerialization(xmlNodeWriter1, this.GetType(), this, infolistproperties);

            xmlNodeWriter1.WriteStartElement("masterscheduleassemblys", null);
            foreach (MasterScheduleAssembly m_MasterScheduleAssembly in this)
            {
                m_MasterScheduleAssembly.GetSerialization(xmlNodeWriter1);
            }
            xmlNodeWriter1.WriteEndElement();

            // A null property writes no element, and a later load of that XML then keeps whatever
            // the loading list already had.
            if (null != oMasterScheduleAssembly)
            {
                xmlNodeWriter1.WriteStartElement("masterscheduleassemblyproperty", null);
                oMasterScheduleAssembly.GetSerialization(xmlNodeWriter1);
                xmlNodeWriter1.WriteEndElement();
            }

            xmlNodeWriter1.WriteEndElement();

            // Flush and Close push the buffered output into the StringBuilder before it is read.
            xmlNodeWriter1.Flush();
            xmlNodeWriter1.Close();

            m_BaseSerialization = null;
            return sb1.ToString();
        }


    }


}
