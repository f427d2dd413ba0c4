/*
 * Represents a master schedule entry, with its ID, name, sequence number and assembly status, plus
 * a typed list of entries; both round-trip through XML using the BaseSerialization helpers. Each
 * entry writes a masterscheduleinfo element into a writer supplied by the caller. The list wraps
 * entries in masterscheduleinfolist/masterscheduleinfos with a Version attribute. On load, the
 * list selects every entry element and hands its outer XML to a new instance. AssemblySequence
 * stores one of these lists inside its own XML.
 */
using System;
using System.Xml;
using System.Text;
using System.Reflection;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class MasterScheduleInfo : BaseSerialization
    {
        /// <summary>
        /// Sets a value only for an enum property typed AssemblyStatus, by parsing the stored text
        /// as an integer and casting it; nothing is set here for any other type. Non-numeric text
        /// makes Convert.ToInt32 throw FormatException.
        /// </summary>
        protected override void OnEventLoadSerialization(Object Object, Type ClassName, String PropertyType, String PropertyName, SerializationType eSerializationType, String Value)
        {
            if ((eSerializationType == SerializationType.Enum) &&
                (PropertyType == "ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus"))
            {
                PropertyInfo info = ClassName.GetProperty(PropertyName);
                info.SetValue(Object, (AssemblyStatus)Convert.ToInt32(Value), null);
            }
        }

        /// <summary>
        /// Leaves the writer open so the list can write every entry into one document.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            Type classType = this.GetType();
            oXmlTextWriter.WriteStartElement("masterscheduleinfo");
            PropertyInfo[] objectProperties = classType.GetProperties();
            // Write all of the properties out.
            base.GetSerialization(oXmlTextWriter, classType, this, objectProperties);
            oXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Returns nothing; the base loader's boolean result is not passed on to the caller.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            Type classType = this.GetType();
            // Get all of the properties available in this class.
            PropertyInfo[] objectProperties = classType.GetProperties();
            // Load up all of the prperties that match the property definition in the XML file.
            base.LoadSerialization(sXml, classType, this, objectProperties);
        }

        /// <summary>
        /// Status starts at NotStarted, SequenceNumber at -1 and Name at null, so ToString on a new
        /// instance returns null.
        /// </summary>
        public MasterScheduleInfo()
        {
            this.MasterScheduleID = 0;
            this.Name = null;
            this.SequenceNumber = -1;
            this.Status = AssemblyStatus.NotStarted;
        }

        public override string ToString()
        {
            return this.Name;
        }

        /// <summary>
        /// Copies the four data properties; passing null throws NullReferenceException.
        /// </summary>
        public MasterScheduleInfo(MasterScheduleInfo schedule)
        {
            this.MasterScheduleID = schedule.MasterScheduleID;
            this.Name = schedule.Name;
            this.SequenceNumber = schedule.SequenceNumber;
            this.Status = schedule.Status;
        }

        public int MasterScheduleID { get; set;}
        public string Name { get; set; }
        public int SequenceNumber { get; set; }
        public AssemblyStatus Status { get; set; }

    }
    public class MasterScheduleInfoList : List<MasterScheduleInfo>
    {
        #region Loading and Saving
        /// <summary>
        /// Created at the start of each load or save and set back to null at its end.
        /// </summary>
        private BaseSerialization m_oBaseSerialization = null;

        #region Public class accessors.
        /// <summary>
        /// Hides the List indexer with the same element type, so the cast does nothing.
        /// </summary>
        [Serialization(false)]
        new public MasterScheduleInfo this[int index]
        {
            get { return (MasterScheduleInfo)base[index]; }
            set { base[index] = value; }
        }
        #endregion Public class accessors.


        public void LoadSerialization(string sXML)
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }

            Type classType = this.GetType();
            PropertyInfo[] classProperties = classType.GetProperties();
            // Loading proceeds only when the base loader returns true; otherwise the list keeps
            // its current items.
            if (m_oBaseSerialization.LoadSerialization(sXML, classType, this, classProperties) == true)
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(sXML);

                // The descendant path finds entries at any depth, which lets AssemblySequence pass
                // the inner XML of its wrapper, where masterscheduleinfolist is the root.
                XmlNodeList nl = xmlDoc.SelectNodes("//masterscheduleinfolist/masterscheduleinfos/masterscheduleinfo");

                this.Clear();

                for (int i = 0; i < nl.Count; i++)
                {
                    XmlNode node = nl[i];

                    MasterScheduleInfo msinfo = new MasterScheduleInfo();
                    msinfo.LoadSerialization(node.OuterXml);

                    this.Add(msinfo);
                }

                nl = null;
            }

            m_oBaseSerialization = null;
        }

        public string GetSerialization()
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }

            StringBuilder sbXmlData = new StringBuilder();
            XmlWriter oXmlTextWriter;
            oXmlTextWriter = XmlWriter.Create(sbXmlData, XmlSettingHelper.GetSettings());


            oXmlTextWriter.WriteStartElement("masterscheduleinfolist");
            // The version attribute is written before any child element, since attributes must
            // precede content.
            oXmlTextWriter.WriteAttributeString("Version", m_oBaseSerialization.Version.ToString());

            Type classType = this.GetType();
            PropertyInfo[] objectProperties = classType.GetProperties();
            m_oBaseSerialization.GetSerialization(oXmlTextWriter, classType, this, objectProperties);

            oXmlTextWriter.WriteStartElement("masterscheduleinfos", null);
            foreach (MasterScheduleInfo msinfo in this)
            {
                msinfo.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            m_oBaseSerialization = null;
            return sbXmlData.ToString();
        }
        #endregion Loading and Saving
    }


}
