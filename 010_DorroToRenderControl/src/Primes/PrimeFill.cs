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
        PrimeFill_0_SELECT_COLOR = None
    }
}
