namespace DorroTo.RenderControl.Primes {
    /// <summary>
    /// Angle marks a dimension drawn along a slanted line instead of an axis.
    /// </summary>
    public enum DimensionOrientation {
        Vertical,
        Horizontal,
        Angle,
        // Members the PK libraries name (appended).
        RadiusDiameter = 3
    }
}
