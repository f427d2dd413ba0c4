// WorkflowStatus, used by 106 and 121, which read and write the workflowstatuses table's ID, Name, Type and
// StatusOrder.
namespace ZALDETIA.CommonLibrary
{
    public class WorkflowStatus
    {
        public int StatusID { get; set; }
        public string StatusName { get; set; } = string.Empty;
        public int StatusType { get; set; }
        public int StatusOrder { get; set; }
    }
}
