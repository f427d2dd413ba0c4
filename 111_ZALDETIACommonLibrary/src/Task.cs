/*
 * Holds one task definition and converts it to and from XML text and a versioned binary stream.
 * GetSerialization writes each property as a child element of a Task element. LoadSerialization
 * reads the same element names back and leaves a property unchanged when its element is missing,
 * and for most fields when its text does not parse. The binary pair writes and reads the fields in
 * one fixed order after a version number, so the two methods must always change together. Tasks
 * sort by Name through CompareTo, and Clone goes through the copy constructor.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class Task : WELLERIABinarySerialization, IComparable<Task>
    {
        #region Constants
        /// <summary>
        /// Written first in every binary stream and compared on load. Any other value makes
        /// LoadBinarySerialization throw before a single field is read, so bump this whenever the
        /// binary field order or set changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Member Variables

        private int m_iTaskID;
        private string m_sName;
        private TaskTypes m_eType;
        private bool m_bJustForOneQuote;
        private string m_sDescription;
        private string m_sMessage;
        private bool m_bEmailGroup;

        #endregion

        #region Constructors

        /// <summary>
        /// A new task starts with ID 0, the name "New Task", a CustomMessage type, empty text, both
        /// flags false, appointment type 0 and the Incomplete email status.
        /// </summary>
        public Task()
        {
            m_iTaskID = 0;
            m_sName = "New Task";
            m_eType = TaskTypes.CustomMessage;
            m_bJustForOneQuote = false;
            m_sDescription = "";
            m_sMessage = "";
            m_bEmailGroup = false;
            AppointmentType = 0;
            EmailOnStatus = QuoteTaskStatuses.Incomplete;
        }

        /// <summary>
        /// Copies the nine stored values from oOther, so oOther must not be null. Altered is not
        /// copied and stays false on the new object.
        /// </summary>
        public Task(Task oOther)
        {
            TaskID = oOther.TaskID;
            Name = oOther.Name;
            Type = oOther.Type;
            JustForOneQuote = oOther.JustForOneQuote;
            Description = oOther.Description;
            Message = oOther.Message;
            m_bEmailGroup = oOther.EmailGroup;
            AppointmentType = oOther.AppointmentType;
            EmailOnStatus = oOther.EmailOnStatus;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Orders by Name alone using string.CompareTo, which compares by the current culture. Two
        /// tasks with equal names compare as 0 whatever their IDs.
        /// </summary>
        public int CompareTo(Task oOther)
        {
            return Name.CompareTo(oOther.Name);
        }


        public override string ToString()
        {
            return Name;
        }


        public Task Clone()
        {
            return new Task(this);
        }
        #endregion

        #region Properties
        public int TaskID
        {
            get { return m_iTaskID; }
            set { m_iTaskID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public TaskTypes Type
        {
            get { return m_eType; }
            set { m_eType = value; }
        }

        public bool JustForOneQuote
        {
            get { return m_bJustForOneQuote; }
            set { m_bJustForOneQuote = value; }
        }

        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        public string Message
        {
            get { return m_sMessage; }
            set { m_sMessage = value; }
        }

        public bool EmailGroup
        {
            get { return m_bEmailGroup; }
            set { m_bEmailGroup = value; }
        }

        public int AppointmentType { get; set; }

        public QuoteTaskStatuses EmailOnStatus { get; set; }


        #endregion

        /// <summary>
        /// Not written by either serialization and not set by any constructor, so it starts false
        /// on every newly built, cloned or loaded task.
        /// </summary>
        public bool Altered { get; set; }


        #region Serializing

        /// <summary>
        /// Numbers are written with the invariant culture and enums as their integer values.
        /// Booleans go out as bool.ToString text ("True"/"False"), which bool.TryParse reads back.
        /// The using block disposes the writer, so all output is in sbXML before it is returned.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            using (XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                IFormatProvider iFormat = CultureInfo.InvariantCulture;

                wWriter.WriteStartElement("Task");

                wWriter.WriteStartElement("TaskID");
                wWriter.WriteString(TaskID.ToString(iFormat));
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("Name");
                wWriter.WriteString(Name);
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("Type");
                // Convert.ToInt32 yields the enum's underlying number. A value that matches no
                // named member is still written as that number.
                wWriter.WriteString(Convert.ToInt32(Type).ToString());
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("JustForOneQuote");
                wWriter.WriteString(JustForOneQuote.ToString());
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("Description");
                wWriter.WriteString(Description);
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("Message");
                wWriter.WriteString(Message);
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("EmailGroup");
                wWriter.WriteString(EmailGroup.ToString());
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("AppointmentType");
                wWriter.WriteString(AppointmentType.ToString(iFormat));
                wWriter.WriteEndElement();

                wWriter.WriteStartElement("EmailOnStatus");
                wWriter.WriteString(Convert.ToInt32(EmailOnStatus).ToString());
                wWriter.WriteEndElement();

                wWriter.WriteEndElement();
                wWriter.Flush();
            }

            return sbXML.ToString();
        }


        /// <summary>
        /// Parses the whole string and passes its root element, expected to be the Task element, to
        /// the node overload.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement as XmlNode);
        }

        /// <summary>
        /// Reads child elements of node by name. A missing element leaves the current value in
        /// place, so loading into an existing task only overwrites the fields present.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode oNode;
            IFormatProvider iFormat = CultureInfo.InvariantCulture;

            oNode = node.SelectSingleNode("TaskID");
            int taskId;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out taskId))
            {
                TaskID = taskId;
            }

            oNode = node.SelectSingleNode("Name");
            if (oNode != null)
            {
                Name = oNode.InnerText;
            }

            // Accepts either the numeric form that GetSerialization writes or an enum member name.
            // A name that matches no member makes Enum.Parse throw.
            oNode = node.SelectSingleNode("Type");
            int type;
            if (oNode != null)
            {
                if (int.TryParse(oNode.InnerText, out type))
                {
                    Type = (TaskTypes)type;
                }
                else
                {
                    Type = (TaskTypes)Enum.Parse(typeof(TaskTypes), oNode.InnerText);
                }
            }

            oNode = node.SelectSingleNode("JustForOneQuote");
            bool bJustForOne;
            if (oNode != null && bool.TryParse(oNode.InnerText, out bJustForOne))
            {
                JustForOneQuote = bJustForOne;
            }

            oNode = node.SelectSingleNode("Description");
            if (oNode != null)
            {
                Description = oNode.InnerText;
            }

            oNode = node.SelectSingleNode("Message");
            if (oNode != null)
            {
                Message = oNode.InnerText;
            }

            oNode = node.SelectSingleNode("EmailGroup");
            bool bEmailGroup;
            if (oNode != null && bool.TryParse(oNode.InnerText, out bEmailGroup))
            {
                EmailGroup = bEmailGroup;
            }

            // Unlike the fields above, this uses int.Parse, so non-numeric text here throws a
            // FormatException instead of being skipped.
            oNode = node.SelectSingleNode("AppointmentType");
            if (oNode != null)
            {
                AppointmentType = int.Parse(oNode.InnerText, iFormat);
            }

            oNode = node.SelectSingleNode("EmailOnStatus");
            if (oNode != null && int.TryParse(oNode.InnerText, out type))
            {
                EmailOnStatus = (QuoteTaskStatuses)type;
            }
        }
        #endregion

        #region Binary Serialization

        /// <summary>
        /// Field order here is the binary layout. LoadBinarySerialization must read the same types
        /// in the same order, so add new fields at matching positions in both methods.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized((short)m_iBinarySerializeVersion);
            writer.WriteOptimized(this.m_iTaskID);
            writer.WriteOptimized(this.m_sName);
            writer.WriteOptimized(Convert.ToInt32(m_eType));
            writer.Write(this.m_bJustForOneQuote);
            writer.WriteOptimized(this.m_sDescription);
            writer.WriteOptimized(this.m_sMessage);
            writer.Write(this.m_bEmailGroup);
            writer.WriteOptimized(AppointmentType);
            writer.WriteOptimized(Convert.ToInt32(EmailOnStatus));

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }


        /// <summary>
        /// Throws on a version mismatch, then reads fields in exactly the order
        /// GetBinarySerialization wrote them.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.m_iTaskID = reader.ReadOptimizedInt32();
            this.m_sName = reader.ReadOptimizedString();
            m_eType = (TaskTypes)reader.ReadOptimizedInt32();
            this.m_bJustForOneQuote = reader.ReadBoolean();
            this.m_sDescription = reader.ReadOptimizedString();
            this.m_sMessage = reader.ReadOptimizedString();
            this.m_bEmailGroup = reader.ReadBoolean();
            AppointmentType = reader.ReadOptimizedInt32();
            EmailOnStatus = (QuoteTaskStatuses)reader.ReadOptimizedInt32();

            // When CalledFromParent is true, for example when WorkflowTask loads its base part,
            // the reader is left open so the caller can keep reading its own fields from the same
            // stream.
            if (CalledFromParent == false)
                reader.Close();
        }
        #endregion
    }
}
