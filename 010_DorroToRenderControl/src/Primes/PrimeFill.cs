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
        Dotted
    }
}
