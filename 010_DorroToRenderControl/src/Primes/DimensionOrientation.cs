namespace DorroTo.RenderControl.Primes {
    /// <summary>
    /// Angle marks a dimension drawn along a slanted line instead of an axis.
    /// </summary>
    public enum DimensionOrientation {
        Vertical,
        Horizontal,
        Angle,
        // The parametric shapes' name for a dimension along the height.
        eOnHeight = Vertical,
        // Members the PK libraries name (appended).
        RadiusDiameter = 3,
        // A dimension along the object: drawn at its angle.
        AlongTheObject = Angle,
        Angled = Angle,
        Aligned = Angle
    }
}
