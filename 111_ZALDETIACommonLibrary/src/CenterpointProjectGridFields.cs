// CenterpointProjectGridFields: missing from the first commit; written from its callers. The fields a project grid view can show.
namespace ZALDETIA.CommonLibrary
{
    public enum CenterpointProjectGridFields
    {
        QuoteNumber = 0,
        QuoteName,
        ProjectName,
        ClientName,
        ClientNumber,
        ContactName,
        PONumber,
        QuoteStatus,
        CreationDate,
        LastModified
    }
}
