// CreditMemoStatus: missing from the first commit; written from its callers. The status of a credit memo.
namespace ZALDETIA.CommonLibrary
{
    public enum CreditMemoStatus
    {
        None = 0
    }
}
