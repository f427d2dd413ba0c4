namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Whether setup charges come from the system, are entered by hand, or both.
    /// </summary>
    public enum CustomSetupChargeType
    {
        System,
        Manual,
        SystemAndManual
    }
}
