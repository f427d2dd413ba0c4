/*
 * Keeps WorkflowTask items in a TaskList and adds typed lookups, deep cloning, XML conversion and
 * deadline calculation. The deadline calculation sets each task's DeadlineDay from the earliest
 * start day among its child tasks, never earlier than its own EndDay. The XML methods hide
 * TaskList's so that each item's WorkflowTask serialization runs. The typed indexers cast whatever
 * TaskList finds, so every item must be a WorkflowTask.
 */
using System.Xml;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowTaskList : TaskList
    {
        #region Constants
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        //Parsing
        public new WorkflowTask this[int taskID]
        {
            // Looks up by TaskID through TaskList. The cast passes null through, but a stored
            // plain Task would make it throw.
            get { return (WorkflowTask)base[taskID]; }
        }

        public new WorkflowTask this[string name]
        {
            get { return (WorkflowTask)base[name]; }
        }

        public WorkflowTaskList Clone()
        {
            WorkflowTaskList oNewTaskList = new WorkflowTaskList();
            foreach (WorkflowTask oTask in this)
            {
                oNewTaskList.Add(oTask.Clone());
            }
            return oNewTaskList;
        }

        /// <summary>
        /// Assumes that Parent and Child tasks have been updated
        /// </summary>
        public void CalculateDeadline(WorkflowTask oTask, int numDays)
        {
            // The check compares the exact runtime type, so it skips finished QuoteTasks but not
            // instances of types derived from QuoteTask. Tasks that are Complete, Dismissed or
            // Unreachable keep their existing deadline.
            if (oTask.GetType() == typeof(QuoteTask))
            {
                QuoteTaskStatuses status = ((QuoteTask)oTask).Status;

                if (status == QuoteTaskStatuses.Complete ||
                    status == QuoteTaskStatuses.Dismissed || status == QuoteTaskStatuses.Unreachable) return;
            }

            // Starts from numDays, so a task with no children gets the deadline numDays − 1. Every
            // child ID must exist in this list, or the lookup returns null and reading StartDay
            // throws.
            int iMinDay = numDays;
            foreach (int iTaskID in oTask.ChildTasks)
            {
                WorkflowTask oChildTask = this[iTaskID];
                if (oChildTask.StartDay < iMinDay)
                {
                    iMinDay = oChildTask.StartDay;
                }
            }

            // This is the day before the earliest child starts. For example, with numDays 30 and
            // children starting on days 12 and 18, iMinDay is 12 and DeadlineDay is 11. If EndDay
            // is 13, the clamp below raises the deadline to 13, which leaves BufferDays at 0.
            oTask.DeadlineDay = iMinDay - 1;

            //Make Sure the Deadline Day does not precede the last day that this task *could* be worked on.
            if (oTask.DeadlineDay < oTask.EndDay)
            {
                oTask.DeadlineDay = oTask.EndDay;
            }
        }

        /// <summary>
        /// Assumes that Parent and Child tasks have been updated and
        /// that start/end dates have been calculated.
        /// </summary>
        public void CalculateDeadlines(int numDays)
        {
            // Each task depends only on its children's StartDay, which this method does not
            // change, so the order of tasks in the list does not affect the results.
            foreach (WorkflowTask oTask in this)
            {
                CalculateDeadline(oTask, numDays);
            }
        }

        #region Serializing

        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            wWriter.WriteStartElement("WorkflowTaskList");

            // Typing the loop variable as WorkflowTask selects WorkflowTask.GetSerialization. This
            // is why the method is redefined instead of relying on TaskList's version.
            foreach (WorkflowTask oTask in this)
            {
                wWriter.WriteRaw(oTask.GetSerialization());
            }

            wWriter.WriteEndElement();

            wWriter.Flush();
            wWriter.Close();

            return sbXML.ToString();
        }


        public void LoadSerialization(string sXML)
        {
            XmlDocument objXMLDom = new XmlDocument();
            objXMLDom.LoadXml(sXML);
            XmlElement nodeParent = objXMLDom.DocumentElement;

            Clear();

            foreach (XmlNode node in nodeParent.ChildNodes)
            {
                // Each child node of the root becomes a fresh WorkflowTask, with its base fields
                // read from the node's nested Task element.
                WorkflowTask oCrew = new WorkflowTask();
                oCrew.LoadSerialization(node);
                Add(oCrew);
            }
        }
        #endregion

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override System.Type ChildObjectType
        {
            get { return typeof(WorkflowTask); }
        }
    }
}
