namespace DorroTo.RenderControl.Primes {
    /// <summary>
    /// Picks how the inside of a shape is painted.
    /// </summary>
    public enum PrimeFill {
        None,
        Mull,
        Window,
        Grille,
        SolidGrille,
        Dotted,
        // Members the PK libraries name (appended).
        VBPTransp = 57,
        // The fills the parametric shapes and the PK libraries name (appended) that are none of the above: a fill,
        // gradient, colour, opacity, hatch, solid or texture of their own, and the daylight opening and cutout regions.
        // GetFillBrush has no brush for them: they draw with no fill.
        Fill, Filled, DrawFill, DrawBoth, pfTrue, Gradient, Color, Opaque, Translucent, Region, AutoDetect, Blue, CUSTOM,
        Positive, Grainy, Sketch, ScreeningUsingBackchannel, Hatch, Hatch1, HatchOnly, HatchPattern, DoubleHatch, Black,
        fillAround, DaylightOpeningDiamond, Cutout, DaylightOpening, SolidAndFrameBlank, Solid, fillSolid,
        SolidAndFrameBlankDO, Red, Solid_Hatch
    }
}
