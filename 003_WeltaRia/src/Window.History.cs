namespace WeltaRia
{
    /// <summary>
    /// The state that a transform's history step reads (Window.Transform): whether the unit is a bare
    /// opening, whose BOM and pricing stay as they are, and whether it is a glass unit, whose glass
    /// BOM and pricing are marked dirty instead of the window's.
    /// </summary>
    public partial class Window
    {
        public bool Opening { get; set; }

        public bool GlassStatus
        {
            get { return SubUnitType == SubUnitTypes.Glass; }
        }
    }
}
