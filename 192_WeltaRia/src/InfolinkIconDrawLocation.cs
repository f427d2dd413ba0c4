namespace WeltaRia
{
    /// <summary>
    /// BottomRight is zero and is the default location.
    /// </summary>
    public enum InfolinkIconDrawLocation
    {
        BottomRight,
        Side,
        // Named by the configurator's screens (132).
        OnImage = 2
    }
}
