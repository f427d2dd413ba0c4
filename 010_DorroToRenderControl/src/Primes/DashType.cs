namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// The dash of a drawn line, as the PK dimension components pass it for a line's style (DrawLine's ls):
    /// Solid is the default style, 0.
    /// </summary>
    public enum DashType : short
    {
        Solid = 0
    }
}
