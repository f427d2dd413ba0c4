// SetLockOutServiceEnum, used by FormSeparateShipDates: the positions of cboLockOutService's two items, index 0 not
// locked out, 1 locked out (the same order as cboPackageSeparate's false/true).
namespace ZALDETIA.QuoteManagement
{
    public enum SetLockOutServiceEnum
    {
        NotLockOutService = 0,
        LockOutService = 1,
    }
}
