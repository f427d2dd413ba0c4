// WorkflowInfo: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
namespace ZALDETIA.CommonLibrary
{
    public class WorkflowInfo
    {
        public string ClientIntID { get; set; }
        public string ClientName { get; set; }
        public System.DateTime LastChangedDate { get; set; }
        public System.Guid QuoteID { get; set; }
        public string QuoteNumber { get; set; }
        public int WorkflowStatus { get; set; }
    }
}
