// WorkflowGrp, used by 106 and 121: a row of the WorkflowGroup table with the workflow statuses of the group.
namespace ZALDETIA.CommonLibrary
{
    public class WorkflowGrp
    {
        public int GroupID { get; set; }
        public string GroupName { get; set; } = string.Empty;
        public string GroupSecurity { get; set; } = string.Empty;
        public WorkflowStatusList GroupStatuses { get; set; } = new WorkflowStatusList();
    }
}
