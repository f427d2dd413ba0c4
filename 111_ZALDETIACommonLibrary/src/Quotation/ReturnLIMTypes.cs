namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// None is 0.
    /// </summary>
    public enum ReturnLIMTypes : int
    {
        None = 0,
        Return,
        Parent,
        CanceledLineDeleted = 3,
        Unread = 4,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        ReturnLimSubtotalsReversed = 5,
        CreditLine = 6,
        // Named by 009 (WeltaRia.ClientApplication).
        ReturnAll = 7,
        // Named by 009 (Form1).
        AddedForReturn = 8, ExistingLIMReferencedForReturn,
        Yes,
        CreditLineReturningPrevious = 11,
        ReturnAllowed = 12,
        ReturnNoAllowed = 13,
    }
}
