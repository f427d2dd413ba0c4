namespace WeltaRia
{
    /// <summary>
    /// None is the default value, meaning no side is removed.
    /// </summary>
    public enum RemovePair
    {
        None,
        Inside,
        Outside,
        Both,
        InternalEndStart,
        Longest
    }

    /// <summary>
    /// Determines the orientation of a Through Mull, which gives it the direction of lowest dimension(Horizontal for example, gives it base Height the same as the connecting windows).
    /// </summary>
    public enum ThroughMullOrientation
    {
        Horizontal,
        Vertical
    }
}
