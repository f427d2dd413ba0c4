namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// None is 0.
    /// </summary>
    public enum ReturnLIMTypes : int
    {
        None = 0,
        Return,
        Parent
    }
}
