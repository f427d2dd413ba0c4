namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// TwoStep quotes carry the TwoStep price fields.
    /// </summary>
    public enum QuoteTypes
    {
        Normal,
        TwoStep,
        Unknown,
        OneStep, Advanced,
        ChildByDesigner
    }
}
