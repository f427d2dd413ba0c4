namespace DorroTo.RenderControl.Primes {
    /// <summary>
    /// Picks between one or two linear gradients for window fill.
    /// </summary>
    public enum WindowFillOptions {
        LinearGradient,
        DoubleLinearGradient,
        None,
        DefaultColors,
        Solid,
        NoFill = None,
        // Named by the older DEC controls (243).
        SolidForeground = Solid
    }
}
