namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Standard is 0 and so is the default.
    /// </summary>
    public enum EUnitType
    {
        Standard,
        Custom,
        // Members the business logic names (appended).
        enProduct = 2
    }
}
