namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Different unit types
    /// </summary>
    public enum UnitTypes { None, Windowset, Window, SubUnit, Wrapping, Mull }
}
