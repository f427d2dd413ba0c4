// EmailQueueNonQuoteReportTypes: the remoted data access queues a report that belongs to no quote with its type,
// stored as a byte. No caller names a member.
namespace ZALDETIA.CommonLibrary
{
    public enum EmailQueueNonQuoteReportTypes : byte
    {
    }
}
