/*
 * Reads and writes one assembly sequence as an assemblysequencearray XML element. Scalar
 * properties go through the reflection-based load and write helpers of the BaseSerialization base
 * class, with an override that turns numeric AssemblyStatus text back into the enum. The nested
 * AssemblyInstructionList is handled by hand as an assemblysequencearrayassemblyinstruction child
 * that holds that list's own XML. GetSerialization and LoadSerialization work as a pair, so the
 * element names in both must stay in step.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary;
namespace ZALDETIA.SchedulerNET
{
    public class AssemblySequenceArray:ZALDETIA.CommonLibrary.BaseSerialization
    {
        private int m_SequenceNumber;
        private AssemblyStatus m_AssemblyStatus;
        /// <summary>
        /// Created in the constructor, so AssemblyInstructions starts non-null until it is replaced
        /// by a caller or by LoadSerialization.
        /// </summary>
        private AssemblyInstructionList m_AssemblyInstructions;
        private int m_iAssemblySequenceID;
        private int m_iMasterScheduleID;
        private int m_iWorkOrderID;

        public int ParentAssemblyInstanceID
        { get; set; }

        private string m_WorkOrderNumber = string.Empty;

        public AssemblySequenceArray()
        {
            m_AssemblyInstructions = new AssemblyInstructionList();
        }

        public AssemblyStatus AssemblyStatus
        {
            get { return m_AssemblyStatus; }
            set { m_AssemblyStatus = value; }
        }

        /// <summary>
        /// Sets enum-typed properties while loading. It acts only when the declared type name is
        /// exactly the AssemblyStatus full name: it parses the text as an integer and casts it, so
        /// a Value of "2" becomes (AssemblyStatus)2. Other types fall through untouched.
        /// Non-numeric text throws FormatException. A number with no matching member is stored
        /// as-is, because enum casts do not check.
        /// </summary>
        protected override void OnEventLoadSerialization(object Object, Type ClassName, string PropertyType, string PropertyName, SerializationType eSerializationType, string Value)
        {
            switch (eSerializationType)
            {
                case SerializationType.EnumType:
                    switch (PropertyType)
                    {
                        case "ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus":
                            ClassName.GetProperty(PropertyName).SetValue(Object, (AssemblyStatus)Convert.ToInt32(Value), null);                  
                            break;
                     
                    }
                    break;
                
            }
        }

        public int SequenceNumber
        {
            get { return m_SequenceNumber; }
            set { m_SequenceNumber = value; }
        }

        public string WorkOrderNumber
        {
            get { return m_WorkOrderNumber; }
            set { m_WorkOrderNumber = value; }
        }

        public int MasterScheduleID
        {
            get { return m_iMasterScheduleID; }
            set { m_iMasterScheduleID = value; }
        }

        public int AssemblySequenceID
        {
            get { return m_iAssemblySequenceID; }
            set { m_iAssemblySequenceID = value; }
        }

        public int WorkOrderID
        {
            get { return m_iWorkOrderID; }
            set { m_iWorkOrderID = value; }
        }

        /// <summary>
        /// Serialized by hand in LoadSerialization and GetSerialization below, rather than as a
        /// plain property.
        /// </summary>
        [ZALDETIA.CommonLibrary.Serialization(false)]
        public ZALDETIA.CommonLibrary.Scheduling.AssemblyInstructionList AssemblyInstructions
        {
            get { return m_AssemblyInstructions; }
            set { m_AssemblyInstructions = value; }
        }

        public void LoadSerialization(string sXml)
        {
            System.Reflection.PropertyInfo[] infoProperties = this.GetType().GetProperties();
            // The nested list is parsed only when the base load of the scalar properties reports
            // success.
            if (this.LoadSerialization(sXml,
                this.GetType(), this, infoProperties))
            {
                XmlDocument doc = new XmlDocument();
                XmlNode node = null;

                // A null resolver keeps the XmlDocument from fetching external resources, such as
                // DTDs, that the input refers to.
                doc.XmlResolver = null;
                doc.LoadXml(sXml);
                XmlNodeList AssemblyInstructionNode = doc.SelectNodes("//assemblysequencearray/assemblysequencearrayassemblyinstruction");
                // Each matching node builds a fresh list and replaces AssemblyInstructions, so
                // when several nodes are present the last one wins. When none is present, the list
                // held before the call stays.
                for (int i = 0; i < AssemblyInstructionNode.Count; i++)
                {
                    node = AssemblyInstructionNode[i];
                    ZALDETIA.CommonLibrary.Scheduling.AssemblyInstructionList m_AssemblyInstructions = new ZALDETIA.CommonLibrary.Scheduling.AssemblyInstructionList();
                    m_AssemblyInstructions.LoadSerialization(node);
                    this.AssemblyInstructions = m_AssemblyInstructions;
                }
                AssemblyInstructionNode = null;
                doc = null;
            }

        }

        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("assemblysequencearray");
            System.Reflection.PropertyInfo[] infoProperties = this.GetType().GetProperties();
            this.GetSerialization(oXmlTextWriter, this.GetType(), this, infoProperties);

            // A null list writes no child element, and loading that XML later keeps whatever list
            // the object already had.
            if (null != this.AssemblyInstructions)
            {
                oXmlTextWriter.WriteStartElement("assemblysequencearrayassemblyinstruction", null);
                // WriteRaw inserts the list's XML string unescaped, so that string must be
                // well-formed on its own for the result to parse.
                oXmlTextWriter.WriteRaw(this.AssemblyInstructions.GetSerialization());
                oXmlTextWriter.WriteEndElement();
            }
            oXmlTextWriter.WriteEndElement();
        }
    }
}
