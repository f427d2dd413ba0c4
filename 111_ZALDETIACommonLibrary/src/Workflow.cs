// Workflow, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary
{
    public class Workflow
    {

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }

        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(xml, this);
        }
        public bool BusinessSegmentDefault { get; set; }
        public System.Collections.Generic.List<int> BusinessSegments { get; set; } = new System.Collections.Generic.List<int>();
        public bool ClientDefault { get; set; }
        public System.Collections.Generic.List<System.Guid> Clients { get; set; } = new System.Collections.Generic.List<System.Guid>();
        public bool EmailSubmitter { get; set; }
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public System.Collections.Generic.List<int> GroupIDs { get; set; } = new System.Collections.Generic.List<int>();
        public bool IsCustomProcessWF { get; set; }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(System.Text.Encoding.UTF8.GetString(data), this); }
        public string Name { get; set; }
        public int NumberOfDays { get; set; }
        public bool OrderTypeDefault { get; set; }
        public System.Collections.Generic.List<int> OrderTypes { get; set; } = new System.Collections.Generic.List<int>();
        public int ParentID { get; set; }
        public string ParentName { get; set; }
        public WorkflowStepList Steps { get; set; } = new WorkflowStepList();
        public WorkflowLinkList TaskLinks { get; set; } = new WorkflowLinkList();
        public WorkflowTaskList Tasks { get; set; } = new WorkflowTaskList();
        public int WorkflowID { get; set; }

        /// <summary>Appends the step after the last one: it takes the next order and starts on the workflow's first
        /// free day, and the workflow grows by the step's days.</summary>
        public void AddStep(WorkflowStep step)
        {
            step.Order = Steps.Count;
            step.StartDay = NumberOfDays;
            Steps.Add(step);
            NumberOfDays += step.NumDays;
        }

        public void AddTask(WorkflowTask task)
        {
            Tasks.Add(task);
        }

        public void AddGroup(WorkflowGroup group)
        {
            if (!GroupIDs.Contains(group.GroupID))
                GroupIDs.Add(group.GroupID);
        }

        /// <summary>A deep copy: the same ID, name and settings, with copies of the steps, tasks, links and lists.</summary>
        public Workflow Clone()
        {
            Workflow copy = (Workflow)MemberwiseClone();
            copy.BusinessSegments = new System.Collections.Generic.List<int>(BusinessSegments);
            copy.Clients = new System.Collections.Generic.List<System.Guid>(Clients);
            copy.GroupIDs = new System.Collections.Generic.List<int>(GroupIDs);
            copy.OrderTypes = new System.Collections.Generic.List<int>(OrderTypes);
            copy.Steps = Steps.Clone();
            copy.Tasks = Tasks.Clone();
            copy.TaskLinks = new WorkflowLinkList();
            foreach (WorkflowLink link in TaskLinks)
                copy.TaskLinks.Add(new WorkflowLink(link));
            return copy;
        }

        /// <summary>Every order type, business segment and client combination the workflow applies to, as
        /// WorkflowAssociations stores them (none when one of the three lists is empty).</summary>
        public System.Collections.Generic.List<WorkflowAssociation> GetAssociations()
        {
            var associations = new System.Collections.Generic.List<WorkflowAssociation>();
            foreach (int orderType in OrderTypes)
                foreach (int businessSegment in BusinessSegments)
                    foreach (System.Guid client in Clients)
                        associations.Add(new WorkflowAssociation(Name, orderType, businessSegment, client));
            return associations;
        }
    }
}
