// Workflow: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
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
        public byte[] GetBinarySerialization() { return System.Text.Encoding.UTF8.GetBytes(WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this)); }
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
    }
}
