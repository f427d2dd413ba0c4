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
        enProduct = 2,
        // 059's warm start adds a window set as a custom unit.
        CU = Custom,
        // Named by the configurator's screens (132).
        UnitTypeMonoCAD = 3
    }
}
