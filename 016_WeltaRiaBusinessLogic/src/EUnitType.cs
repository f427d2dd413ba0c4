namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Standard is 0 and so is the default.
    /// </summary>
    public enum EUnitType
    {
        Standard,
        Custom,
        // Named by the configurator's screens (132).
        UnitTypeMonoCAD = 3,
        // 165's product selection form: a windowset added without its layout questions' dialog.
        NotAUnit = 4,
        // Named by the configurator's screens (132).
        FloorStand = 5,
        System = 6,
        This = 7,
        // Named by 059's window and door configurator (appended).
        AssessmentItem = 8,
        None = 9,
        Structural = 10,
        // Named by 132's steps configurator (appended).
        DEC = 11
    }
}
