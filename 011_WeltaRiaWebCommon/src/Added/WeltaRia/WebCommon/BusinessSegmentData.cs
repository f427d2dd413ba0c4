// BusinessSegmentData: missing from the first commit; written from its callers (057 GetBusinessSegmentOptions).
namespace WeltaRia.WebCommon
{
    public class BusinessSegmentData
    {
        public int BusinessSegmentID { get; set; }
        public string BusinessSegmentName { get; set; }
    }
}
