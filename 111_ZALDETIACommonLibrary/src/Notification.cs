/*
 * Models one schedule-change notice about a task on a quote, and the nested notices it set off, as
 * a tree of child lists. Constructors and Clone give a notification its identity and task links.
 * ToString and ActionString turn the action into text for display. Two serialization pairs, XML
 * and optimized binary, must write and read fields in the same order. Both loaders then look up
 * the real task objects in a supplied QuoteTaskList, matching either the task's Instance number or
 * its SerializationGuid.
 */
using System;
using System.Text;
using WeltaRia.WebCommon;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A node in a notification tree: each instance holds its own children in NotificationList, and
    /// a child points back through ParentID.
    /// </summary>
    public class Notification : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first by GetBinarySerialization; both binary loaders throw if the stored value
        /// differs, so change it whenever the binary field order changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        private Guid m_gID;
        private Guid m_gParentID;
        /// <summary>
        /// Never null after construction: a missing task is replaced by a new, empty QuoteTask so
        /// Instance can be read without checks.
        /// </summary>
        private QuoteTask m_oTriggeringTask;
        private QuoteTask m_oAffectedTask;
        private NotificationActions m_eAction;
        private DateTime m_dtOldDate;
        private DateTime m_dtTargetDate;
        private Guid m_gQuoteID;
        private NotificationList m_alChildNotes;
        private string m_sTaskName;
        private string m_sQuoteNumber;

        /// <summary>
        /// Exposed as UnavailableDays. Neither serializer writes it, so a reloaded notification
        /// starts at 0 here.
        /// </summary>
        private int m_iUnreachableDaysAdded;

        /// <summary>
        /// Creates an empty notification.
        /// </summary>
        public Notification()
            : this(Guid.Empty, "", null, null, "", NotificationActions.MoveTask, DateTime.MinValue, DateTime.MinValue)
        { }

        /// <summary>
        /// Overridden constructor accepting values for individual components, not all of them.
        /// <para>Calls the second constructor and passes null for the triggering task.</para>
        /// </summary>
        /// <param name="quote">The unique identifier of the quote.</param>
        /// <param name="oAffectedTask">The primary task that is affected.</param>
        /// <param name="taskName">The task's name.</param>
        /// <param name="field">The action to take.</param>
        /// <param name="oldDate">The previous value for the date.</param>
        /// <param name="targetDate">The target date.</param>
        public Notification(Guid quote, string quoteNumber, QuoteTask oAffectedTask, string taskName, NotificationActions field, DateTime oldDate, DateTime targetDate)
            : this(quote, quoteNumber, null, oAffectedTask, taskName, field, oldDate, targetDate)
        { }

        /// <summary>
        /// Full-parameter constructor.
        /// </summary>
        /// <param name="quote">The unique identifier of the quote.</param>
        /// <param name="oTriggeringTask">The task that alerted the notification, like a moved link in the precedent chain.</param>
        /// <param name="oAffectedTask">The primary task that is affected.</param>
        /// <param name="taskName">The task's name.</param>
        /// <param name="field">The action to take.</param>
        /// <param name="oldDate">The previous value for the date.</param>
        /// <param name="targetDate">The target date.</param>
        public Notification(Guid quote, string quoteNumber, QuoteTask oTriggeringTask, QuoteTask oAffectedTask, string taskName, NotificationActions field, DateTime oldDate, DateTime targetDate)
        {
            // An empty quote id (as from the parameterless constructor) leaves the notification id
            // empty too; any real quote gets a fresh Guid.
            if (quote == Guid.Empty)
                m_gID = Guid.Empty;
            else
                m_gID = Guid.NewGuid();
            m_gParentID = Guid.Empty;

            m_gQuoteID = quote;

            if (oAffectedTask == null)
                m_oAffectedTask = new QuoteTask();
            else
                m_oAffectedTask = oAffectedTask;

            if (oTriggeringTask == null)
                m_oTriggeringTask = new QuoteTask();
            else
                m_oTriggeringTask = oTriggeringTask;

            m_sTaskName = taskName;
            m_eAction = field;
            m_dtTargetDate = targetDate;
            m_dtOldDate = oldDate;

            // The child list's root is this notification's id, so building the tree collects
            // exactly the entries whose ParentID equals it.
            m_alChildNotes = new NotificationList(m_gID);

            m_sQuoteNumber = quoteNumber;
        }

        /// <summary>
        /// Provides a string representation of the notification.
        /// </summary>
        public override string ToString()
        {
            string s = "";
            switch (Action)
            {
                case NotificationActions.ChangeDeadline:
                    // Each case supplies the sentence start; an action value not listed here
                    // yields an empty prefix, but the date range below is still appended.
                    s += "The deadline of task '" + TaskName + "' has been changed ";
                    break;
                case NotificationActions.MoveEnd:
                    s += "The end date of task '" + TaskName + "' has been changed ";
                    break;
                case NotificationActions.MoveTask:
                    s += "The task '" + TaskName + "' has been moved ";
                    break;
                case NotificationActions.TaskDoneEarlier:
                    s += "The task '" + TaskName + "' has been completed early.  Its deadline has moved ";
                    break;
                case NotificationActions.TaskOverdue:
                    s += "The task '" + TaskName + "' is overdue.  Its deadline has moved ";
                    break;
                case NotificationActions.TaskBecomesUnreachable:
                    s += "The task '" + TaskName + "' is no longer valid ";
                    break;
            }
            if (Action != NotificationActions.TaskBecomesUnreachable)
            {
                // For MoveEnd the shown target adds UnavailableDays: TargetDate 10 March with 2
                // added days prints 12 March. Other actions print TargetDate unchanged.
                s += "from " + OldDate.ToShortDateString() + " to ";
                if (Action == NotificationActions.MoveEnd)
                    s += TargetDate.AddDays(UnavailableDays).ToShortDateString();
                else
                    s += TargetDate.ToShortDateString();
            }
            return s;
        }

        /// <summary>
        /// Created a duplicate notification with different reference Guids.
        /// </summary>
        public Notification Clone(Guid quoteID, string quoteNumber, Guid parentID)
        {
            // The constructor makes a new NotificationID when quoteID is not empty. Both task
            // references pass through, so the clone shares the same QuoteTask objects as the
            // source.
            Notification c = new Notification(quoteID, quoteNumber, TriggeringTask, AffectedTask, TaskName, Action, OldDate, TargetDate);
            c.ParentID = parentID;
            c.UnavailableDays = UnavailableDays;
            // Children are cloned with the new notification's id as their parent, so the copied
            // subtree stays linked to the copy and not to the source.
            c.NotificationList = NotificationList.Clone(quoteID, quoteNumber, c.NotificationID);
            return c;
        }

        /// <summary>
        /// Replaces placeholder task references with real tasks.
        /// </summary>
        public void UpdateTaskReferences(QuoteTaskList alTasks)
        {
            foreach (QuoteTask oTask in alTasks)
            {
                // Tasks match by Instance. Because of the else-if, a task equal to the affected
                // one is never also taken as the trigger. When several tasks match, the last one
                // in the list wins.
                if (oTask.Instance == AffectedTask.Instance)
                    AffectedTask = oTask;
                else if (oTask.Instance == TriggeringTask.Instance)
                    TriggeringTask = oTask;
            }
            // Recurses into the whole subtree so every nested notification points at the same task
            // objects.
            foreach (Notification oNote in NotificationList)
                oNote.UpdateTaskReferences(alTasks);
        }

        /// <summary>
        /// The number of days added by the System due to tasks being scheduled on unavailable days.
        /// </summary>
        public int UnavailableDays
        {
            get { return m_iUnreachableDaysAdded; }
            set { m_iUnreachableDaysAdded = value; }
        }

        /// <summary>
        /// The notification ID of the notification that precedes this one.
        /// </summary>
        public Guid ParentID
        {
            get { return m_gParentID; }
            set { m_gParentID = value; }
        }

        /// <summary>
        /// The notifications that require additional action because of this notification.
        /// </summary>
        public NotificationList NotificationList
        {
            get { return m_alChildNotes; }
            set { m_alChildNotes = value; }
        }

        /// <summary>
        /// The notification's unique identifier.
        /// </summary>
        public Guid NotificationID
        {
            get { return m_gID; }
            set { m_gID = value; }
        }

        /// <summary>
        /// The parent quote's identifier.
        /// </summary>
        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        /// <summary>
        /// The triggering task's identifier.
        /// </summary>
        public int TriggeringTaskID
        {
            // Reads and writes the Instance of the referenced task object itself, so setting it
            // changes that QuoteTask rather than swapping in another task.
            get { return m_oTriggeringTask.Instance; }
            set { m_oTriggeringTask.Instance = value; }
        }

        /// <summary>
        /// The afected task's identifier.
        /// </summary>
        public int AffectedTaskID
        {
            get { return m_oAffectedTask.Instance; }
            set { m_oAffectedTask.Instance = value; }
        }

        /// <summary>
        /// The task that triggered this notification.
        /// </summary>
        public QuoteTask TriggeringTask
        {
            get { return m_oTriggeringTask; }
            set { m_oTriggeringTask = value; }
        }

        /// <summary>
        /// The task that is affected by this notification.
        /// </summary>
        public QuoteTask AffectedTask
        {
            get { return m_oAffectedTask; }
            set { m_oAffectedTask = value; }
        }

        /// <summary>
        /// The name of the task.
        /// </summary>
        public string TaskName
        {
            get { return m_sTaskName; }
            set { m_sTaskName = value; }
        }

        /// <summary>
        /// The number of the quote.
        /// </summary>
        public string QuoteNumber
        {
            get { return m_sQuoteNumber; }
            set { m_sQuoteNumber = value; }
        }

        /// <summary>
        /// The action to take regarding this notification.
        /// </summary>
        public NotificationActions Action
        {
            get { return m_eAction; }
            set { m_eAction = value; }
        }

        /// <summary>
        /// The type of notification.
        /// </summary>
        public string ActionString
        {
            get
            {
                // Starts with the enum name, so an action without a case below still returns
                // readable text.
                string s = Action.ToString();
                switch (m_eAction)
                {
                    case NotificationActions.ChangeDeadline:
                        s = "Change deadline";
                        break;
                    case NotificationActions.MoveEnd:
                        s = "Move end of task";
                        break;
                    case NotificationActions.MoveTask:
                        s = "Move task";
                        break;
                    case NotificationActions.TaskDoneEarlier:
                        s = "Task finished early";
                        break;
                    case NotificationActions.TaskOverdue:
                        s = "Task is overdue";
                        break;
                    case NotificationActions.TaskBecomesUnreachable:
                        s = "Task is no longer valid";
                        break;
                }
                return s;
            }
        }

        /// <summary>
        /// The old date.
        /// </summary>
        public DateTime OldDate
        {
            get { return m_dtOldDate; }
            // The setter keeps only the date part. The constructors assign the field directly, so
            // a value passed there keeps its time of day.
            set { m_dtOldDate = value.Date; }
        }

        /// <summary>
        /// The destination date.
        /// </summary>
        public DateTime TargetDate
        {
            get { return m_dtTargetDate; }
            // Also drops the time of day; the constructors bypass this, as with OldDate.
            set { m_dtTargetDate = value.Date; }
        }

        /// <summary>
        /// Gets the xml serialization of the notification.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXml = new StringBuilder();
            // The settings come from XmlSettingHelper; the element is later embedded with WriteRaw
            // in a parent list's XML.
            XmlWriter sw = System.Xml.XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());
            // Invariant culture keeps numbers and dates readable on a machine with a different
            // locale; LoadSerialization parses with the same culture.
            IFormatProvider format = CultureInfo.InvariantCulture;
            sw.WriteStartElement("Notification");
            {
                sw.WriteStartElement("NotificationID");
                sw.WriteString(NotificationID.ToString());
                sw.WriteEndElement();

                sw.WriteStartElement("ParentID");
                sw.WriteString(ParentID.ToString());
                sw.WriteEndElement();

                sw.WriteStartElement("QuoteID");
                sw.WriteString(QuoteID.ToString());
                sw.WriteEndElement();

                sw.WriteStartElement("AffectedTask");
                sw.WriteString(AffectedTask.Instance.ToString(format));
                sw.WriteEndElement();
                // Instance 0 marks a task without an assigned number, so its SerializationGuid is
                // written too and the loader can still find it.
                if (AffectedTask.Instance == 0)
                {
                    sw.WriteStartElement("AffectedTaskGuid");
                    sw.WriteString(AffectedTask.SerializationGuid.ToString());
                    sw.WriteEndElement();
                }

                sw.WriteStartElement("TriggeringTask");
                sw.WriteString(TriggeringTask.Instance.ToString(format));
                sw.WriteEndElement();
                if (TriggeringTask.Instance == 0)
                {
                    sw.WriteStartElement("TriggeringTaskGuid");
                    sw.WriteString(TriggeringTask.SerializationGuid.ToString());
                    sw.WriteEndElement();
                }

                sw.WriteStartElement("TaskName");
                sw.WriteString(TaskName);
                sw.WriteEndElement();

                sw.WriteStartElement("QuoteNumber");
                sw.WriteString(QuoteNumber);
                sw.WriteEndElement();

                sw.WriteStartElement("Action");
                sw.WriteString(Action.ToString());
                sw.WriteEndElement();

                sw.WriteStartElement("TargetDate");
                // The date is written with its time part, which is always midnight if it was set
                // through the property.
                sw.WriteString(TargetDate.ToString(format));
                sw.WriteEndElement();

                sw.WriteStartElement("OldDate");
                sw.WriteString(OldDate.ToString(format));
                sw.WriteEndElement();

                // The child list writes its own root element, and this string is inserted without
                // escaping.
                sw.WriteRaw(NotificationList.GetSerialization());

            }
            sw.WriteEndElement();
            sw.Flush();
            sw.Close();

            return sbXml.ToString();
        }

        /// <summary>
        /// Reads the serialized xml into the current object.
        /// </summary>
        /// <param name="serialization">The xml representing the notification object.</param>
        /// <param name="alQuoteTasks">A list of tasks related to the notifications.</param>
        public void LoadSerialization(string serialization, QuoteTaskList alQuoteTasks)
        {
            XmlDocument tdXmlDoc = new XmlDocument();
            tdXmlDoc.LoadXml(serialization);

            // Parses the whole string first, so malformed XML throws before any field of this
            // object changes.
            LoadSerialization(tdXmlDoc.DocumentElement, alQuoteTasks);
        }

        /// <summary>
        /// Reads the serialized xml into the current object.
        /// </summary>
        /// <param name="node">The piece of xml representing the notification object.</param>
        /// <param name="alQuoteTasks">A list of tasks related to the notifications.</param>
        public void LoadSerialization(XmlNode node, QuoteTaskList alQuoteTasks)
        {
            XmlNode tNode;
            int iTriggerID = 0;
            int iAffectedID = 0;
            Guid gTriggerID = Guid.Empty;
            Guid gAffectedID = Guid.Empty;
            IFormatProvider format = CultureInfo.InvariantCulture;

            // Each element is optional: a missing one leaves the current value. A present one with
            // a malformed Guid throws from the Guid constructor.
            tNode = node.SelectSingleNode("NotificationID");
            if (tNode != null) NotificationID = new Guid(tNode.InnerText);

            tNode = node.SelectSingleNode("ParentID");
            if (tNode != null) ParentID = new Guid(tNode.InnerText);

            tNode = node.SelectSingleNode("QuoteID");
            if (tNode != null) QuoteID = new Guid(tNode.InnerText);

            tNode = node.SelectSingleNode("AffectedTask");
            // Task numbers are only held in locals here; they are matched against alQuoteTasks at
            // the end, after the child list has been loaded.
            if (tNode != null) iAffectedID = int.Parse(tNode.InnerText, format);
            tNode = node.SelectSingleNode("TriggeringTask");
            if (tNode != null) iTriggerID = int.Parse(tNode.InnerText, format);
            tNode = node.SelectSingleNode("AffectedTaskGuid");
            if (tNode != null) gAffectedID = new Guid(tNode.InnerText);
            tNode = node.SelectSingleNode("TriggeringTaskGuid");
            if (tNode != null) gTriggerID = new Guid(tNode.InnerText);

            tNode = node.SelectSingleNode("TaskName");
            if (tNode != null) TaskName = tNode.InnerText;

            tNode = node.SelectSingleNode("QuoteNumber");
            if (tNode != null) QuoteNumber = tNode.InnerText;

            tNode = node.SelectSingleNode("Action");
            // Enum.Parse is case-sensitive here and throws for a name not in NotificationActions.
            if (tNode != null) Action = (NotificationActions)Enum.Parse(typeof(NotificationActions), tNode.InnerText);

            DateTime dt;
            tNode = node.SelectSingleNode("TargetDate");
            // Dates use TryParse, so an unreadable date is skipped silently, unlike the Guid,
            // number and action fields, which throw.
            if (tNode != null && DateTime.TryParse(tNode.InnerText, format, DateTimeStyles.None, out dt))
                TargetDate = dt;

            tNode = node.SelectSingleNode("OldDate");
            if (tNode != null && DateTime.TryParse(tNode.InnerText, format, DateTimeStyles.None, out dt))
                OldDate = dt;

            tNode = node.SelectSingleNode("NotificationTree");
            if (tNode != null)
                NotificationList.LoadSerialization(tNode.OuterXml, alQuoteTasks);

            foreach (QuoteTask t in alQuoteTasks)
            {
                // A number counts only if above 0 and a Guid only if not empty. With the else-if,
                // one task can fill only one role. If nothing matches, the existing placeholder
                // task stays, and the parsed ids are not stored on it.
                if ((iAffectedID > 0 && t.Instance == iAffectedID) || (!gAffectedID.Equals(Guid.Empty) && gAffectedID.Equals(t.SerializationGuid)))
                    AffectedTask = t;
                else if ((iTriggerID > 0 && t.Instance == iTriggerID) || (!gTriggerID.Equals(Guid.Empty) && gTriggerID.Equals(t.SerializationGuid)))
                    TriggeringTask = t;
            }
        }

        /// <summary>
        /// Returns a binary serialization of the instance
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The order below is the binary format: both LoadBinarySerialization overloads read
            // the same fields in exactly this sequence.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(m_gID);
            writer.WriteOptimized(m_gParentID);
            writer.WriteOptimized(m_gQuoteID);
            // Both the number and the Guid of each task are always written, even though XML writes
            // the Guid only when the number is 0.
            writer.WriteOptimized(m_oAffectedTask.Instance);
            writer.WriteOptimized(m_oAffectedTask.SerializationGuid);
            writer.WriteOptimized(m_oTriggeringTask.Instance);
            writer.WriteOptimized(m_oTriggeringTask.SerializationGuid);
            writer.WriteOptimized(m_sTaskName);
            writer.WriteOptimized(m_sQuoteNumber);
            // The action is stored as its integer value and read back with a cast, so renumbering
            // NotificationActions changes how stored data is read.
            writer.WriteOptimized(Convert.ToInt32(m_eAction));
            writer.WriteOptimized(m_dtTargetDate);
            writer.WriteOptimized(m_dtOldDate);
            // The child list writes into the same writer, after this notification's fields.
            NotificationList.GetBinarySerialization(writer);

            // ReturnData receives CalledFromParent, so when a parent is serializing, the writer is
            // left open for the fields that follow.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads the object from the serialized binary
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            Guid gTempID = Guid.Empty;

            // The check runs before any field is assigned, so a mismatch leaves this object
            // unchanged.
            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            m_gID = reader.ReadOptimizedGuid();
            m_gParentID = reader.ReadOptimizedGuid();
            m_gQuoteID = reader.ReadOptimizedGuid();
            // The task number is written into the existing placeholder task object, and no lookup
            // against a task list takes place in this overload.
            AffectedTaskID = reader.ReadOptimizedInt32();
            // Each task Guid is read only to move the reader past it, so the fields after it stay
            // aligned.
            gTempID = reader.ReadOptimizedGuid();
            TriggeringTaskID = reader.ReadOptimizedInt32();
            gTempID = reader.ReadOptimizedGuid();
            TaskName = reader.ReadOptimizedString();
            QuoteNumber = reader.ReadOptimizedString();
            Action = (NotificationActions)reader.ReadOptimizedInt32();
            TargetDate = reader.ReadOptimizedDateTime();
            OldDate = reader.ReadOptimizedDateTime();
            NotificationList.LoadBinarySerialization(reader);

            // Only the outermost call closes the reader; nested calls leave it open for the rest
            // of the parent's data.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Loads the object from the serialized binary
        /// </summary>
        public void LoadBinarySerialization(SerializationReader reader, QuoteTaskList alQuoteTasks)
        {
            // Unlike the protected overload, this one does not close the reader, so the caller
            // keeps ownership of it.
            short iVersion = reader.ReadOptimizedInt16();
            int iTriggerID = 0;
            int iAffectedID = 0;
            Guid gTriggerID = Guid.Empty;
            Guid gAffectedID = Guid.Empty;

            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            m_gID = reader.ReadOptimizedGuid();
            m_gParentID = reader.ReadOptimizedGuid();
            m_gQuoteID = reader.ReadOptimizedGuid();
            // Numbers and Guids are kept in locals until the child list is read, so the stream
            // order matches GetBinarySerialization before any task lookup happens.
            iAffectedID = reader.ReadOptimizedInt32();
            gAffectedID = reader.ReadOptimizedGuid();
            iTriggerID = reader.ReadOptimizedInt32();
            gTriggerID = reader.ReadOptimizedGuid();
            TaskName = reader.ReadOptimizedString();
            QuoteNumber = reader.ReadOptimizedString();
            Action = (NotificationActions)reader.ReadOptimizedInt32();
            TargetDate = reader.ReadOptimizedDateTime();
            OldDate = reader.ReadOptimizedDateTime();

            // Calls the child list's single-argument loader, which receives no task list.
            NotificationList.LoadBinarySerialization(reader);

            foreach (QuoteTask t in alQuoteTasks)
            {
                // Same matching rule as the XML loader: a positive number or a non-empty Guid, one
                // role per task, last match wins, and the placeholder stays if nothing matches.
                if ((iAffectedID > 0 && t.Instance == iAffectedID) || (!gAffectedID.Equals(Guid.Empty) && gAffectedID.Equals(t.SerializationGuid)))
                    AffectedTask = t;
                else if ((iTriggerID > 0 && t.Instance == iTriggerID) || (!gTriggerID.Equals(Guid.Empty) && gTriggerID.Equals(t.SerializationGuid)))
                    TriggeringTask = t;
            }
        }
    }
}
