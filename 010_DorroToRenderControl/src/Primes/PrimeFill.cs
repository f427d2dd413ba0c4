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
        GrilleBarFill = Grille,
        GrilleBarSolidHatch = SolidGrille,
        nullBrush = None,
        PrimeFill_0_SELECT_COLOR = None,
        // The fills the parametric shapes name (appended), each the fill it draws as: none (an outline), the
        // window's glass fill, a hatch, a solid fill, a dotted one.
        Clear = None, DoNotFill = None, DrawNoFill = None, UNFILLED = None, fillNone = None, noFill = None,
        pfFalse = None, Outline = None, Open = None, Transparent = None, fillAround = None, DaylightOpeningDiamond = None,
        Fill = Window, Filled = Window, DrawFill = Window, DrawBoth = Window, pfTrue = Window, Gradient = Window,
        Color = Window, Opaque = Window, Translucent = Window, Region = Window, AutoDetect = Window,
        GlassDayLight = Window, GlassAreaDiamond = Window,
        Hatch = Mull, Hatch1 = Mull, HatchOnly = Mull, HatchPattern = Mull, DoubleHatch = Mull,
        Solid = SolidGrille, fillSolid = SolidGrille, SolidAndFrameBlank = SolidGrille, SolidAndFrameBlankDO = SolidGrille,
        Grainy = Dotted, Sketch = Dotted, ScreeningUsingBackchannel = Dotted,
        Cutout = None, DaylightOpening = None, Glass = Window, Black = Mull, Blue = Window, Red = SolidGrille,
        Solid_Hatch = SolidGrille,
        // The PK libraries name these (appended): no fill given, and a fill of their own (drawn as the glass fill).
        NotSpecified = None, CUSTOM = Window,
        // Members the PK libraries name (appended).
        VBPTransp = 57,
        // The C# parametric shapes name these (appended): an outline, and the filled (glass) opening.
        Empty = None, Positive = Window,
    }
}
