namespace DorroTo.RenderControl.Primes {
    /// <summary>
    /// A line's style by name, as the parametric shapes pass it to DrawLine (the style codes of
    /// PrimeHelper.ReturnDashStyle): an exterior line is drawn solid.
    /// </summary>
    public enum LineStyles : short {
        Exterior = 0
    }

    /// <summary>The same style codes under the name another shape gives them.</summary>
    public enum LineType : short {
        Solid = 0
    }
}
