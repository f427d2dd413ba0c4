/*
 * Connects a parent quote task to a child quote task on top of a base workflow link, keeping
 * direct references to both tasks. The serialized forms carry only task instance numbers and
 * SerializationGuids, so every loader needs the already loaded QuoteTaskList to turn them back
 * into references. Clone rebinds a copied link to tasks in another list by SerializationGuid,
 * which QuoteTask.Clone sets on both original and copy.
 */
using System;
using System.Data.SqlClient;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteWFLink : WorkflowLink
    {
        #region Constructors

        public QuoteWFLink() :
            base()
        { }

        public QuoteWFLink(WorkflowLink oWFLink) :
            base(oWFLink) { }

        /// <summary>
        /// Matches the base link's ParentID and ChildID against each task's TaskID; a task matching
        /// ParentID is never taken as the child, and an unmatched end stays null.
        /// </summary>
        public QuoteWFLink(WorkflowLink oWFLink, QuoteTaskList alQuoteTasks) :
            this(oWFLink)
        {
            foreach (QuoteTask oQuoteTask in alQuoteTasks)
            {
                if (oQuoteTask.TaskID == oWFLink.ParentID)
                    ParentTask = oQuoteTask;
                else if (oQuoteTask.TaskID == oWFLink.ChildID)
                    ChildTask = oQuoteTask;
            }
        }

        #endregion

        /// <summary>
        /// Shows both instance numbers, such as "3 -&gt; 5"; both tasks must be set.
        /// </summary>
        public override string ToString()
        {
            return ParentTask.Instance.ToString() + " -> " + ChildTask.Instance.ToString();
        }

        /// <summary>
        /// Starts from the current task references and swaps each for the task in alTasks with the
        /// same SerializationGuid, stopping once both are found. An end with no match keeps
        /// pointing at the original task, so alTasks needs to be the clone of the list these tasks
        /// came from.
        /// </summary>
        public QuoteWFLink Clone(QuoteTaskList alTasks)
        {
            QuoteWFLink retVal = new QuoteWFLink();
            retVal.ParentTask = ParentTask;
            retVal.ChildTask = ChildTask;
            retVal.Type = Type;
            retVal.IsAdHoc = IsAdHoc;
            retVal.SameDayAllowed = SameDayAllowed;

            bool bFoundBoth = false;
            foreach (QuoteTask task in alTasks)
            {
                if (task.SerializationGuid.Equals(retVal.ParentTask.SerializationGuid))
                {
                    retVal.ParentTask = task;
                    if (bFoundBoth)
                        break;
                    else
                        bFoundBoth = true;
                }
                else if (task.SerializationGuid.Equals(retVal.ChildTask.SerializationGuid))
                {
                    retVal.ChildTask = task;
                    if (bFoundBoth)
                        break;
                    else
                        bFoundBoth = true;
                }
            }
            return retVal;
        }

        #region Properties

        public QuoteTask ParentTask
        {
            get { return m_oParentQuoteTask; }
            set { m_oParentQuoteTask = value; }
        }

        public QuoteTask ChildTask
        {
            get { return m_oChildQuoteTask; }
            set { m_oChildQuoteTask = value; }
        }

        #endregion

        #region Serialization Methods

        /// <summary>
        /// Writes the base link XML and both task instance numbers; a task with Instance 0 also
        /// gets its SerializationGuid, mirroring QuoteTask.GetSerialization.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder xml = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(xml, XmlSettingHelper.GetSettings());
            IFormatProvider format = CultureInfo.InvariantCulture;

            writer.WriteStartElement("QuoteWFLink");
            writer.WriteRaw(base.GetSerialization());
            writer.WriteStartElement("ParentTaskID");
            writer.WriteString(ParentTask.Instance.ToString(format));
            writer.WriteEndElement();
            if (ParentTask.Instance == 0)
            {
                writer.WriteStartElement("ParentTaskGuid");
                writer.WriteString(ParentTask.SerializationGuid.ToString());
                writer.WriteEndElement();
            }

            writer.WriteStartElement("ChildTaskID");
            writer.WriteString(ChildTask.Instance.ToString(format));
            writer.WriteEndElement();
            if (ChildTask.Instance == 0)
            {
                writer.WriteStartElement("ChildTaskGuid");
                writer.WriteString(ChildTask.SerializationGuid.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return xml.ToString();
        }

        public void LoadSerialization(string serialization, QuoteTaskList alQuoteTasks)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement, alQuoteTasks);
        }

        /// <summary>
        /// Restores the base fields from a WorkflowLink child, then identifies each end by an
        /// instance number above 0 or a non-empty GUID. Bad number or GUID text throws, and an end
        /// with no matching task keeps its current value, which is null on a new link.
        /// </summary>
        public void LoadSerialization(XmlNode node, QuoteTaskList alQuoteTasks)
        {
            XmlNode child;

            int iParentTaskID = 0, iChildTaskID = 0;
            Guid parentTaskGuid = Guid.Empty, childTaskGuid = Guid.Empty;

            IFormatProvider format = CultureInfo.InvariantCulture;

            child = node.SelectSingleNode("WorkflowLink");
            if (child != null)
                LoadSerialization(child);

            child = node.SelectSingleNode("ParentTaskID");
            if (child != null)
                iParentTaskID = Int32.Parse(child.InnerText, format);

            child = node.SelectSingleNode("ChildTaskID");
            if (child != null)
                iChildTaskID = Int32.Parse(child.InnerText, format);

            child = node.SelectSingleNode("ParentTaskGuid");
            if (child != null)
                parentTaskGuid = new Guid(child.InnerText);
            
            child = node.SelectSingleNode("ChildTaskGuid");
            if (child != null)
                childTaskGuid = new Guid(child.InnerText);

            foreach (QuoteTask task in alQuoteTasks)
            {
                // The else-if lets one task fill only one end per pass, and a later match
                // overwrites an earlier one.
                if ((iParentTaskID > 0 && task.Instance == iParentTaskID) || (!parentTaskGuid.Equals(Guid.Empty) && parentTaskGuid.Equals(task.SerializationGuid)))
                    this.ParentTask = task;
                else if ((iChildTaskID > 0 && task.Instance == iChildTaskID) || (!childTaskGuid.Equals(Guid.Empty) && childTaskGuid.Equals(task.SerializationGuid)))
                    this.ChildTask = task;
            }
        }

        #endregion

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;

        private QuoteTask m_oParentQuoteTask, m_oChildQuoteTask;

        /// <summary>
        /// Both instance numbers and both GUIDs are always written, in the order
        /// LoadBinarySerialization reads them.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            base.GetBinarySerialization(writer, true);
            writer.WriteOptimized(ParentTask.Instance);
            writer.WriteOptimized(ParentTask.SerializationGuid);
            writer.WriteOptimized(ChildTask.Instance);
            writer.WriteOptimized(ChildTask.SerializationGuid);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Public rather than an override because it needs the task list; it reads the version, the
        /// base link data and the four identifiers, then matches tasks by the same rules as the XML
        /// loader. The reader is never closed here.
        /// </summary>
        public void LoadBinarySerialization(SerializationReader reader, QuoteTaskList alQuoteTasks)
        {
            short iVersion = reader.ReadOptimizedInt16();
            int iParentTaskID = 0, iChildTaskID = 0;
            Guid parentTaskGuid = Guid.Empty, childTaskGuid = Guid.Empty;


            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            base.LoadBinarySerialization(reader);
            iParentTaskID = reader.ReadOptimizedInt32();
            parentTaskGuid = reader.ReadOptimizedGuid();
            iChildTaskID = reader.ReadOptimizedInt32(); 
            childTaskGuid = reader.ReadOptimizedGuid();
            foreach (QuoteTask task in alQuoteTasks)
            {
                if ((iParentTaskID > 0 && task.Instance == iParentTaskID) || !parentTaskGuid.Equals(Guid.Empty) && parentTaskGuid.Equals(task.SerializationGuid))
                    this.ParentTask = task;
                else if ((iChildTaskID > 0 && task.Instance == iChildTaskID) || !childTaskGuid.Equals(Guid.Empty) && childTaskGuid.Equals(task.SerializationGuid))
                    this.ChildTask = task;
            }
        }

        #endregion
    }
}
