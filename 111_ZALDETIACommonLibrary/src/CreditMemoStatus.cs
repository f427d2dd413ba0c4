// CreditMemoStatus: the status of a credit memo.
namespace ZALDETIA.CommonLibrary
{
    public enum CreditMemoStatus
    {
        None = 0
    }
}
