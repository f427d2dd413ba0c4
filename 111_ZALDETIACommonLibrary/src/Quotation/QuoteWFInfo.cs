// A quote's workflow: its workflow ID, its tasks and the links between them.
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteWFInfo : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public QuoteWFInfo()
        {
            Tasks = new QuoteTaskList();
            TaskLinks = new QuoteWFLinkList();
        }

        /// <summary>
        /// A new workflow record for the quote, as the given user context starts it.
        /// </summary>
        public QuoteWFInfo(Quotation.clsQuotation quote, UserContexts userContext) : this()
        {
            QuoteID = quote.QuotationID;
            QuoteNumber = quote.QuoteNumber;
            Client = quote.ClientID;
            UserContext = userContext;
        }

        /// <summary>
        /// 0 while the quote has no workflow; the quote writes this object only when it is above 0.
        /// </summary>
        public int WorkflowID { get; set; }

        public QuoteTaskList Tasks { get; private set; }

        public QuoteWFLinkList TaskLinks { get; private set; }

        /// <summary>The day the workflow is planned to end: TotalDays after its start.</summary>
        public DateTime CompletionDate
        {
            get { return StartDate.AddDays(TotalDays); }
        }

        /// <summary>
        /// Takes the workflow template over: its ID, length and steps, and its tasks and links as this quote's, starting today.
        /// </summary>
        public void CopyDataFromWorkflow(Workflow workflow)
        {
            WorkflowID = workflow.WorkflowID;
            StartDate = DateTime.Today;
            TotalDays = workflow.NumberOfDays;
            Steps.Clear();
            foreach (WorkflowStep step in workflow.Steps)
                Steps.Add(step.Clone());
            GroupIDs.Clear();
            GroupIDs.AddRange(workflow.GroupIDs);
            TasksToDelete.AddRange(Tasks);
            Tasks.Clear();
            TaskLinks.Clear();
            foreach (WorkflowTask task in workflow.Tasks)
                Tasks.Add(new QuoteTask(QuoteID, QuoteNumber, task));
            foreach (WorkflowLink link in workflow.TaskLinks)
                TaskLinks.Add(new QuoteWFLink(link, Tasks));
        }

        public void RemoveLink(QuoteWFLink link)
        {
            TaskLinks.Remove(link);
        }

        /// <summary>
        /// Takes the tasks made for one line (its custom process) out of the workflow, with their links; they are deleted at the next save.
        /// </summary>
        public static void RemoveAllCustomProcessTasksForLine(QuoteWFInfo workflow, Guid lineItemID)
        {
            foreach (QuoteTask task in new System.Collections.Generic.List<QuoteTask>(System.Linq.Enumerable.Cast<QuoteTask>(workflow.Tasks)))
            {
                if (task.LineItemID != lineItemID)
                    continue;
                workflow.TaskLinks.RemoveAll(link => link is QuoteWFLink quoteLink && (quoteLink.ParentTask == task || quoteLink.ChildTask == task));
                workflow.Tasks.Remove(task);
                workflow.TasksToDelete.Add(task);
            }
        }

        /// <summary>
        /// Points both ends of every link at the task of the same SerializationGuid in Tasks.
        /// </summary>
        public void UpdateLinks()
        {
            QuoteWFLinkList links = TaskLinks.Clone(Tasks);
            TaskLinks.Clear();
            TaskLinks.AddRange(links);
        }

        /// <summary>
        /// The inner XML of the quote's QuoteWFInfo element: WorkflowID, QuoteTaskList, QuoteWFLinkList.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            settings.ConformanceLevel = ConformanceLevel.Fragment;
            XmlWriter w = XmlWriter.Create(sb, settings);
            w.WriteElementString("WorkflowID", WorkflowID.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteRaw(Tasks.GetSerialization());
            w.WriteRaw(TaskLinks.GetSerialization());
            w.Flush();
            w.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string innerXml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml("<QuoteWFInfo>" + innerXml + "</QuoteWFInfo>");
            XmlNode node = doc.DocumentElement.SelectSingleNode("WorkflowID");
            if (node != null)
                WorkflowID = int.Parse(node.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            node = doc.DocumentElement.SelectSingleNode("QuoteTaskList");
            if (node != null)
                Tasks.LoadSerialization(node.OuterXml);
            node = doc.DocumentElement.SelectSingleNode("QuoteWFLinkList");
            if (node != null)
                TaskLinks.LoadSerialization(node.OuterXml, Tasks);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(WorkflowID);
            Tasks.GetBinarySerialization(writer);
            TaskLinks.GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new System.Exception(SerializationReader.GetVersionMismatchMessage());
            WorkflowID = reader.ReadOptimizedInt32();
            Tasks.Clear();
            Tasks.LoadBinarySerialization(reader);
            TaskLinks.Clear();
            TaskLinks.LoadBinarySerialization(reader, Tasks);
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Quotes.WorkflowStatus: NONE once the quote has no workflow.
        /// </summary>
        public enum QUOTEWORKFLOWSTATUS
        {
            NONE = 0
        }

        // What 121's server data access reads into a quote's workflow and writes back (QuoteWFInfos with its quote and client).
        public Guid QuoteID { get; set; }
        public string QuoteNumber { get; set; }
        public Guid Client { get; set; }
        public string ClientName { get; set; }
        public UserContexts UserContext { get; set; }
        public int Segment { get; set; }
        public int OrderType { get; set; }
        public int CurrentStepID { get; set; }
        /// <summary>
        /// The name of the step the quote is at (the step of Steps whose Order is CurrentStepID); its number when Steps does not hold it.
        /// </summary>
        public string CurrentStep
        {
            get
            {
                WorkflowStep step = Steps == null ? null : Steps[CurrentStepID];
                return step != null ? step.Name : CurrentStepID.ToString();
            }
        }
        public DateTime LastUpdated { get; set; }
        public DateTime StartDate { get; set; }
        public int TotalDays { get; set; }
        public int OverdueTaskCount { get; set; }
        public DateTime NextDueDate { get; set; }
        public Guid OriginalUser { get; set; }
        public bool WorkflowCompleted { get; set; }
        public bool SaveRequired { get; set; }
        public NotificationList Notifications { get; set; } = new NotificationList();
        public WorkflowStepList Steps { get; set; } = new WorkflowStepList();
        public System.Collections.Generic.List<int> GroupIDs { get; } = new System.Collections.Generic.List<int>();
        /// <summary>Tasks taken out of the workflow, deleted from QuoteWFTasks at the next save.</summary>
        public QuoteTaskList TasksToDelete { get; } = new QuoteTaskList();
        /// <summary>History written with the next save, then cleared.</summary>
        public Quotation.HistoryEntryList HistoryEntries { get; } = new Quotation.HistoryEntryList();
    }
}
