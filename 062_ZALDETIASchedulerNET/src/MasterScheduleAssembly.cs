/*
 * Groups a Batch, a MasterSchedule and an AssemblySequencesList and moves them to and from a
 * masterscheduleassembly XML element. Scalar properties use the reflection helpers of the base
 * class. Each of the three objects is handled by hand as its own child element, whose content is
 * that object's XML. Loading looks up each child by an absolute path, so the given XML must have
 * masterscheduleassembly as its document root. Any absent child leaves the current value in place.
 */
using System.Xml;
using System.Reflection;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    public class MasterScheduleAssembly : ZALDETIA.CommonLibrary.BaseSerialization
    {
        private Batch m_oBatchObj;
        private MasterSchedule m_MasterScheduleObj;
        private AssemblySequencesList m_AssemblySequencesObj;

        /// <summary>
        /// These three objects are stored as child elements by the two methods below, not as plain
        /// properties.
        /// </summary>
        [ZALDETIA.CommonLibrary.Serialization(false)]
        public Batch BatchObj
        {
            get { return m_oBatchObj; }
            set { m_oBatchObj = value; }
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public ZALDETIA.SchedulerNET.AssemblySequencesList AssemblySequencesObj
        {
            get { return m_AssemblySequencesObj; }
            set { m_AssemblySequencesObj = value; }
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public MasterSchedule MasterScheduleObj
        {
            get { return m_MasterScheduleObj; }
            set { m_MasterScheduleObj = value; }
        }


        /// <summary>
        /// BatchObj and AssemblySequencesObj start as empty objects. MasterScheduleObj stays null
        /// until it is set or loaded, so by default GetSerialization leaves it out.
        /// </summary>
        public MasterScheduleAssembly()
        {
            AssemblySequencesObj = new AssemblySequencesList();
            m_oBatchObj = new Batch();
        }

        public void LoadSerialization(string sXml)
        {

            PropertyInfo[] infoProperties = this.GetType().GetProperties();

            XmlDocument hXmlDocument = new XmlDocument();
            hXmlDocument.XmlResolver = null;
            hXmlDocument.LoadXml(sXml);
            XmlNode rootnode = hXmlDocument.DocumentElement;
            XmlNode Node;

            // Paths that start with / are evaluated from the document root. A root element with
            // any other name makes every lookup return null, so nothing is loaded.
            Node = rootnode.SelectSingleNode("/masterscheduleassembly");
            if (null != Node)
            {
                // Unlike the list classes, this does not check the result of the base load, so the
                // children below are read even if that load reports failure.
                this.LoadSerialization(Node.OuterXml,
                this.GetType(), this, infoProperties);
            }

            Node = rootnode.SelectSingleNode("/masterscheduleassembly/batchobj");
            if (null != Node)
            {
                BatchObj = new Batch();
                // InnerXml is the Batch XML that GetSerialization wrote raw, without the batchobj
                // wrapper.
                BatchObj.LoadSerialization(Node.InnerXml);
            }

            Node = rootnode.SelectSingleNode("/masterscheduleassembly/assemblysequencesobj");
            if (null != Node)
            {
                AssemblySequencesObj = new AssemblySequencesList();
                AssemblySequencesObj.LoadSerialization(Node.InnerXml);
            }

            Node = rootnode.SelectSingleNode("/masterscheduleassembly/masterscheduleobj");
            if (null != Node)
            {
                MasterScheduleObj = new MasterSchedule();
                MasterScheduleObj.LoadSerialization(Node.InnerXml);
            }

            hXmlDocument = null;

        }

        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("masterscheduleassembly");
            PropertyInfo[] infoProperties = this.GetType().GetProperties();
            this.GetSerialization(oXmlTextWriter, this.GetType(), this, infoProperties);

            if (null != BatchObj)
            {
                oXmlTextWriter.WriteStartElement("batchobj");
                // WriteRaw copies the child XML unescaped; LoadSerialization reads it back through
                // the wrapper element's InnerXml.
                oXmlTextWriter.WriteRaw(BatchObj.GetSerialization());
                oXmlTextWriter.WriteEndElement();
            }

            if (null != AssemblySequencesObj)
            {
                oXmlTextWriter.WriteStartElement("assemblysequencesobj");
                oXmlTextWriter.WriteRaw(AssemblySequencesObj.GetSerialization());
                oXmlTextWriter.WriteEndElement();
            }

            if (null != MasterScheduleObj)
            {
                oXmlTextWriter.WriteStartElement("masterscheduleobj");
                // Unlike the other two objects, MasterSchedule writes straight into this writer
                // instead of returning a string.
                MasterScheduleObj.GetSerialization(oXmlTextWriter);
                oXmlTextWriter.WriteEndElement();
            }

            oXmlTextWriter.WriteEndElement();
        }
    }
}
