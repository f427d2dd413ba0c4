// CenterpointProjectGridFields: the fields a project grid view can show.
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
        LastModified,
        // Named by 009 (the project grid).
        BookDate = 10, CustomField1, CustomField2
    }
}
