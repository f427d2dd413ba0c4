/*
 * Extends a task definition with its placement in a workflow and turns it into a scheduled item.
 * The placement covers the workflow, group and step IDs, a start day, a working length plus
 * unavailable days, buffer days, a display row, notes, a required flag, and lists of parent and
 * child task IDs. EndDay and DeadlineDay are computed from these numbers, and setting DeadlineDay
 * works by adjusting BufferDays. Both serializations nest the Task part. In XML, a Task element
 * sits inside the WorkflowTask element. In binary, the base fields follow this class's version
 * number and precede its own fields, with the shared reader kept open between the two.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowTask: Task
    {
        #region Constants
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Member Variables
        private int m_iWorkflowID;
        private int m_iGroupID;
        private int m_iStep;
        private int m_iStartDay;
        private int m_iLength;
        private int m_iBufferDays;
        private int m_iRow;
        private string m_sNotes;
        private bool m_bRequired;
        /// <summary>
        /// Holds task IDs only, not task objects. WorkflowTaskList.CalculateDeadline resolves child
        /// IDs against the list that contains this task.
        /// </summary>
        private List<int> m_alParentTasks;
        private List<int> m_alChildTasks;
        private int m_iUnavailableDays;
        #endregion

        #region Constructors

        /// <summary>
        /// The parameterless path builds a default Task and copies from it. The result is a "New
        /// Task" with workflow, group and step all 0 and Required true.
        /// </summary>
        public WorkflowTask()
            : this(new Task())
        {
        }

        public WorkflowTask(Task task)
            : this(task, 0, 0, 0)
        {
        }

        /// <summary>
        /// The base(task) call runs Task's copy constructor, so the Task fields are copied from
        /// task rather than referenced. Required starts false only for StartEngineering tasks and
        /// true for every other type. Both ID lists start empty.
        /// </summary>
        public WorkflowTask(Task task, int workflowID, int group, int step)
            : base(task)
        {
            m_iWorkflowID = workflowID;
            m_iGroupID = group;
            m_iStep = step;
            m_sNotes = "";
            if (task.Type == TaskTypes.StartEngineering)
                m_bRequired = false;
            else
                m_bRequired = true; //Default
            m_alParentTasks = new List<int>();
            m_alChildTasks = new List<int>();
        }

        /// <summary>
        /// Chains through the Task-copying constructor and then copies the scheduling fields. The
        /// parent and child IDs are added into the new lists, so the copy does not share list
        /// objects with oOther.
        /// </summary>
        public WorkflowTask(WorkflowTask oOther)
            : this(oOther, oOther.WorkflowID, oOther.GroupID, oOther.Step)
        {
            StartDay = oOther.StartDay;
            Length = oOther.Length;
            BufferDays = oOther.BufferDays;
            Row = oOther.Row;
            Notes = oOther.Notes;
            Required = oOther.Required;
            UnavailableDays = oOther.UnavailableDays;
            ChildTasks.AddRange(oOther.ChildTasks);
            ParentTasks.AddRange(oOther.ParentTasks);
        }
        #endregion

        #region Methods

        public WorkflowTask Clone()
        {
            return new WorkflowTask(this);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Size = Length + unavailable days - not including buffer days.
        /// </summary>
        public int Size
        {
            // Counts calendar days occupied without buffer. With Length 3 and UnavailableDays 1,
            // Size is 4.
            get { return m_iLength + m_iUnavailableDays; }
        }

        /// <summary>
        /// UnavailableDays during this task
        /// </summary>
        public int UnavailableDays
        {
            get { return m_iUnavailableDays; }
            set { m_iUnavailableDays = value; }
        }

        public int WorkflowID
        {
            get { return m_iWorkflowID; }
            set { m_iWorkflowID = value; }
        }

        public int GroupID
        {
            get { return m_iGroupID; }
            set { m_iGroupID = value; }
        }

        public int Step
        {
            get { return m_iStep; }
            set { m_iStep = value; }
        }

        public int StartDay
        {
            get { return m_iStartDay; }
            set { m_iStartDay = value; }
        }

        public int Length
        {
            get { return m_iLength; }
            set { m_iLength = value; }
        }

        public int BufferDays
        {
            get { return m_iBufferDays; }
            set { m_iBufferDays = value; }
        }

        public int Row
        {
            get { return m_iRow; }
            set { m_iRow = value; }
        }

        public string Notes
        {
            get { return m_sNotes; }
            set { m_sNotes = value; }
        }

        public bool Required
        {
            get { return m_bRequired; }
            set { m_bRequired = value; }
        }

        public List<int> ParentTasks
        {
            // Returns the live list, so callers edit the task's links in place. There is no
            // setter, but a binary load replaces the list object.
            get { return m_alParentTasks; }
        }

        public List<int> ChildTasks
        {
            get { return m_alChildTasks; }
        }

        public int EndDay
        {
            // This is the inclusive last working day, equal to StartDay + Size − 1. With StartDay
            // 10, Length 3 and UnavailableDays 1, EndDay is 10 + 3 + 1 − 1 = 13.
            get { return (StartDay + Length + UnavailableDays - 1); }
        }

        /// <summary>
        /// Reading adds BufferDays to EndDay. Writing stores only the difference in BufferDays:
        /// with EndDay 13, setting DeadlineDay to 15 makes BufferDays 2. A value below EndDay gives
        /// negative BufferDays. Changing StartDay, Length or UnavailableDays afterwards shifts the
        /// deadline with them.
        /// </summary>
        public int DeadlineDay
        {
            get { return EndDay + BufferDays; }
            set { BufferDays = value - EndDay; }
        }
        #endregion

        #region Serializing

        /// <summary>
        /// This hides Task.GetSerialization rather than overriding it, so the static type of the
        /// reference decides which version runs. The base Task element is inserted raw first. The
        /// remaining fields follow as siblings, including ParentTasks and ChildTasks wrappers
        /// holding one element per ID.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            IFormatProvider iFormat = CultureInfo.InvariantCulture;

            wWriter.WriteStartElement("WorkflowTask");

            //Do Base
            wWriter.WriteRaw(base.GetSerialization());

            wWriter.WriteStartElement("WorkflowID");
            wWriter.WriteString(WorkflowID.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("GroupID");
            wWriter.WriteString(GroupID.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("Step");
            wWriter.WriteString(Step.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("StartDay");
            wWriter.WriteString(StartDay.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("Length");
            wWriter.WriteString(Length.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("BufferDays");
            wWriter.WriteString(BufferDays.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("Row");
            wWriter.WriteString(Row.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("Notes");
            wWriter.WriteString(Notes);
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("Required");
            wWriter.WriteString(Required.ToString());
            wWriter.WriteEndElement();
           
            wWriter.WriteStartElement("ParentTasks");
            foreach (int iID in m_alParentTasks)
            {
                wWriter.WriteStartElement("ParentTask");
                wWriter.WriteString(iID.ToString(iFormat));
                wWriter.WriteEndElement();
            }
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("ChildTasks");
            foreach (int iID in m_alChildTasks)
            {
                wWriter.WriteStartElement("ChildTask");
                wWriter.WriteString(iID.ToString(iFormat));
                wWriter.WriteEndElement();
            }
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("UnavailableDays");
            wWriter.WriteString(UnavailableDays.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteEndElement();
            wWriter.Flush();
            wWriter.Close();

            return sbXML.ToString();
        }


        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement as XmlNode);
        }

        /// <summary>
        /// Expects the nested Task element that GetSerialization writes and hands it to the base
        /// loader before reading this class's fields. Scheduling fields that are missing or
        /// unparsable keep their current values.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode oNode;
            IFormatProvider iFormat = CultureInfo.InvariantCulture;

            oNode = node.SelectSingleNode("Task");
            base.LoadSerialization(oNode);

            oNode = node.SelectSingleNode("WorkflowID");
            int workflowID;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out workflowID))
            {
                WorkflowID = workflowID;
            }

            oNode = node.SelectSingleNode("GroupID");
            int groupID;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out groupID))
            {
                GroupID = groupID;
            }

            oNode = node.SelectSingleNode("Step");
            int step;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out step))
            {
                Step = step;
            }

            oNode = node.SelectSingleNode("StartDay");
            int startDay;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out startDay))
            {
                StartDay = startDay;
            }

            oNode = node.SelectSingleNode("Length");
            int length;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out length))
            {
                Length = length;
            }

            oNode = node.SelectSingleNode("BufferDays");
            int bufferDays;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out bufferDays))
            {
                BufferDays = bufferDays;
            }

            oNode = node.SelectSingleNode("Row");
            int row;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out row))
            {
                Row = row;
            }

            oNode = node.SelectSingleNode("Notes");
            if (oNode != null)
            {
                Notes = oNode.InnerText.ToString().Trim();
            }

            oNode = node.SelectSingleNode("Required");
            bool required;
            if (oNode != null && bool.TryParse(oNode.InnerText, out required))
            {
                Required = required;
            }


            // Unlike the scalar fields, both ID lists are cleared even when their element is
            // missing. A load therefore never keeps old links, and a child whose text is not an
            // integer is skipped.
            m_alParentTasks.Clear();
            oNode = node.SelectSingleNode("ParentTasks");
            if (oNode != null)
            {
                foreach (XmlNode oChildNode in oNode.ChildNodes)
                {
                    int iValue;
                    if (int.TryParse(oChildNode.InnerText, NumberStyles.Integer, iFormat, out iValue))
                    {
                        m_alParentTasks.Add(iValue);
                    }
                }
            }

            m_alChildTasks.Clear();
            oNode = node.SelectSingleNode("ChildTasks");
            if (oNode != null)
            {
                foreach (XmlNode oChildNode in oNode.ChildNodes)
                {
                    int iValue;
                    if (int.TryParse(oChildNode.InnerText, NumberStyles.Integer, iFormat, out iValue))
                    {
                        m_alChildTasks.Add(iValue);
                    }
                }
            }

            oNode = node.SelectSingleNode("UnavailableDays");
            int unavailable;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out unavailable))
            {
                UnavailableDays = unavailable;
            }
        }
        #endregion

        #region Binary Serialization

        /// <summary>
        /// Stream layout is this class's version, then the whole Task block including its own
        /// version, then the fields below. Passing true to the base is the same flag the base
        /// reader side uses to keep the stream open.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized((short)m_iBinarySerializeVersion);

            //Do Base
            base.GetBinarySerialization(writer, true);

            writer.WriteOptimized(this.m_iWorkflowID);
            writer.WriteOptimized(this.m_iGroupID);
            writer.WriteOptimized(this.m_iStep);
            writer.WriteOptimized(this.m_iStartDay);
            writer.WriteOptimized(this.m_iLength);
            writer.WriteOptimized(this.m_iBufferDays);
            writer.WriteOptimized(this.m_iRow);
            writer.WriteOptimized(this.m_sNotes);
            writer.Write(this.m_bRequired);
            writer.WriteOptimized(m_iUnavailableDays);
            writer.Write<int>(this.m_alParentTasks);
            writer.Write<int>(this.m_alChildTasks);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }


        /// <summary>
        /// Reads this class's version, then lets Task read its block with the reader kept open,
        /// then reads fields in write order. The two ID lists are replaced with the lists the
        /// reader returns, not refilled.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            //Do Base
            base.LoadBinarySerialization(reader, true);

            this.m_iWorkflowID = reader.ReadOptimizedInt32();
            this.m_iGroupID = reader.ReadOptimizedInt32();
            this.m_iStep = reader.ReadOptimizedInt32();
            this.m_iStartDay = reader.ReadOptimizedInt32();
            this.m_iLength = reader.ReadOptimizedInt32();
            this.m_iBufferDays = reader.ReadOptimizedInt32();
            this.m_iRow = reader.ReadOptimizedInt32();
            this.m_sNotes = reader.ReadOptimizedString();
            this.m_bRequired = reader.ReadBoolean();
            this.m_iUnavailableDays = reader.ReadOptimizedInt32();
            this.m_alParentTasks = reader.ReadList<int>();
            this.m_alChildTasks = reader.ReadList<int>();

            if (CalledFromParent == false)
                reader.Close();
        }
        #endregion

        /// <summary>
        /// The QuoteWFTasks.Status values 121's workflow queries test, by their QuoteTaskStatuses value.
        /// </summary>
        public enum STATUS
        {
            CURRENT = QuoteTaskStatuses.NotStarted,
            OVERDUE = QuoteTaskStatuses.Overdue
        }
    }
}
